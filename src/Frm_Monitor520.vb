''' <summary>
''' Monitoring page of a HAT520 or HAT530, from RealTimeData in Monitor order: values, states in
''' words with their delays, model and versions, the Jiankong_1-3 lamps, the switches, remote buttons.
''' </summary>
Public Class Frm_Monitor520
    Inherits MonitorPage

    Public Sub New()
        Table({"UAB (V)", "UBC (V)", "UCA (V)", "UA (V)", "UB (V)", "UC (V)", "UA (°)", "UB (°)", "UC (°)", "F (Hz)"})
        Dim names() As String = If(InitValue(1) = 1, {"ATS State", "1# State", "2# State", "1# Normal Delay", "2# Normal Delay", "Model", "Software Version", "Hardware Version", "Release Date"},
                                   {"ATS状态", "一路状态", "二路状态", "一路电压正常延时时间", "二路电压正常延时时间", "控制器型号", "软件版本", "硬件版本", "发布日期"})
        For i = 0 To 8
            Cell(names(i), 280, 10 + i * 22) : Values.Add(Cell("", 430, 10 + i * 22))
        Next
        Switch(0, 640, 10) : Switch(1, 700, 10)
        Dim fs() As HAT520_Fun05 = {HAT520_Fun05.遥控一路合闸, HAT520_Fun05.遥控二路合闸, HAT520_Fun05.自动手动模式, HAT520_Fun05.手动}
        For i = 0 To 3
            Remote(fs(i).ToString(), fs(i), 640, 80 + i * 30)
        Next
        ' Jiankong_1-3 are the words at Monitor.一路开关状态, 一路异常 and 输出口状态.
        Dim words() As Type = {GetType(Jiankong_1), GetType(Jiankong_2), GetType(Jiankong_3)}, n As Integer
        For k = 0 To 47
            If k Mod 16 = 0 Then n = 0
            Dim name As String = [Enum].GetName(words(k \ 16), k Mod 16)
            If Not name.StartsWith("保留") Then Lamp(name, k, 10 + (k \ 16) * 200, 260 + n * 22) : n += 1
        Next
    End Sub

    Protected Overrides Sub ShowData()
        ' A HAT560's 20 words (ModelInit, or a HAT560 on the link) are not this page's: it keeps its last values.
        If RealTimeData.Length < Monitor.总数 Then Exit Sub
        For i = 0 To 19
            Dim v As UInt16 = RealTimeData(If(i < 10, Monitor.一路UAB, Monitor.二路UAB - 10) + i)
            Values(i).Text = If(i Mod 10 = 9, Format(v / 10, "0.0"), CStr(v))
        Next
        Values(20).Text = State(ATSAction_C, ATSAction_E, Monitor.ATS状态)
        Values(21).Text = State(State1_C, State1_E, Monitor.一路状态)
        Values(22).Text = State(State2_C, State2_E, Monitor.二路状态)
        Values(23).Text = DisTime(RealTimeData(Monitor.一路电压正常延时时间))
        Values(24).Text = DisTime(RealTimeData(Monitor.二路电压正常延时时间))
        For i = 0 To 2
            Values(25 + i).Text = RealTimeData(Monitor.控制器型号 + i)
        Next
        Values(28).Text = RealTimeData(Monitor.发布年) & "-" & RealTimeData(Monitor.发布月) & "-" & RealTimeData(Monitor.发布日)
        For Each p In Lamps
            SetLed520(Monitor.一路开关状态 + p.Tag \ 16, p.Tag Mod 16, p, True)
        Next
        SetInput530(Monitor.一路开关状态, Jiankong_1.一路开关状态, Switches(0))
        SetInput530(Monitor.一路开关状态, Jiankong_1.二路开关状态, Switches(1))
    End Sub

    ''' <summary>The state at register k in words (blank outside its table) and its delay at k + 1.</summary>
    Private Function State(ByVal c() As String, ByVal e() As String, ByVal k As Integer) As String
        Dim t() As String = If(InitValue(1) = 1, e, c)
        Return If(RealTimeData(k) < t.Length, t(RealTimeData(k)), "") & "  " & DisTime(RealTimeData(k + 1))
    End Function
End Class
