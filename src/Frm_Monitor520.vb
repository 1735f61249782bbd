Public Class Frm_Monitor520
    Inherits Form
End Class
