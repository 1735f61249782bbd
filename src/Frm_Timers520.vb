Public Class Frm_Timers520
    Inherits Form
End Class
