''' <summary>
''' 日期/时间 / Data/Time (HAT560): the controller clock from ZJDataTime(时钟年..时钟星期) through BCDYear..BCDWeek,
''' and Write: the chosen date and time as seven BCD values (week as DayOfWeek) at HAT560_Adjust_Addr.
''' </summary>
Public Class Frm_Calibrate_DataTime
    Inherits AdjustPage
    Friend Clk As New Label With {.AutoSize = True}
    Friend Picker As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd HH:mm:ss", .Width = 200}

    Public Sub New()
        Clock = True
        ' Buffer's seven words go to consecutive registers from this one: year, month, day, hour,
        ' minute, second, then week.
        Reg = HAT560_Adjust_Addr
        Table.Controls.Add(New Label With {.Text = IIf(InitValue(1) = 1, "Module time", "模块时间"), .AutoSize = True})
        Table.Controls.Add(Clk)
        Table.SetColumnSpan(Clk, 2)
        Table.Controls.Add(New Label With {.Text = IIf(InitValue(1) = 1, "Set time", "设定时间"), .AutoSize = True})
        Table.Controls.Add(Picker)
    End Sub

    ''' <summary>
    ''' This replaces the base page's row update, and this page adds no rows. Each clock word prints
    ''' as two hex digits, so &amp;H21 shows as 21.
    ''' </summary>
    Protected Overrides Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs)
        BCDYear = ZJDataTime(HAT560_Adjust.时钟年).ToString("X2")
        BCDMonth = ZJDataTime(HAT560_Adjust.时钟月).ToString("X2")
        BCDDay = ZJDataTime(HAT560_Adjust.时钟日).ToString("X2")
        BCDHour = ZJDataTime(HAT560_Adjust.时钟时).ToString("X2")
        BCDMinute = ZJDataTime(HAT560_Adjust.时钟分).ToString("X2")
        BCDSecond = ZJDataTime(HAT560_Adjust.时钟秒).ToString("X2")
        ' The week word is used as an index into Week_E or Week_C, not as BCD.
        BCDWeek = If(InitValue(1) = 1, Week_E, Week_C)(ZJDataTime(HAT560_Adjust.时钟星期))
        ' The year word holds only two digits, so "20" is put in front.
        Clk.Text = "20" & BCDYear & "-" & BCDMonth & "-" & BCDDay & " " & BCDHour & ":" & BCDMinute & ":" & BCDSecond & " " & BCDWeek
    End Sub

    Protected Overrides Function Buffer() As UInt16()
        ' b packs 0..99 into BCD. For example, 45 gives 4 * 16 + 5 = 69, which is &H45. DayOfWeek
        ' goes out unpacked, with Sunday as 0.
        Dim t As Date = Picker.Value, b = Function(v As Integer) CUShort((v \ 10) * 16 + v Mod 10)
        Return New UInt16() {b(t.Year Mod 100), b(t.Month), b(t.Day), b(t.Hour), b(t.Minute), b(t.Second), t.DayOfWeek}
    End Function
End Class
