''' <summary>
''' Four rows, slots 39–42, each chosen from the Input lists.
''' </summary>
Public Class Frm_Input
    Inherits Form
    Public Sub New()
        AddRows(Me, {39, 40, 41, 42}, Input_C, Input_E)
    End Sub
End Class
