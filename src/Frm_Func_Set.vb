Public Class Frm_Func_Set
    Inherits Form
End Class
