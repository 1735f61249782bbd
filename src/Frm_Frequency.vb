''' <summary>
''' Nine configuration rows at PY_System offsets 2 and 11–18; offsets 11 and 15 choose from the
''' Enable lists.
''' </summary>
Public Class Frm_Frequency
    Inherits Form
    Public Sub New()
        Dim s As Integer = PY_System
        AddRows(Me, {s + 2})
        AddRows(Me, {s + 11}, Enable_C, Enable_E)
        AddRows(Me, {s + 12, s + 13, s + 14})
        AddRows(Me, {s + 15}, Enable_C, Enable_E)
        AddRows(Me, {s + 16, s + 17, s + 18})
    End Sub
End Class
