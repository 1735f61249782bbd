''' <summary>
''' Five rows, slots 34–38, each chosen from the Output lists.
''' </summary>
Public Class Frm_OutPut
    Inherits Form
    Public Sub New()
        AddRows(Me, {34, 35, 36, 37, 38}, Output_C, Output_E)
    End Sub
End Class
