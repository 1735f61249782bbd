Public Class Frm_Calibrate_VoltCurrent
    Inherits Form
End Class
