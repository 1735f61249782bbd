Public Class Frm_Input
    Inherits Form
End Class
