''' <summary>
''' Password dialog (ShowDialog): the password gives OperatePower, 1 engineer, 2 technician 1,
''' 3 technician 2, anything else 0. The box is emptied each time the dialog opens.
''' </summary>
Public Class InPW
    Inherits Form
    Friend Label1 As New Label With {.Location = New Point(12, 17), .AutoSize = True}
    Friend TextBox1 As New TextBox With {.Location = New Point(90, 14), .Width = 140, .PasswordChar = "*"c}
    Friend WithEvents Button1 As New Button With {.Location = New Point(55, 50)}
    ''' <summary>
    ''' Cancel closes the modal dialog and leaves OperatePower as it was.
    ''' </summary>
    Friend Button2 As New Button With {.Location = New Point(145, 50), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(250, 85)
        Controls.AddRange({Label1, TextBox1, Button1, Button2})
        ' Enter runs Button1's check and Escape cancels, so the dialog can be used from the
        ' keyboard alone.
        AcceptButton = Button1 : CancelButton = Button2
    End Sub

    ''' <summary>
    ''' VisibleChanged fires on each ShowDialog, so the captions here follow a language change made
    ''' between openings.
    ''' </summary>
    Private Sub InPW_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        TextBox1.Text = ""
        ActiveControl = TextBox1
        Text = IIf(InitValue(1) = 1, "Password", "密码")
        Label1.Text = IIf(InitValue(1) = 1, "Password:", "密码：")
        Button1.Text = IIf(InitValue(1) = 1, "OK", "确定")
        Button2.Text = IIf(InitValue(1) = 1, "Cancel", "取消")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The string cases are tried in order and the first match wins. If two levels share one
        ' password, OperatePW(1, 0)'s level, 1, is the one granted.
        Select Case TextBox1.Text
            Case OperatePW(1, 0) : OperatePower = 1
            Case OperatePW(0, 0) : OperatePower = 2
            Case OperatePW(0, 1) : OperatePower = 3
            Case Else
                ' A wrong password still ends with DialogResult OK, so the caller has to read
                ' OperatePower, not the result, to know what was granted.
                OperatePower = 0
                MsgBox(Info(ParaSet.info_Text.密码错误或无权操作), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
        End Select
        DialogResult = DialogResult.OK
    End Sub
End Class
