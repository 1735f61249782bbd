Public Class Frm_OutPut530
    Inherits Form
End Class
