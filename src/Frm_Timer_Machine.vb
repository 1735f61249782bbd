''' <summary>定时试机 / Timing Commissioning (HAT560): ZJDataTime(定时试机时钟年..定时试机带载), all written but the remaining time.</summary>
Public Class Frm_Timer_Machine
    Inherits AdjustPage

    Public Sub New()
        Clock = True
        All = True
        Reg = HAT560_Adjust_Addr + HAT560_Adjust.定时试机时钟年
        For i = HAT560_Adjust.定时试机时钟年 To HAT560_Adjust.定时试机带载
            AddRow(i, CType(i, HAT560_Adjust).ToString, i <= HAT560_Adjust.定时试机时钟星期, i = HAT560_Adjust.定时试机持续剩余时间)
        Next
    End Sub
End Class
