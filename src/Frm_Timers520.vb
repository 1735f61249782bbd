''' <summary>
''' Numeric rows for slots 0–7 when InitValue(0) is "HAT530", else 0–4 and 6.
''' </summary>
Public Class Frm_Timers520
    Inherits Form
    Public Sub New()
        AddRows(Me, If(InitValue(0) = "HAT530", {0, 1, 2, 3, 4, 5, 6, 7}, {0, 1, 2, 3, 4, 6}))
    End Sub
End Class
