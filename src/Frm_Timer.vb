Public Class Frm_Timer
    Inherits Form
End Class
