''' <summary>
''' 用户信息页 / User Page (HAT560): a picture drawn into 132 x 64 black and white fills PicData;
''' Download asks MainF case 11 to send it.
''' </summary>
Public Class Frm_DownLoadPic
    Inherits Form
    Friend WithEvents BtnOpen As New Button With {.AutoSize = True}
    Friend WithEvents BtnDown As New Button With {.AutoSize = True}
    Friend Pic As New PictureBox With {.Size = New Size(132, 64), .BorderStyle = BorderStyle.FixedSingle, .Margin = New Padding(12)}

    Public Sub New()
        BtnOpen.Text = IIf(InitValue(1) = 1, "Open", "打开图片")
        BtnDown.Text = IIf(InitValue(1) = 1, "Download", "下载")
        Dim p As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        p.Controls.AddRange({BtnOpen, BtnDown})
        p.SetFlowBreak(BtnDown, True)
        p.Controls.Add(Pic)
        Controls.Add(p)
    End Sub

    Private Sub BtnOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOpen.Click
        Dim d As New OpenFileDialog With {.Filter = "bmp, png, jpg|*.bmp;*.png;*.jpg"}
        If d.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim b As New Bitmap(132, 64)
        Using src As Image = Image.FromFile(d.FileName), g As Graphics = Graphics.FromImage(b)
            ' A new Bitmap starts as transparent black, and transparent black would count as dark.
            ' Clearing to white first makes the transparent parts of a png light.
            g.Clear(Color.White)
            ' The image is stretched to 132 x 64, and its aspect ratio is not kept.
            g.DrawImage(src, 0, 0, 132, 64)
        End Using
        ' Only dark pixels set bits, so this clear keeps a previous picture's bits out of the new
        ' data.
        Array.Clear(PicData, 0, PicData.Length)
        For y = 0 To 63
            For x = 0 To 131
                ' A pixel is dark when its HSL lightness is below one half; it is then drawn pure
                ' black in the preview.
                Dim dark As Boolean = b.GetPixel(x, y).GetBrightness() < 0.5
                b.SetPixel(x, y, IIf(dark, Color.Black, Color.White))
                ' Each byte holds eight rows of one column, with the top row in bit 0. For
                ' example, pixel x 5, y 10 sets bit 2 of PicData(1, 5).
                If dark Then PicData(y \ 8, x) = PicData(y \ 8, x) Or (1 << (y Mod 8))
            Next
        Next
        Pic.Image = b
    End Sub

    Private Sub BtnDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnDown.Click
        ComCmd.WritePicture = True
    End Sub
End Class
