Public Class Frm_Event
    Inherits Form
    Friend WithEvents Button1 As New Button
    Friend DataGridView1 As New DataGridView

    Public Sub ReadLog()
    End Sub
End Class
