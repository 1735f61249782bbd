''' <summary>
''' Checks the picture path of the 用户信息页 page. PicData is an 8 by 132 byte array where byte (y \ 8,
''' x) holds pixel row y in bit y Mod 8, with black as 1. Opening a PNG must fill PicData this way.
''' BtnDown, followed by HAT560_Main at WorkNum 10, must send PicData in 0A picture packets and
''' write a P1 PBM of the same bits. A password dialog that is closed instead must stop the send.
''' </summary>
Public Class PictureTests
    <Fact>
    Public Sub OpenedPictureBecomesPicDataBitForBit()
        UI.Run(Sub()
                   Dim file = IO.Path.Combine(IO.Path.GetTempPath, "hat500-test-shape.png")
                   Using b As New Bitmap(132, 64), g = Graphics.FromImage(b)
                       g.Clear(Color.White)
                       ' The black pixels span x 10 to 39 and y 5 to 19.
                       g.FillRectangle(Brushes.Black, 10, 5, 30, 15)
                       b.Save(file, Imaging.ImageFormat.Png)
                   End Using
                   UI.Main().TreeViewEvents("用户信息页")
                   UI.OnDialog = Sub(d)
                                     d.ActiveControl.Text = file
                                     d.AcceptButton.PerformClick()
                                 End Sub
                   Global.HAT500.My.MyProject.Forms.Frm_DownLoadPic.BtnOpen.PerformClick()
                   Dim want(7, 131) As Byte
                   For y = 5 To 19
                       For x = 10 To 39
                           ' For example, pixel (x 10, y 9) sets bit 1 of want(1, 10).
                           want(y \ 8, x) = want(y \ 8, x) Or (1 << (y Mod 8))
                       Next
                   Next
                   Assert.Equal(want, PicData)
                   Assert.Equal(New Size(132, 64), Global.HAT500.My.MyProject.Forms.Frm_DownLoadPic.Pic.Image.Size)
               End Sub)
    End Sub

    <Fact>
    Public Sub DownloadSendsPicDataInZiKuPackets()
        UI.Run(Sub()
                   Dim pbm = IO.Path.Combine(IO.Path.GetTempPath, "hat500-picture.pbm")
                   UI.Main().TreeViewEvents("用户信息页")
                   Link.Start("HAT560")
                   Try
                       IO.File.Delete(pbm)
                       For i = 0 To 1055
                           ' 1056 = 8 × 132 bytes are filled with i Mod 251, so the bytes differ
                           ' and a misplaced byte would be caught.
                           PicData(i \ 132, i Mod 132) = i Mod 251
                       Next
                       OperatePower = 1
                       Global.HAT500.My.MyProject.Forms.Frm_DownLoadPic.BtnDown.PerformClick()
                       WorkNum = 10
                       HAT560_Main()
                       Assert.Contains(Info(ParaSet.info_Text.模块配置写入完成), UI.Texts)
                       ' The 1056 bytes go out as 20 packets of 52 bytes and one of 16: 20 × 52 +
                       ' 16 = 1056.
                       Assert.Equal(Enumerable.Repeat("52", 20).Append("16"),
                                    Link.Log().Where(Function(l) l.Contains("0A picture")).Select(Function(l) l.Split(" "c).Last()))
                       ' Row by row, each PBM bit is bit y Mod 8 of PicData byte (y \ 8, x), since
                       ' the shift binds tighter than And.
                       Dim bits = From y In Enumerable.Range(0, 64) From x In Enumerable.Range(0, 132) Select CStr(PicData(y \ 8, x) >> (y Mod 8) And 1)
                       Assert.Equal({"P1", "132", "64"}.Concat(bits), IO.File.ReadAllText(pbm).Split({" "c, vbLf(0)}, StringSplitOptions.RemoveEmptyEntries))
                   Finally
                       OperatePower = 0
                       Link.Stop()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub RefusedPasswordSendsNoPicture()
        UI.Run(Sub()
                   UI.Main()
                   Link.Start("HAT560")
                   Try
                       ' OperatePower 2 brings up a dialog that OnDialog closes, after which
                       ' WritePicture must be cleared and no picture request logged.
                       OperatePower = 2
                       UI.OnDialog = Sub(d) d.Close()
                       ComCmd.WritePicture = True
                       WorkNum = 10
                       HAT560_Main()
                       Assert.False(ComCmd.WritePicture)
                       Assert.DoesNotContain(Info(ParaSet.info_Text.模块配置写入完成), UI.Texts)
                       Assert.DoesNotContain(Link.Log(), Function(l) l.Contains("picture"))
                   Finally
                       OperatePower = 0
                       Link.Stop()
                   End Try
               End Sub)
    End Sub
End Class
