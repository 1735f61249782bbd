''' <summary>
''' Operating permission (ShowDialog): a new password typed twice replaces the password of the
''' current OperatePower level in OperatePW; SaveConfig keeps it on exit.
''' </summary>
Public Class OperateSet
    Inherits Form
    Friend Label1 As New Label With {.Location = New Point(12, 17), .AutoSize = True}
    Friend Label2 As New Label With {.Location = New Point(12, 47), .AutoSize = True}
    Friend TextBox1 As New TextBox With {.Location = New Point(110, 14), .Width = 140, .PasswordChar = "*"c}
    Friend TextBox2 As New TextBox With {.Location = New Point(110, 44), .Width = 140, .PasswordChar = "*"c}
    Friend WithEvents Button1 As New Button With {.Location = New Point(75, 80)}
    ''' <summary>
    ''' Cancel closes the dialog without touching OperatePW.
    ''' </summary>
    Friend Button2 As New Button With {.Location = New Point(165, 80), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(270, 115)
        Controls.AddRange({Label1, Label2, TextBox1, TextBox2, Button1, Button2})
        AcceptButton = Button1 : CancelButton = Button2
        Text = IIf(InitValue(1) = 1, "Operating Permission", "操作权限")
        Label1.Text = IIf(InitValue(1) = 1, "New password:", "新密码：")
        Label2.Text = IIf(InitValue(1) = 1, "Repeat:", "确认密码：")
        Button1.Text = IIf(InitValue(1) = 1, "OK", "确定")
        Button2.Text = IIf(InitValue(1) = 1, "Cancel", "取消")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' On a mismatch the dialog stays open, because DialogResult is not set. Two empty boxes
        ' match, so an empty password can be stored.
        If TextBox1.Text <> TextBox2.Text Then
            MsgBox(Info(ParaSet.info_Text.密码输入不一致), MsgBoxStyle.Exclamation, Info(ParaSet.info_Text.提示))
            Exit Sub
        End If
        ' This uses the same level-to-entry mapping as the password dialog, so the new password
        ' unlocks the same level at the next login.
        Select Case OperatePower
            Case 1 : OperatePW(1, 0) = TextBox1.Text
            Case 2 : OperatePW(0, 0) = TextBox1.Text
            Case 3 : OperatePW(0, 1) = TextBox1.Text
        End Select
        DialogResult = DialogResult.OK
    End Sub
End Class
