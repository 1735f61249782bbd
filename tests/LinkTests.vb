''' <summary>
''' Exercises the serial link between the main window and the controller process that Link.Start
''' brings up for a model name, judging results by the status bar, by the message texts UI collects
''' and by the request lines in Link.Log. Some tests drive one exchange directly with Link.Round;
''' others start the window's TmrMain through Connect and poll with Until until the timer-driven
''' work finishes. Connect resets the globals that earlier tests leave set, and Disconnect stops the
''' timer and the link, then calls ModelInit(0) to restore the loaded model's defaults. Most tests
''' undo their global changes in Finally blocks, because every body runs on UI's single thread and
''' the module state carries over to the next test.
''' </summary>
Public Class LinkTests
    <Fact>
    Public Sub ConnectShowsModelOfHAT560()
        UI.Run(Sub()
                   UI.Main()
                   Link.Start("HAT560")
                   Try
                       ' One round is enough here, with TmrMain stopped by UI.Main:
                       ' MonitorContrName and the RealTimeData word 一路电压UAB must already hold the
                       ' controller's answers afterwards.
                       Link.Round()
                       Assert.Equal("HAT560", MonitorContrName)
                       Assert.Equal(400, RealTimeData(HAT560_Jiankong.一路电压UAB))
                   Finally
                       Link.Stop()
                   End Try
               End Sub)
    End Sub

    ''' <summary>Starts the stand-in and runs the main window's link timer until the status bar names the model.</summary>
    Private Function Connect(ByVal model As String, Optional ByVal offerRead As Boolean = False) As FrmMain
        Dim window = UI.Main()
        Link.Start(model)
        ' With offerRead True, FirstConnect is cleared, and the test that passes True then finds
        ' 通讯已连接是否读取配置 as its first message; every other caller gets FirstConnect True.
        FirstConnect = Not offerRead
        ' MonitorContrName and WorkNum are cleared because other tests leave them set (WorkNum 3
        ' or 10 in the monitor and picture tests), so the timer starts from a blank name and step
        ' 0.
        MonitorContrName = ""
        WorkNum = 0
        window.TmrMain.Start()
        ' Once connected, the label ends with the model, e.g. "已连接 - HAT560".
        Until(Function() window.ToolStripStatusLabel2.Text.EndsWith(model))
        Return window
    End Function

    ''' <summary>
    ''' Calls done before each 50 ms pump, for at most 100 checks, so the wait lasts about 5 seconds
    ''' plus handler time; on timeout it returns without throwing, and the caller's next assert
    ''' reports the failure.
    ''' </summary>
    Private Sub Until(ByVal done As Func(Of Boolean))
        For i = 1 To 100
            If done() Then Exit Sub
            UI.Pump(50)
        Next
    End Sub

    ''' <summary>Stops the link and gives the loaded model its defaults back.</summary>
    Private Sub Disconnect(ByVal window As FrmMain)
        ' The timer stops before the link so that no tick sends requests in between.
        window.TmrMain.Stop()
        Link.Stop()
        window.ModelInit(0)
    End Sub

    Private Function Shown(ByVal text As ParaSet.info_Text) As Boolean
        ' True when a message box text collected by UI equals the Info text of that member; it is
        ' used as an Until condition.
        Return UI.Texts.Contains(Info(text))
    End Function

    Private Function Writes() As String()
        ' Keeps only function 06 lines and drops a fixed 13-character prefix, so each entry starts
        ' at the function code, e.g. "06 write reg 0 = 16".
        Return Link.Log().Where(Function(l) l.Contains(" 06 write")).Select(Function(l) l.Substring(13)).ToArray()
    End Function

    <Fact>
    Public Sub RescanListsPortsAndOpensTheChosenOneAddressKept()
        UI.Run(Sub()
                   Dim window = UI.Main()
                   Link.Start("HAT560")
                   Try
                       COM.Close()
                       window.ToolStripButton7.PerformClick()
                       ' The same index must name Link.Port in both the split button's items and
                       ' the 端口U drop-down, so both lists are filled in the same order.
                       Dim k = window.ToolStripSplitButton1.Items.IndexOf(Link.Port)
                       Assert.Equal(Link.Port, window.端口UToolStripMenuItem.DropDownItems(k).Text)
                       Assert.Equal(k, window.ToolStripSplitButton1.SelectedIndex)
                       Assert.True(COM.IsOpen)
                       ' Typing 300 leaves ModAddr at 1 while 254 is taken as typed, so the text
                       ' is applied to ModAddr as it changes.
                       window.ToolStripTextBox3.Text = "300"
                       Assert.Equal(1, CInt(ModAddr))
                       window.ToolStripTextBox3.Text = "254"
                       Assert.Equal(254, CInt(ModAddr))
                       window.ToolStripSplitButton1.Items.Clear()                ' as ComCheck leaves them on a machine with no ports
                       window.端口UToolStripMenuItem.DropDownItems.Clear()
                       ' Opening and hiding the menu with both lists empty must not throw.
                       window.端口UToolStripMenuItem.ShowDropDown()
                       window.端口UToolStripMenuItem.HideDropDown()
                   Finally
                       Link.Stop()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub FirstConnectionOffersToReadConfiguration()
        UI.Run(Sub()
                   Dim window = Connect("HAT560", True)
                   Try
                       ' The read runs on timer ticks after UI answers the question with its
                       ' default OK.
                       Until(Function() Shown(ParaSet.info_Text.读取配置完成))
                       Assert.Equal("已连接 - HAT560", window.ToolStripStatusLabel2.Text)
                       ' The question is the run's first message, because UI.Run clears Texts
                       ' before each body.
                       Assert.Equal(Info(ParaSet.info_Text.通讯已连接是否读取配置), UI.Texts(0))
                       ' The value read for 口令 lands in IndataConfig at index HAT560_Config1.口令.
                       Assert.Equal(1234, CInt(IndataConfig(HAT560_Config1.口令)))
                   Finally
                       Disconnect(window)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ConnectShowsHAT520AndHAT530AndRefusesWritingHAT560Configuration()
        UI.Run(Sub()
                   For Each model In {"HAT520", "HAT530"}
                       Dim window = Connect(model)
                       Try
                           Assert.Equal("已连接 - " & model, window.ToolStripStatusLabel2.Text)
                           ' Each model must be identified by a 0B info exchange answered 8B01
                           ' with its name, followed by a 03 read of one register at 35.
                           Assert.Contains(Link.Log(), Function(l) l.EndsWith("0B info -> 8B01 (" & model & ")"))
                           Assert.Contains(Link.Log(), Function(l) l.EndsWith("03 read reg 35 count 1"))
                           ' Clearing Texts makes Last() the write button's own message.
                           UI.Texts.Clear()
                           window.ToolStripButton2.PerformClick()
                           Assert.Equal(Info(ParaSet.info_Text.请选择正确的控制器型号), UI.Texts.Last())
                       Finally
                           Disconnect(window)
                       End Try
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub NoControllerShowsFailureWithAlternatingIcon()
        UI.Run(Sub()
                   Dim window = Connect("HAT560")
                   Try
                       ' TmrMain keeps ticking after the link stops, so its later exchanges find
                       ' no controller.
                       Link.Stop()
                       Dim tags As New HashSet(Of Object)
                       ' The label's Tag is sampled every 200 ms for two seconds; exactly two
                       ' distinct values mean the icon keeps switching between two states instead
                       ' of staying fixed.
                       For i = 1 To 10
                           UI.Pump(200)
                           tags.Add(window.ToolStripStatusLabel2.Tag)
                       Next
                       Assert.Equal(Info(ParaSet.info_Text.通讯失败), window.ToolStripStatusLabel2.Text)
                       Assert.Equal(2, tags.Count)
                   Finally
                       Disconnect(window)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ReadOfAnotherModelSwitchesModelFirst()
        UI.Run(Sub()
                   Dim window = Connect("HAT530")
                   Try
                       window.ToolStripButton1.PerformClick()
                       ' The progress bar shows at once, before the read completes.
                       Assert.True(window.ToolStripProgressBar1.Visible)
                       Until(Function() Shown(ParaSet.info_Text.读取配置完成))
                       ' The read loads the connected model, so InitValue(0) now holds HAT530.
                       Assert.Equal("HAT530", InitValue(0))
                       Assert.Equal(220, CInt(IndataConfig(PY_System + 1)))
                   Finally
                       ' HAT560 goes back into InitValue(0) before ModelInit runs, so later tests
                       ' find the HAT560 model loaded.
                       InitValue(0) = "HAT560"
                       Disconnect(window)
                       window.ModelInit()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ReadFailsWhenTheSecondHAT560BlockTimesOut()
        UI.Run(Sub()
                   Dim window = UI.Main()
                   Link.Start("HAT560")
                   ' The second line of the per-port .pids file gives the process id that the kill
                   ' commands suspend and resume.
                   Dim controller = IO.File.ReadAllLines("/tmp/hat500-link-" & IO.Path.GetFileName(Link.Port) & ".pids")(1)
                   Dim stall As System.Action = Nothing
                   ' stall posts itself again until the first block has arrived, then suspends the
                   ' controller with SIGSTOP, so the next block of the HAT560 read gets no answer.
                   stall = Sub()
                               If COM.BytesToRead > 0 Or Not Tmr_Rxd.Enabled Then    ' the first block is in
                                   Process.Start("kill", "-STOP " & controller).WaitForExit()
                               Else
                                   window.BeginInvoke(stall)
                               End If
                           End Sub
                   Try
                       MonitorContrName = "HAT560"
                       window.BeginInvoke(stall)
                       ' ReadConfig runs synchronously on this thread, so the posted stall can
                       ' only run while ReadConfig lets messages be processed; the read must fail,
                       ' show 读取数据失败 and never request register 86.
                       Assert.False(ReadConfig())
                       Assert.Contains(Info(ParaSet.info_Text.读取数据失败), UI.Texts)
                       Assert.DoesNotContain(Link.Log(), Function(l) l.Contains("read reg 86"))
                   Finally
                       ' The process is resumed with SIGCONT before the link is stopped.
                       Process.Start("kill", "-CONT " & controller).WaitForExit()
                       Link.Stop()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub WriteConfigurationWritesOnlyTheChangedRegister()
        UI.Run(Sub()
                   Dim window = Connect("HAT560", True)
                   Try
                       Until(Function() Shown(ParaSet.info_Text.读取配置完成))
                       ' After the read, only register 0 differs from what the controller
                       ' returned.
                       IndataConfig(0) = 16
                       OperatePower = 0
                       ' With OperatePower 0, the write raises a modal dialog, which OnDialog
                       ' passes to Fill with OperatePW(1, 0).
                       UI.OnDialog = Sub(d) Fill(d, OperatePW(1, 0))
                       window.ToolStripButton2.PerformClick()
                       Until(Function() Shown(ParaSet.info_Text.模块配置写入完成))
                       ' Unchanged registers are skipped, so exactly one 06 write is logged.
                       Assert.Equal({"06 write reg 0 = 16"}, Writes())
                       Assert.Equal(100, window.ToolStripProgressBar1.Value)
                   Finally
                       Disconnect(window)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub CancelStopsWriting()
        UI.Run(Sub()
                   Dim window = UI.Main()
                   Link.Start("HAT560")
                   Try
                       Link.Round()
                       ' XOR 1 makes every IndataConfig value differ from its ModConfig value, so
                       ' without the cancel every register would be written.
                       IndataConfig = ModConfig.Select(Function(v) CUShort(v Xor 1)).ToArray()
                       window.Button1.Visible = True
                       ' The timer stops itself before clicking, so Button1 is clicked once, from
                       ' within WriteConfig's loop.
                       Dim t As New Timer With {.Interval = 1}
                       AddHandler t.Tick, Sub()
                                              t.Stop()
                                              window.Button1.PerformClick()
                                          End Sub
                       t.Start()
                       Assert.False(WriteConfig())
                       Assert.Contains(Info(ParaSet.info_Text.确定要取消), UI.Texts)
                       ' UI answers 确定要取消 with OK, so WriteConfig returns False after between 1
                       ' and 57 writes.
                       Assert.InRange(Writes().Length, 1, 57)
                   Finally
                       CancelFlag = 1
                       Disconnect(window)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub BelowVersion220NothingIsWrittenFromIndex54()
        UI.Run(Sub()
                   Dim window = UI.Main()
                   Link.Start("HAT560")
                   Try
                       Link.Round()
                       ' Only indices 52 and 55 differ from ModConfig.
                       IndataConfig = ModConfig.Select(Function(v, i) CUShort(If(i = 52 Or i = 55, v Xor 1, v))).ToArray()
                       ' With version &H210, below &H220, the change at index 55 (past 54) must
                       ' produce no write; the change at index 52 gives the single write logged as
                       ' register 67 = 174.
                       HAT560Version = &H210
                       Assert.True(WriteConfig())
                       Assert.Equal({"06 write reg 67 = 174"}, Writes())
                   Finally
                       Disconnect(window)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub CrcIsTheModbusCrc()
        ' Both bytes start at &HFF, and Calc_CRC folds in one byte per call.
        CRCH = &HFF
        CRCL = &HFF
        For Each b As Byte In {1, 3, 0, 0, 0, 10}
            Calc_CRC(b)
        Next
        ' The Modbus request 01 03 00 00 00 0A is sent with check bytes C5 CD, so CRCL must end as
        ' &HC5 and CRCH as &HCD.
        Assert.Equal(&HC5CD, CInt(CRCL) * 256 + CRCH)
    End Sub
End Class
