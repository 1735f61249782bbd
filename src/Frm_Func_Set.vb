''' <summary>
''' Rows for slots 51–53 and 55–57; 51, 53 and 55 are choice lists.
''' </summary>
Public Class Frm_Func_Set
    Inherits Form
    Public Sub New()
        AddRows(Me, {51}, Language_C, Language_E)
        AddRows(Me, {52})
        AddRows(Me, {53}, AutoHand_C, AutoHand_E)
        AddRows(Me, {55}, Enable_C, Enable_E)
        AddRows(Me, {56, 57})
    End Sub
End Class
