''' <summary>
''' Checks the password, permission, About and Exit dialogs. Dialogs shown by the program are
''' answered through UI.OnDialog, mostly with Fill, and tests that change stored settings reset them
''' in Finally so later tests read the defaults.
''' </summary>
Public Class DialogTests
    Private ReadOnly Settings As Global.HAT500.My.MySettings = Global.HAT500.My.MySettings.Default

    <Fact>
    Public Sub PermissionReplacesOwnPasswordKeptBySaveConfig()
        UI.Run(Sub()
                   Dim window = UI.Main()
                   ReadInitValue()
                   ' The password dialog gets 8888, which is engineer level, and the other dialog
                   ' gets the new password 4321 twice.
                   UI.OnDialog = Sub(d) Fill(d, If(TypeOf d Is InPW, {"8888"}, {"4321", "4321"}))
                   Try
                       window.操作权限ToolStripMenuItem.PerformClick()
                       ' SaveConfig writes the settings, and Reload plus ReadInitValue read them
                       ' back, which shows that 4321 was kept.
                       SaveConfig()
                       Settings.Reload()
                       ReadInitValue()
                       Assert.Equal("4321", OperatePW(1, 0))
                   Finally
                       Settings.Reset()
                       ReadInitValue()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub EachPasswordGivesItsLevel()
        UI.Run(Sub()
                   ReadInitValue()
                   Dim f As New InPW
                   f.Show()
                   ' 8888, 1111 and 2222 give levels 1 to 3; the empty text gives level 0 and the
                   ' only message shown.
                   For Each p In {("8888", 1), ("1111", 2), ("2222", 3), ("", 0)}
                       f.TextBox1.Text = p.Item1
                       f.Button1.PerformClick()
                       Assert.Equal(p.Item2, CInt(OperatePower))
                   Next
                   f.Close()
                   Assert.Equal({Info(ParaSet.info_Text.密码错误或无权操作)}, UI.Texts)
               End Sub)
    End Sub

    <Fact>
    Public Sub MismatchKeepsTheOldPassword()
        UI.Run(Sub()
                   ReadInitValue()
                   OperatePower = 1
                   Dim f As New OperateSet
                   f.Show()
                   f.TextBox1.Text = "1"
                   f.TextBox2.Text = "2"
                   f.Button1.PerformClick()
                   ' None means a mismatch leaves the dialog open and 8888 in place.
                   Assert.Equal(DialogResult.None, f.DialogResult)
                   Assert.Equal("8888", OperatePW(1, 0))
                   Assert.Contains(Info(ParaSet.info_Text.密码输入不一致), UI.Texts)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub WritingConfigurationRefusesTechnician2()
        UI.Run(Sub()
                   UI.Main()
                   ReadInitValue()
                   OperatePower = 0
                   ComCmd = New Cmd With {.WConfig = True}
                   WorkNum = 5
                   UI.OnDialog = Sub(d) Fill(d, "2222")
                   HAT560_Main()
                   ' 2222 raises the level to 3, yet writing is still refused and WConfig is
                   ' cleared, so no write is left pending.
                   Assert.Equal(3, CInt(OperatePower))
                   Assert.Contains(Info(ParaSet.info_Text.密码错误或无权操作), UI.Texts)
                   Assert.False(ComCmd.WConfig)
               End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsVersionWhileMainWindowIsDisabled()
        UI.Run(Sub()
                   Dim window = UI.Main()
                   window.关于ToolStripMenuItem.PerformClick()
                   Dim about = Application.OpenForms.OfType(Of Frm_About)().Single()
                   ' The main window stays disabled while About is open and is enabled again by
                   ' About's button.
                   Assert.False(window.Enabled)
                   Assert.Matches("^HAT500\s+V\d+\.\d+", about.Label1.Text)
                   about.Button1.PerformClick()
                   Assert.True(window.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub ExitAsksAndCancelKeepsTheProgram()
        UI.Run(Sub()
                   Dim window = UI.Main()
                   UI.Answer = DialogResult.Cancel
                   window.ToolStripMenuItem.PerformClick()
                   ' Settings are reset so that later tests start from the defaults.
                   Settings.Reset()
                   Assert.Contains(Info(ParaSet.info_Text.退出), UI.Texts)
                   Assert.True(window.Visible)
               End Sub)
    End Sub
End Class

Friend Module Dialogs
    ''' <summary>Types the texts into the dialog's boxes in order and presses its OK button.</summary>
    Sub Fill(ByVal d As Form, ByVal ParamArray texts() As String)
        Dim boxes = d.Controls.OfType(Of TextBox)().ToArray()
        For i = 0 To texts.Length - 1
            boxes(i).Text = texts(i)
        Next
        CType(d.AcceptButton, Button).PerformClick()
    End Sub
End Module
