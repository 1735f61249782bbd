Public Class Frm_Module520
    Inherits Form
End Class
