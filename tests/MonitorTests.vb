''' <summary>
''' Checks the monitoring page that the tree's 远程监控 node opens for HAT560, HAT520 and HAT530. Values
''' placed in RealTimeData and BitData must show up in page.Values, lamp images and switch images
''' once the page's timer has run during UI.Pump(700). Confirmed remote buttons must set
''' ComCmd.RemoteControl, which the tests send by running HAT560_Main with WorkNum 3 and then read
''' back through Link.Round. Open closes the current page and clears both default form instances so
''' that each test gets a new page, Shows compares the pixel at (8, 8) of two bitmaps, and Lit
''' returns the Tags of the lamps that show the lit image.
''' </summary>
Public Class MonitorTests
    ''' <summary>The monitoring page as the tree opens it (a new instance each time).</summary>
    Private Function Open() As MonitorPage
        fr.Close()
        ' With both defaults cleared, the tree builds a new Frm_Monitor or Frm_Monitor520, which
        ' fr then refers to.
        Global.HAT500.My.MyProject.Forms.Frm_Monitor = Nothing : Global.HAT500.My.MyProject.Forms.Frm_Monitor520 = Nothing
        UI.Main().TreeViewEvents("远程监控")
        Return fr
    End Function

    Private Function Shows(ByVal p As PictureBox, ByVal img As Bitmap) As Boolean
        ' One pixel at (8, 8) tells the images apart, which needs both images to be at least 9 by
        ' 9 pixels.
        Return CType(p.Image, Bitmap).GetPixel(8, 8) = img.GetPixel(8, 8)
    End Function

    Private Function Lit(ByVal page As MonitorPage) As Integer()
        ' A lamp's Tag is its number k in the word-and-bit layout noted at the lamp assert.
        Return page.Lamps.Where(Function(p) Shows(p, HAT500.My.Resources.LED亮)).Select(Function(p) CInt(p.Tag)).ToArray()
    End Function

    <Fact>
    Public Sub HAT560PageShowsValuesLampBitsAndSwitches()
        UI.Run(Sub()
                   UI.Main()
                   MonitorContrName = "HAT560"
                   Dim page = Open()
                   RealTimeData(HAT560_Jiankong.二路电压UA) = 231
                   RealTimeData(HAT560_Jiankong.一路频率) = 501
                   ' Word 0 = 4 sets bit 2 and word 1 = 8 sets bit 3, so lamps 2 and 16 + 3 = 19
                   ' light, and the assert names these as 二路开关状态 and 16 + 一路缺相.
                   BitData = New UInt16() {4, 8, 0}
                   UI.Pump(700)
                   ' 一路频率 501 is shown with one decimal as 50.1, while 二路电压UA 231 is shown as is
                   ' in Values(10).
                   Assert.Equal({"231", "50.1"}, {page.Values(7 + 3).Text, page.Values(6).Text})
                   Assert.Equal({JianKong1.二路开关状态, 16 + JianKong2.一路缺相}, Lit(page))   ' lamp k: bit k Mod 16 of word k \ 16
                   Assert.True(Shows(page.Switches(1), HAT500.My.Resources.开关_合))
                   Assert.False(Shows(page.Switches(0), HAT500.My.Resources.开关_合))
               End Sub)
    End Sub

    <Fact>
    Public Sub HAT560RemoteButtonIsConfirmedSentAndShown()
        UI.Run(Sub()
                   UI.Main()
                   Link.Start("HAT560")
                   Try
                       OperatePower = 1
                       Link.Round()
                       Dim page = Open()
                       Assert.Contains(CInt(JianKong1.自动或者手动模式), Lit(page))
                       Dim button = page.Controls.OfType(Of Button).Single(Function(b) b.Text = "自动手动模式")
                       ' A cancelled confirmation leaves RemoteControl at 0; OK stores the
                       ' HAT560_Fun05 member plus one.
                       UI.Answer = DialogResult.Cancel
                       button.PerformClick()
                       Assert.Equal(0, ComCmd.RemoteControl)
                       UI.Answer = DialogResult.OK
                       button.PerformClick()
                       Assert.Equal(HAT560_Fun05.自动手动模式 + 1, ComCmd.RemoteControl)
                       ' Step 3 sends the command as a 05 write of FF00 to coil 4, and the next
                       ' round reports the lamp off.
                       WorkNum = 3 : HAT560_Main()
                       Assert.Contains(Link.Log(), Function(l) l.Contains("05 coil 4 = FF00"))
                       Link.Round() : UI.Pump(700)
                       Assert.DoesNotContain(CInt(JianKong1.自动或者手动模式), Lit(page))
                   Finally
                       Link.Stop() : OperatePower = 0
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub HAT520PageShowsStatesInWordsInTheLanguage()
        UI.Run(Sub()
                   UI.Main()
                   MonitorContrName = "HAT520" : InitValue(1) = "1"
                   ReDim RealTimeData(19)       ' a HAT560's words, as ModelInit leaves them: the page stays blank
                   Try
                       Dim page = Open()
                       Assert.Equal("", page.Values(0).Text)
                       ' With 43 words the page fills in; ATS状态 11 still yields the label "ATS
                       ' State".
                       ReDim RealTimeData(42)
                       RealTimeData(Monitor.一路UAB) = 400 : RealTimeData(Monitor.二路频率) = 499
                       RealTimeData(Monitor.ATS状态) = 11     ' outside ATSAction
                       ' InitValue(1) = "1" gives the English text, and 90 seconds of delay reads
                       ' "1m 30s".
                       RealTimeData(Monitor.一路状态) = 1 : RealTimeData(Monitor.一路状态延时值) = 90
                       RealTimeData(Monitor.一路开关状态) = 1 << Jiankong_1.自动_手动
                       RealTimeData(Monitor.一路异常) = 1 << Jiankong_2.二路异常
                       UI.Pump(700)
                       Assert.Equal({"400", "49.9", "  0s", "1# Normal Delay  1m 30s"}, {page.Values(0).Text, page.Values(19).Text, page.Values(20).Text, page.Values(21).Text})
                       Assert.Contains(page.Controls.OfType(Of Label), Function(l) l.Text = "ATS State")
                       ' The HAT520 page has 25 lamps, and they follow the same numbering: word 0
                       ' bit k is lamp k, word 1 bit k is lamp 16 + k.
                       Assert.Equal(25, page.Lamps.Count)     ' no 保留
                       Assert.Equal({Jiankong_1.自动_手动, 16 + Jiankong_2.二路异常}, Lit(page))
                   Finally
                       ' Restores the 20-word array, language "0" and HAT560 for later tests.
                       InitValue(1) = "0" : MonitorContrName = "HAT560" : ReDim RealTimeData(19)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub HAT530IsDetectedAndRemoteClosesSwitch2()
        UI.Run(Sub()
                   UI.Main()
                   Link.Start("HAT530")
                   Try
                       OperatePower = 1
                       Link.Round()
                       Dim page = Open()
                       ' A HAT530 opens the same Frm_Monitor520 page as a HAT520, showing "530" in
                       ' Values(25).
                       Assert.IsType(Of Frm_Monitor520)(page)
                       Assert.Equal("530", page.Values(25).Text)
                       page.Controls.OfType(Of Button).Single(Function(b) b.Text = "遥控二路合闸").PerformClick()
                       Assert.Equal(HAT520_Fun05.遥控二路合闸 + 1, ComCmd.RemoteControl)
                       WorkNum = 3 : HAT560_Main()
                       ' After the round, the 遥控二路合闸 command shows switch 2 closed and switch 1
                       ' open.
                       Link.Round() : UI.Pump(700)
                       Assert.True(Shows(page.Switches(1), HAT500.My.Resources.开关_合))
                       Assert.False(Shows(page.Switches(0), HAT500.My.Resources.开关_合))
                   Finally
                       Link.Stop() : OperatePower = 0 : MonitorContrName = "HAT560" : UI.Main().ModelInit(0)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub DisTimeShowsSecondsMinutesHoursDays()
        ' Non-zero units are written with a space after each unit except seconds, and zero units
        ' are left out; e.g. 90061 = 86400 + 3600 + 60 + 1 gives "1d 1h 1m 1s", and 120 gives "2m
        ' ".
        Assert.Equal({"59s", "2m ", "1m 30s", "1h 1s", "2h 30m ", "1d 1h 1m 1s"}, {59, 120, 90, 3601, 9000, 90061}.Select(Function(s) DisTime(s)))
    End Sub
End Class
