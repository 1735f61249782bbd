Public Class Frm_OutPut
    Inherits Form
End Class
