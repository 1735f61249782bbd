<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class MainWindowTests
    <Fact>
    Public Sub StartBuildsTreeForSavedModelAndLanguage()
        UI.Run(Sub()
                   ' These saved settings are what a new main window reads at start.
                   Global.HAT500.My.MySettings.Default.ModName = "HAT560" : Global.HAT500.My.MySettings.Default.Languange = "0"
                   ' Setting the default instance to Nothing makes My.Forms build a new FrmMain on
                   ' next access.
                   Global.HAT500.My.MyProject.Forms.FrmMain = Nothing   ' a new window, as at start
                   ' Starting at 0 shows that startup itself sets ModAddr to 1.
                   ModAddr = 0
                   Dim window = UI.Main()
                   Assert.Equal(1, CInt(ModAddr))
                   Assert.StartsWith("HAT560", window.Text)
                   Assert.Equal({"模块配置", "模块监控", "模块校准"}, window.TreeView1.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
                   ' 模块配置 must hold eight child pages.
                   Assert.Equal(8, window.TreeView1.Nodes(0).Nodes.Count)
                   Assert.Equal("远程监控", window.TreeView1.Nodes(1).Nodes(0).Text)
                   Assert.Equal("文件(&F)", window.FileMenu.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub NewThenPrintWritesNamesAndValuesOfLoadedModel()
        UI.Run(Sub()
                   Dim window = UI.Main()
                   InitValue(1) = 0
                   Dim previewed As Boolean
                   UI.OnDialog = Sub(d)
                                     previewed = TypeOf d Is PrintPreviewDialog
                                     d.Close()
                                 End Sub
                   ' The HAT560 entry of the new menu rebuilds the tree and shows 模块设置 as the
                   ' current page.
                   window.HAT560ToolStripMenuItem.PerformClick()
                   Assert.Equal(3, window.TreeView1.Nodes.Count)
                   Assert.Equal("模块设置", window.Label1.Text)
                   window.打印PToolStripMenuItem.PerformClick()
                   Assert.True(previewed)
                   ' Before the preview, print writes the loaded model's settings as name=value
                   ' lines to PrintConfigTemp.hgm in the startup folder.
                   Dim temp = IO.Path.Combine(Application.StartupPath, "PrintConfigTemp.hgm"), lines = IO.File.ReadAllLines(temp)
                   Assert.Contains("一路电压正常延时时间(秒)=10", lines)
                   Assert.Contains("口令设置=318", lines)
                   Assert.Contains("系统类型设置=1#市电 2#发电", lines)
                   IO.File.Delete(temp)
                   IO.Directory.CreateDirectory(temp)                                   ' a temp file that cannot be opened
                   Try
                       previewed = False
                       ' With a directory in place of that file, print must show 打印发生错误 and never
                       ' open the preview.
                       window.打印PToolStripMenuItem.PerformClick()
                       Assert.False(previewed)
                       Assert.Contains(Info(ParaSet.info_Text.打印发生错误), UI.Texts)
                   Finally
                       IO.Directory.Delete(temp)
                   End Try
               End Sub)
    End Sub
End Class
