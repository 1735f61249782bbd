Public Class Frm_Frequency
    Inherits Form
End Class
