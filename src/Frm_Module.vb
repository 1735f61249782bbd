''' <summary>
''' Rows for slots 28–33: 28 and 29 numeric, 30–33 from four choice lists.
''' </summary>
Public Class Frm_Module
    Inherits Form
    Public Sub New()
        AddRows(Me, {28, 29})
        AddRows(Me, {30}, SystemSet_C, SystemSet_E)
        AddRows(Me, {31}, BreakSet_C, BreakSet_E)
        AddRows(Me, {32}, ConnInput_C, ConnInput_E)
        AddRows(Me, {33}, ChangePri_C, ChangePri_E)
    End Sub
End Class
