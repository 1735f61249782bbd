Public Class Frm_Calibrate_VoltCurrent520
    Inherits Form
End Class
