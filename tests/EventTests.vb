Public Class EventTests
    ''' <summary>A new event page opened from the tree, and the HAT560 stand-in (three records of its own).</summary>
    Private Function OpenPage() As Frm_Event
        ' Without this, the default instance left by an earlier test would be reused.
        Global.HAT500.My.MyProject.Forms.Frm_Event = Nothing
        UI.Main().TreeViewEvents("历史记录及模块信息")
        Link.Start("HAT560")
        Return Global.HAT500.My.MyProject.Forms.Frm_Event
    End Function

    <Fact>
    Public Sub ReadFillsGridNewestFirstInEnglish()
        UI.Run(Sub()
                   InitValue(1) = 1
                   Try
                       Dim page = OpenPage(), g = page.DataGridView1
                       page.Button1.PerformClick()
                       ' Read stays disabled until a round brings the records in.
                       Assert.False(page.Button1.Enabled)
                       Link.Round()
                       Assert.True(page.Button1.Enabled)
                       Assert.Contains(Info(ParaSet.info_Text.读历史记录成功), UI.Texts)
                       Assert.Equal("Time", g.Columns(0).HeaderText)
                       ' The last grid row holds no record, so RowCount - 1 rows are read; Right
                       ' keeps the time, and the newest record, 07:30, comes first.
                       Assert.Equal({"07:30:00 1# Shut", "06:30:00 2# Shut", "05:30:00 1# Shut"},
                                    Enumerable.Range(0, g.RowCount - 1).Select(Function(r) Right(CStr(g(0, r).Value), 8) & " " & CStr(g(5, r).Value)))
                       Assert.Equal({"UA1=230" & vbCrLf & "UB1=231" & vbCrLf & "UC1=229", "UA2=228" & vbCrLf & "UB2=232" & vbCrLf & "UC2=230", "50.0", "49.9", "1# Volt normal", "2# Volt normal"},
                                    {1, 2, 3, 4, 6, 7}.Select(Function(k) CStr(g(k, 0).Value)))
                   Finally
                       InitValue(1) = 0
                       Link.Stop()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ClearEmptiesLogAndGridThenReadOfEmptyLogEnablesButton()
        UI.Run(Sub()
                   Dim page = OpenPage()
                   Try
                       page.Button1.PerformClick()
                       Link.Round()
                       OperatePower = 1
                       ' Clearing needs level 1 and shows a prompt first; the next round does the
                       ' clearing.
                       page.BtnClear.PerformClick()
                       Assert.Contains(Info(ParaSet.info_Text.清除历史记录提示), UI.Texts)
                       Link.Round()
                       Assert.Contains(Info(ParaSet.info_Text.清除历史记录成功), UI.Texts)
                       Assert.Equal(1, page.DataGridView1.RowCount)
                       page.Button1.PerformClick()
                       Link.Round()
                       Assert.True(page.Button1.Enabled)
                       Assert.Equal(1, page.DataGridView1.RowCount)
                       Assert.EndsWith("0C header WriteNum 0 ReadNum 0", Link.Log().Last(Function(l) l.Contains("0C")))
                   Finally
                       OperatePower = 0
                       Link.Stop()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ModuleInfoShowsModelVersionAndFactoryDate()
        UI.Run(Sub()
                   Dim page = OpenPage()
                   Try
                       Link.Round()
                       ' The page's timer needs time to show the module info that the round read.
                       UI.Pump(1200)
                       Assert.Equal("控制器型号: 560    控制器版本号: 231    出厂年限: 2021    出厂月日: 0615", page.LblInfo.Text)
                   Finally
                       Link.Stop()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ReadEventlogReadsWrappedRingNewestFirst()
        UI.Run(Sub()
                   UI.Main()
                   Link.Start("HAT560")
                   Try
                       For i = 1 To 48
                           Assert.True(ReadWriteData(ModAddr, 5, 2, &HFF00, 0))
                       Next
                       Assert.True(ReadEventlog())
                       Dim times = Enumerable.Range(0, EventLog.GetLength(0)).Select(Function(r) EventLog(r, 0)).ToArray()
                       Assert.Equal(50, times.Length)
                       Assert.Equal(times.OrderByDescending(Function(t) t), times)
                       Assert.Equal("2021/06/15" & vbCrLf & "06:30:00", times(49))
                   Finally
                       Link.Stop()
                   End Try
               End Sub)
    End Sub
End Class
