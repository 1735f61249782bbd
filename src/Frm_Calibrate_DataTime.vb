Public Class Frm_Calibrate_DataTime
    Inherits Form
End Class
