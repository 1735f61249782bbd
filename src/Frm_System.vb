''' <summary>
''' Nine numeric rows, slots 15 through 23, each 0 to 65535.
''' </summary>
Public Class Frm_System
    Inherits Form
    Public Sub New()
        AddRows(Me, Enumerable.Range(15, 9).ToArray())
    End Sub
End Class
