''' <summary>数据校准 / Data Adjust (HAT520/HAT530): a row per Adjust_XS coefficient, the changed ones written at Addr_Adjust.</summary>
Public Class Frm_Calibrate_VoltCurrent520
    Inherits AdjustPage

    Public Sub New()
        Reg = Addr_Adjust
        For i = 0 To Adjust_XS.总数 - 1
            AddRow(i, CType(i, Adjust_XS).ToString)
        Next
    End Sub
End Class
