Public Class Frm_Monitor
    Inherits Form
End Class
