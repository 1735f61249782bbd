Public Class Frm_Timer_Machine
    Inherits Form
End Class
