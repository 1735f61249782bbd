''' <summary>数据校准 / Data Adjust (HAT560): a row per CompanyJZ coefficient but 保留, the changed ones written at CompanyJZAddr.</summary>
Public Class Frm_Calibrate_VoltCurrent
    Inherits AdjustPage

    Public Sub New()
        Reg = CompanyJZAddr
        For i = 0 To CompanyJZ.总数 - 1
            If Not CType(i, CompanyJZ).ToString.StartsWith("保留") Then AddRow(i, CType(i, CompanyJZ).ToString)
        Next
    End Sub
End Class
