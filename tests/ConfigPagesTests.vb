Public Class ConfigPagesTests
    ''' <summary>The value box of slot i on the open page.</summary>
    Private Shared Function Box(ByVal i As Integer) As Object
        ' Returned as Object so the callers' .Value, .Text and .SelectedIndex are bound late; it
        ' throws when no control on the page has the Tag i.
        Return fr.Controls.Cast(Of Control).First(Function(c) Equals(c.Tag, i))
    End Function

    ''' <summary>The main window after File > New > HAT560 in Chinese, on its Module page.</summary>
    Private Shared Function NewHAT560() As FrmMain
        Dim w = UI.Main()
        InitValue(1) = 0
        w.HAT560ToolStripMenuItem.PerformClick()
        Return w
    End Function

    ''' <summary>Answers the next file dialog with the file.</summary>
    Private Shared Sub Choose(ByVal file As String)
        UI.OnDialog = Sub(d)
                          ' The editable combo box is taken as the dialog's file name box; the
                          ' handler stays set, so every later dialog in the test gets the same
                          ' file.
                          d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                          CType(d.AcceptButton, Button).PerformClick()
                      End Sub
    End Sub

    <Fact>
    Public Sub NewHAT560ShowsDefaultsOnModulePage()
        UI.Run(Sub()
                   NewHAT560()
                   Assert.IsType(Of Frm_Module)(fr)
                   Assert.Equal("口令设置", fr.Controls(2).Text)
                   ' 318D keeps both sides Decimal, so the comparison is not between a Decimal and
                   ' an Integer.
                   Assert.Equal(318D, Box(29).Value)
                   Assert.Equal("1#市电 2#发电", Box(30).Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub PageStoresOnToggleWithReadWriteFlagFalseAndOnClose()
        UI.Run(Sub()
                   Dim w = NewHAT560()
                   Box(29).Value = 999
                   ReadWriteFlag = False
                   ' Toggling Enabled while ReadWriteFlag is False is what stores the box into
                   ' IndataConfig, so 999 is seen there at once.
                   fr.Enabled = False
                   fr.Enabled = True
                   Assert.Equal(999, CInt(IndataConfig(29)))
                   Box(30).SelectedIndex = 2
                   ' Selecting another tree node leaves the page, which stores slot 30's new index
                   ' 2.
                   w.TreeView1.SelectedNode = w.TreeView1.Nodes(0).Nodes(1)
                   Assert.Equal(2, CInt(IndataConfig(30)))
               End Sub)
    End Sub

    <Fact>
    Public Sub NotWriteDataKeepsClosingPageFromStoring()
        UI.Run(Sub()
                   NewHAT560()
                   Box(29).Value = 999
                   ' With NOTWriteData set, closing does not store, so slot 29 keeps its default
                   ' 318; the flag is cleared again right after so later steps store normally.
                   NOTWriteData = True
                   fr.Close()
                   NOTWriteData = False
                   Assert.Equal(318, CInt(IndataConfig(29)))
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsThenOpenBringsEditsBack()
        UI.Run(Sub()
                   Dim w = NewHAT560(), f = IO.Path.GetTempFileName() & ".hgm"
                   Box(29).Value = 4321
                   ReadWriteFlag = True ' as after Open or Read: the dialog disabling FrmMain must not put IndataConfig back
                   Choose(f)
                   w.另存为ToolStripMenuItem.PerformClick()
                   ' The file holds name=value lines, here the Chinese name of slot 29 with the
                   ' edited value.
                   Assert.Contains("口令设置=4321", IO.File.ReadAllLines(f))
                   ' A new HAT560 resets the values, so 4321 can only come back from the file;
                   ' Choose's handler answers the Open dialog with the same file.
                   w.HAT560ToolStripMenuItem.PerformClick()
                   w.OpenToolStripMenuItem.PerformClick()
                   Assert.Equal(4321D, Box(29).Value)
               End Sub)
    End Sub

    <Fact>
    Public Sub OpenRefusesFileOfOtherModelAndNonConfigFile()
        UI.Run(Sub()
                   Dim w = NewHAT560(), f = IO.Path.GetTempFileName() & ".hgm"
                   ' The first file's header names HAT520 and the second file has no header at
                   ' all; each is refused with the same message.
                   IO.File.WriteAllText(f, "Controller Type=HAT520" & vbCrLf & "Version=1" & vbCrLf & "a=7" & vbCrLf)
                   Choose(f)
                   w.OpenToolStripMenuItem.PerformClick()
                   IO.File.WriteAllText(f, "hello world" & vbCrLf)
                   w.OpenToolStripMenuItem.PerformClick()
                   Assert.Equal(2, UI.Texts.FindAll(Function(t) t = "文件类型错误!").Count)
                   ' Slot 0 keeps its HAT560 default of 10, so neither refused file was loaded.
                   Assert.Equal(10, CInt(IndataConfig(0)))
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveToNameNotEndingInHgmFallsBackToSaveAs()
        UI.Run(Sub()
                   Dim w = NewHAT560(), f = IO.Path.GetTempFileName() & ".txt", asked As Boolean
                   UI.OnDialog = Sub(d)
                                     ' The dialog is only checked for a cancel button and is then
                                     ' cancelled, so no file is written.
                                     asked = TypeOf d.CancelButton Is Button
                                     CType(d.CancelButton, Button).PerformClick()
                                 End Sub
                   ' A name not ending in .hgm makes Save ask for a file name, as Save As does.
                   w.ToolStripTextBox4.Text = f
                   w.保存SToolStripMenuItem.PerformClick()
                   Assert.True(asked)
                   Assert.False(IO.File.Exists(f))
               End Sub)
    End Sub

    <Fact>
    Public Sub EnglishPageHasEnglishNamesAndTables()
        UI.Run(Sub()
                   Dim w = NewHAT560(), f = IO.Path.GetTempFileName() & ".hgm"
                   ' The configuration is saved to a file before the language is switched, and the
                   ' name box is then expected to be visible.
                   Choose(f)
                   w.另存为ToolStripMenuItem.PerformClick()
                   Try
                       w.英文ToolStripMenuItem.PerformClick()
                       Assert.True(w.ToolStripTextBox4.Visible)
                       Assert.Equal("Password", fr.Controls(2).Text)
                       Assert.Equal("1# Mains 2# Gens", Box(30).Text)
                   Finally
                       ' Switches back to Chinese even on failure, so later tests see Chinese
                       ' texts.
                       w.中文ToolStripMenuItem.PerformClick()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub NewHAT520AndHAT530ShowDefaultsAndHAT530OnlyRows()
        UI.Run(Sub()
                   Dim w = NewHAT560()
                   Try
                       w.HAT520ToolStripMenuItem.PerformClick()
                       ' HAT520 shows four configuration pages: the first has six controls and the
                       ' second, its timer page, has twelve.
                       Assert.Equal(4, w.TreeView1.Nodes(0).Nodes.Count)
                       Assert.Equal(6, fr.Controls.Count)
                       w.TreeView1.SelectedNode = w.TreeView1.Nodes(0).Nodes(1)
                       Assert.IsType(Of Frm_Timers520)(fr)
                       Assert.Equal(12, fr.Controls.Count)
                       w.HAT530ToolStripMenuItem.PerformClick()
                       ' The HAT530-only row after PY_Module shows its default text.
                       Assert.Equal("一个分断位", Box(PY_Module + 3).Text)
                       w.TreeView1.SelectedNode = w.TreeView1.Nodes(0).Nodes(1)
                       Assert.Equal(5D, Box(5).Value)
                       w.TreeView1.SelectedNode = w.TreeView1.Nodes(0).Nodes(2)
                       Assert.Equal("三相四线", Box(PY_System).Text)
                       Assert.Equal(230D, Box(PY_System + 1).Value)
                       Assert.Equal(3D, Box(PY_System + 6).Value)
                       w.TreeView1.SelectedNode = w.TreeView1.Nodes(0).Nodes(4)
                       Assert.Equal("20 ATS电源A相", Box(PY_Output).Text)
                   Finally
                       w.HAT560ToolStripMenuItem.PerformClick()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ReadFromHAT530ShowsItsValuesOnOpenPage()
        UI.Run(Sub()
                   Dim w = NewHAT560()
                   Link.Start("HAT530")
                   Try
                       Link.Round()
                       ' RConfig with WorkNum 4 makes one HAT560_Main call read the configuration,
                       ' after which the open page shows the HAT530's values.
                       ComCmd.RConfig = True
                       WorkNum = 4
                       HAT560_Main()
                       Assert.IsType(Of Frm_Module520)(fr)
                       Assert.Equal("二路切换优先", Box(PY_Module).Text)
                       Assert.Equal("没分断位", Box(PY_Module + 3).Text)
                   Finally
                       Link.Stop()
                       w.HAT560ToolStripMenuItem.PerformClick()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub WriteToHAT520SendsEditsToTheirBlockRegisters()
        UI.Run(Sub()
                   Dim w = NewHAT560()
                   Link.Start("HAT520")
                   Try
                       Link.Round()
                       ComCmd.RConfig = True
                       WorkNum = 4
                       HAT560_Main()
                       ' Index 0 is chosen in the box, and the other three slots are set in
                       ' IndataConfig directly.
                       Box(PY_Module + 2).SelectedIndex = 0
                       IndataConfig(1) = 9
                       IndataConfig(PY_System + 1) = 231
                       IndataConfig(PY_Output + 1) = 7
                       ' Level 1 lets the write go ahead without a password.
                       OperatePower = 1
                       ComCmd.WConfig = True
                       WorkNum = 5
                       HAT560_Main()
                       ' Only the four edited slots are written, each at its block's register plus
                       ' its offset: slot 1 at 1001, PY_System + 1 at 1101, PY_Output + 1 at 1501
                       ' and PY_Module + 2 at 1602. Substring(13) drops a fixed 13-character start
                       ' from each log line.
                       Assert.Equal({"06 write reg 1001 = 9", "06 write reg 1101 = 231", "06 write reg 1501 = 7", "06 write reg 1602 = 0"},
                                    Link.Log().Where(Function(l) l.Contains("06 write")).Select(Function(l) l.Substring(13)).ToArray())
                   Finally
                       OperatePower = 0
                       Link.Stop()
                       w.HAT560ToolStripMenuItem.PerformClick()
                   End Try
               End Sub)
    End Sub
End Class
