Public Class Frm_Voltage
    Inherits Form
End Class
