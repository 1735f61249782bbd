''' <summary>
''' Rows at PY_Module offsets 0–2, plus offset 3 with BreakSet530 choices when InitValue(0) is
''' "HAT530".
''' </summary>
Public Class Frm_Module520
    Inherits Form
    Public Sub New()
        Dim s As Integer = PY_Module
        AddRows(Me, {s}, ChangePri_C, ChangePri_E)
        AddRows(Me, {s + 1})
        AddRows(Me, {s + 2}, AutoHand_C, AutoHand_E)
        If InitValue(0) = "HAT530" Then AddRows(Me, {s + 3}, BreakSet530_C, BreakSet530_E)
    End Sub
End Class
