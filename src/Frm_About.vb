Public Class Frm_About
    Inherits Form
End Class
