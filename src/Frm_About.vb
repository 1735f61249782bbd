''' <summary>
''' About: product name and version. FrmMain disables itself before Show; closing this enables it
''' again.
''' </summary>
Public Class Frm_About
    Inherits Form
    Friend Label1 As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
    Friend WithEvents Button1 As New Button With {.Dock = DockStyle.Bottom}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(260, 110)
        Controls.AddRange({Label1, Button1})
        ' Label1 shows the product name, then a second line of "V" and Application.ProductVersion.
        Text = Info(ParaSet.info_Text.关于)
        Label1.Text = My.Application.Info.ProductName & vbCrLf & "V" & Application.ProductVersion
        ' InitValue(1) equal to 1 gives the English caption; any other value gives the Chinese
        ' one.
        Button1.Text = IIf(InitValue(1) = 1, "OK", "确定")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Close()
    End Sub

    ''' <summary>
    ''' This runs however the form is closed, by Button1 or the title bar's close box, so FrmMain is
    ''' enabled again on each of those paths.
    ''' </summary>
    Private Sub Frm_About_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        FrmMain.Enabled = True
    End Sub
End Class
