''' <summary>
''' Fifteen numeric rows, slots 0 through 14, each 0 to 65535.
''' </summary>
Public Class Frm_Timer
    Inherits Form
    Public Sub New()
        AddRows(Me, Enumerable.Range(0, 15).ToArray())
    End Sub
End Class
