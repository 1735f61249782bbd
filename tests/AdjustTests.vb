Public Class AdjustTests
    ''' <summary>Runs body with the stand-in as model, in Chinese, at engineer level (no password asked), and closes the page after.</summary>
    Private Sub WithLink(ByVal model As String, ByVal body As Action(Of FrmMain))
        UI.Run(Sub()
                   Dim w = UI.Main()
                   Link.Start(model)
                   InitValue(1) = 0
                   OperatePower = 1
                   Try
                       body(w)
                   Finally
                       fr.Close()
                       OperatePower = 0
                       Link.Stop()
                   End Try
               End Sub)
    End Sub

    Private Sub Read()
        Link.Round()
        ' Gives the page's timer time to show what the round just read into its boxes.
        UI.Pump(600)
    End Sub

    Private Function Writes() As String()
        ' Keeps only the text after "reg ", so a log line ending in "reg 52 = 1021" yields "52 =
        ' 1021"; the whole log is read again on each call.
        Return Link.Log().Where(Function(l) l.Contains(" 06 write")).Select(Function(l) l.Substring(l.IndexOf("reg ") + 4)).ToArray()
    End Function

    Private Sub CtrlJZ(ByVal w As FrmMain)
        For Each c In {ControlChars.Lf, ChrW(26)}
            ' OnKeyPress is protected, so it is called through reflection, first with a line feed
            ' (Ctrl+J) and then with character 26 (Ctrl+Z), as typing the pair would.
            GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w, {New KeyPressEventArgs(c)})
        Next
    End Sub

    <Fact>
    Public Sub ClockPageShowsControllerClockAndWritesChosenTimeInBCD()
        WithLink("HAT560", Sub(w)
                               w.TreeViewEvents("日期/时间")
                               Dim p As Frm_Calibrate_DataTime = fr
                               Read()
                               Assert.Matches("^2021-06-15 08:3\d:\d\d 星期二$", p.Clk.Text)
                               p.Picker.Value = #2/29/2024 1:45:10 PM#
                               p.BtnWrite.PerformClick()
                               Read()
                               ' The chosen time goes out in BCD, one register each from 128 to
                               ' 134: year 24 is 0x24 = 36, month 2, day 0x29 = 41, hour 0x13 =
                               ' 19, minute 0x45 = 69 and second 0x10 = 16, then 4 for Thursday.
                               Assert.Equal({"128 = 36", "129 = 2", "130 = 41", "131 = 19", "132 = 69", "133 = 16", "134 = 4"}, Writes())
                               Assert.Matches("^2024-02-29 13:45:1\d 星期四$", p.Clk.Text)
                           End Sub)
    End Sub

    <Fact>
    Public Sub TimingCommissioningWritesStartAndDurationButNotRemainingTime()
        WithLink("HAT560", Sub(w)
                               w.TreeViewEvents("定时试机")
                               Dim p As Frm_Timer_Machine = fr
                               Read()
                               Assert.Equal({"21", "9", "30"}, {p.Cur(0).Text, p.Cur(3).Text, p.Cur(8).Text})
                               ' &H10 is entered here and is shown back as "10" once the write has
                               ' been read.
                               p.NewV(3).Value = &H10
                               Dim box = p.NewV(8).Controls.OfType(Of TextBox).Single()
                               box.Text = "4"
                               UI.Pump(600)        ' the page's timer ticks while the value is half typed
                               box.Text = "45"
                               p.BtnWrite.PerformClick()
                               Read()
                               ' Ten registers are written, none of them register 144, and slot
                               ' 8's typed 45 lands at register 143.
                               Assert.Equal(10, Writes().Length)
                               Assert.DoesNotContain(Writes(), Function(l) l.StartsWith("144 "))
                               Assert.Contains("143 = 45", Writes())
                               Assert.Equal({"10", "45"}, {p.Cur(3).Text, p.Cur(8).Text})
                           End Sub)
    End Sub

    <Fact>
    Public Sub DataAdjustShownByKeysWritesChangedCoefficientAlone()
        WithLink("HAT560", Sub(w)
                               CtrlJZ(w)
                               Dim p As Frm_Calibrate_VoltCurrent = fr
                               Read()
                               Assert.Equal(12, p.Cur.Count)
                               Assert.Equal("1020", p.Cur(1).Text)
                               p.NewV(1).Value = 1021
                               p.BtnWrite.PerformClick()
                               ' This is checked before the round sends it: 1 in the upper 16 bits
                               ' and 51 in the lower, 65587 in all; slot 1 then lands at register
                               ' 52.
                               Assert.Equal(1UI << 16 Or 51UI, ComCmd.WriteJZData)
                               Read()
                               ' Only the changed coefficient is written.
                               Assert.Equal({"52 = 1021"}, Writes())
                               Assert.Equal("1021", p.Cur(1).Text)
                               ' The key pair is sent again, and the tree's third node is then
                               ' checked to hold a single child.
                               CtrlJZ(w)
                               Assert.Equal(1, w.TreeView1.Nodes(2).Nodes.Count)
                           End Sub)
    End Sub

    <Fact>
    Public Sub DataAdjust520WritesAtAddrAdjustPlusIndex()
        WithLink("HAT520", Sub(w)
                               InitValue(0) = "HAT520"
                               w.ModelInit()
                               Try
                                   CtrlJZ(w)
                                   Dim p As Frm_Calibrate_VoltCurrent520 = fr
                                   Read()
                                   Assert.Equal("100", p.Cur(12).Text)
                                   p.NewV(12).Value = 120
                                   p.BtnWrite.PerformClick()
                                   Read()
                                   ' Slot 12 lands at register 2012.
                                   Assert.Equal({"2012 = 120"}, Writes())
                                   CtrlJZ(w)
                                   Assert.Equal(2, w.TreeView1.Nodes.Count)
                               Finally
                                   ' Puts the model back even on failure, so later tests find
                                   ' HAT560.
                                   InitValue(0) = "HAT560"
                                   w.ModelInit()
                               End Try
                           End Sub)
    End Sub

    <Fact>
    Public Sub RefusedPasswordWritesNothing()
        WithLink("HAT560", Sub(w)
                               OperatePower = 2
                               ' Level 2 asks for a password; closing the dialog unanswered must
                               ' leave the log without writes and WriteJZData at 0.
                               UI.OnDialog = Sub(d) d.Close()
                               w.TreeViewEvents("日期/时间")
                               CType(fr, Frm_Calibrate_DataTime).BtnWrite.PerformClick()
                               Read()
                               Assert.Empty(Writes())
                               Assert.Equal(0UI, ComCmd.WriteJZData)
                           End Sub)
    End Sub
End Class
