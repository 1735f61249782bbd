Public Class Frm_Module
    Inherits Form
End Class
