''' <summary>
''' Rows at PY_System offsets 0, 1, 3–6, 8–10, 19 and 20; offsets 0, 3, 19 and 20 are choice lists.
''' </summary>
Public Class Frm_Voltage
    Inherits Form
    Public Sub New()
        Dim s As Integer = PY_System
        AddRows(Me, {s}, SystemSet520_C, SystemSet520_E)
        AddRows(Me, {s + 1})
        AddRows(Me, {s + 3}, Enable_C, Enable_E)
        AddRows(Me, {s + 4, s + 5, s + 6, s + 8, s + 9, s + 10})
        AddRows(Me, {s + 19, s + 20}, Enable_C, Enable_E)
    End Sub
End Class
