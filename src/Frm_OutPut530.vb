''' <summary>
''' Two rows at PY_Output and PY_Output + 1, from the Output530 lists.
''' </summary>
Public Class Frm_OutPut530
    Inherits Form
    Public Sub New()
        AddRows(Me, {PY_Output + 0, PY_Output + 1}, Output530_C, Output530_E)
    End Sub
End Class
