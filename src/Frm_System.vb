Public Class Frm_System
    Inherits Form
End Class
