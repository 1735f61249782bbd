' Writes the loaded model's configuration as name=value lines into a temp file beside the
' executable, then shows that file in a shared print preview dialog. ShowPreview writes the file,
' builds a PrintDocument and attaches three handlers. BeginPrint opens a reader on the same file
' and resets the page counter, PrintPage draws lines from that reader in two columns per page, and
' EndPrint closes the reader. The font, reader and page counter are module fields shared by these
' handlers, so the file must be fully written and closed before the document starts printing.
Imports System
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Printing
Module PrintConfig
    ''' <summary>
    ''' One dialog is shared by every call to ShowPreview.
    ''' </summary>
    Private PrintPreviewDialog1 As PrintPreviewDialog = New PrintPreviewDialog()
    ''' <summary>
    ''' Set in ShowPreview before the dialog opens, and read by pd_PrintPage for both line height
    ''' and drawing.
    ''' </summary>
    Private printFont As Font
    ''' <summary>
    ''' Opened in pd_BeginPrint and closed in pd_EndPrint, so each pass over the document rereads
    ''' the temp file from its start.
    ''' </summary>
    Private streamToPrint As StreamReader
    ''' <summary>
    ''' Reset in pd_BeginPrint and raised once per page, so numbering restarts at 1 for each pass.
    ''' </summary>
    Private PageNum As Integer
    ''' <summary>
    ''' Writes the settings of the loaded model to the temp file, then shows it in a maximized
    ''' preview. A failure in either step shows one error message and returns.
    ''' </summary>
    Sub ShowPreview()
        Dim file_name As String
        Dim objWriter As StreamWriter
        ' pd_BeginPrint builds this same path separately, so a change to the name must be made in
        ' both places.
        file_name = Application.StartupPath + "\PrintConfigTemp.hgm"
        Try
            ' False overwrites the file on each call, so entries left from an earlier model do not
            ' remain.
            objWriter = My.Computer.FileSystem.OpenTextFileWriter(file_name, False)
            If InitValue(0) = "HAT560" Then
                Fun_Name_init()
                Dim i As Integer
                ' Indices 0 to 23 are written with their raw values, and indices 24 to 27 are not
                ' written at all.
                For i = 0 To 14
                    objWriter.WriteLine(GetName(i) & "=" & IndataConfig(i))
                Next
                For i = 15 To 23
                    objWriter.WriteLine(GetName(i) & "=" & IndataConfig(i))
                Next
                objWriter.WriteLine(GetName(28) & "=" & IndataConfig(28))
                objWriter.WriteLine(GetName(29) & "=" & IndataConfig(29))
                ' InitValue(1) = 0 selects the _C lookups and any other value the _E ones.
                ' pd_PrintPage uses the same test to choose the header language. Enumerated
                ' settings go through these lookups rather than being printed as their stored
                ' values.
                If InitValue(1) = 0 Then
                    objWriter.WriteLine(GetName(30) + "=" + SystemSet_C(IndataConfig(30)))
                    objWriter.WriteLine(GetName(31) + "=" + BreakSet_C(IndataConfig(31)))
                    objWriter.WriteLine(GetName(32) + "=" + ConnInput_C(IndataConfig(32)))
                    objWriter.WriteLine(GetName(33) + "=" + ChangePri_C(IndataConfig(33)))
                    objWriter.WriteLine(GetName(34) + "=" + Output_C(IndataConfig(34)))
                    objWriter.WriteLine(GetName(35) + "=" + Output_C(IndataConfig(35)))
                    objWriter.WriteLine(GetName(36) + "=" + Output_C(IndataConfig(36)))
                    objWriter.WriteLine(GetName(37) + "=" + Output_C(IndataConfig(37)))
                    ' Index 38 is skipped, and after 40 only 51 and 53 are written.
                    objWriter.WriteLine(GetName(39) + "=" + Input_C(IndataConfig(39)))
                    objWriter.WriteLine(GetName(40) + "=" + Input_C(IndataConfig(40)))
                    objWriter.WriteLine(GetName(51) + "=" + Language_C(IndataConfig(51)))
                    objWriter.WriteLine(GetName(53) + "=" + AutoHand_C(IndataConfig(53)))
                Else
                    objWriter.WriteLine(GetName(30) + "=" + SystemSet_E(IndataConfig(30)))
                    objWriter.WriteLine(GetName(31) + "=" + BreakSet_E(IndataConfig(31)))
                    objWriter.WriteLine(GetName(32) + "=" + ConnInput_E(IndataConfig(32)))
                    objWriter.WriteLine(GetName(33) + "=" + ChangePri_E(IndataConfig(33)))
                    objWriter.WriteLine(GetName(34) + "=" + Output_E(IndataConfig(34)))
                    objWriter.WriteLine(GetName(35) + "=" + Output_E(IndataConfig(35)))
                    objWriter.WriteLine(GetName(36) + "=" + Output_E(IndataConfig(36)))
                    objWriter.WriteLine(GetName(37) + "=" + Output_E(IndataConfig(37)))
                    objWriter.WriteLine(GetName(39) + "=" + Input_E(IndataConfig(39)))
                    objWriter.WriteLine(GetName(40) + "=" + Input_E(IndataConfig(40)))
                    objWriter.WriteLine(GetName(51) + "=" + Language_E(IndataConfig(51)))
                    objWriter.WriteLine(GetName(53) + "=" + AutoHand_E(IndataConfig(53)))
                End If
            Else
                ' Other models use the names set up by Fun_Name_init520 and address their entries
                ' as offsets from PY_System, PY_Output and PY_Module.
                Fun_Name_init520()
                objWriter.WriteLine(GetName(0) & "=" & IndataConfig(0))
                objWriter.WriteLine(GetName(1) & "=" & IndataConfig(1))
                objWriter.WriteLine(GetName(2) & "=" & IndataConfig(2))
                objWriter.WriteLine(GetName(3) & "=" & IndataConfig(3))
                objWriter.WriteLine(GetName(4) & "=" & IndataConfig(4))
                ' Indices 5 and 7 are written only for HAT530, so other models get one line fewer
                ' at each of these points.
                If InitValue(0) = "HAT530" Then
                    objWriter.WriteLine(GetName(5) & "=" & IndataConfig(5))
                End If
                objWriter.WriteLine(GetName(6) & "=" & IndataConfig(6))
                If InitValue(0) = "HAT530" Then
                    objWriter.WriteLine(GetName(7) & "=" & IndataConfig(7))
                End If
                'System
                If InitValue(1) = 0 Then
                    objWriter.WriteLine(GetName(PY_System + 0) + "=" + SystemSet520_C(IndataConfig(PY_System + 0)))
                Else
                    objWriter.WriteLine(GetName(PY_System + 0) + "=" + SystemSet520_E(IndataConfig(PY_System + 0)))
                End If
                objWriter.WriteLine(GetName(PY_System + 1) & "=" & IndataConfig(PY_System + 1))
                objWriter.WriteLine(GetName(PY_System + 2) & "=" & IndataConfig(PY_System + 2))
                If InitValue(1) = 0 Then
                    objWriter.WriteLine(GetName(PY_System + 3) + "=" + Enable_C(IndataConfig(PY_System + 3)))
                Else
                    objWriter.WriteLine(GetName(PY_System + 3) + "=" + Enable_E(IndataConfig(PY_System + 3)))
                End If
                objWriter.WriteLine(GetName(PY_System + 4) & "=" & IndataConfig(PY_System + 4))
                objWriter.WriteLine(GetName(PY_System + 5) & "=" & IndataConfig(PY_System + 5))
                objWriter.WriteLine(GetName(PY_System + 6) & "=" & IndataConfig(PY_System + 6))
                ' The offset jumps from 6 to 8, so PY_System + 7 is never written.
                objWriter.WriteLine(GetName(PY_System + 8) & "=" & IndataConfig(PY_System + 8))
                objWriter.WriteLine(GetName(PY_System + 9) & "=" & IndataConfig(PY_System + 9))
                objWriter.WriteLine(GetName(PY_System + 10) & "=" & IndataConfig(PY_System + 10))
                If InitValue(1) = 0 Then
                    objWriter.WriteLine(GetName(PY_System + 11) + "=" + Enable_C(IndataConfig(PY_System + 11)))
                Else
                    objWriter.WriteLine(GetName(PY_System + 11) + "=" + Enable_E(IndataConfig(PY_System + 11)))
                End If
                objWriter.WriteLine(GetName(PY_System + 12) & "=" & IndataConfig(PY_System + 12))
                objWriter.WriteLine(GetName(PY_System + 13) & "=" & IndataConfig(PY_System + 13))
                objWriter.WriteLine(GetName(PY_System + 14) & "=" & IndataConfig(PY_System + 14))
                If InitValue(1) = 0 Then
                    objWriter.WriteLine(GetName(PY_System + 15) + "=" + Enable_C(IndataConfig(PY_System + 15)))
                Else
                    objWriter.WriteLine(GetName(PY_System + 15) + "=" + Enable_E(IndataConfig(PY_System + 15)))
                End If
                objWriter.WriteLine(GetName(PY_System + 16) & "=" & IndataConfig(PY_System + 16))
                objWriter.WriteLine(GetName(PY_System + 17) & "=" & IndataConfig(PY_System + 17))
                objWriter.WriteLine(GetName(PY_System + 18) & "=" & IndataConfig(PY_System + 18))
                If InitValue(1) = 0 Then
                    objWriter.WriteLine(GetName(PY_System + 19) + "=" + Enable_C(IndataConfig(PY_System + 19)))
                    objWriter.WriteLine(GetName(PY_System + 20) + "=" + Enable_C(IndataConfig(PY_System + 20)))
                Else
                    objWriter.WriteLine(GetName(PY_System + 19) + "=" + Enable_E(IndataConfig(PY_System + 19)))
                    objWriter.WriteLine(GetName(PY_System + 20) + "=" + Enable_E(IndataConfig(PY_System + 20)))
                End If
                'Output
                If InitValue(0) = "HAT530" Then
                    If InitValue(1) = 0 Then
                        objWriter.WriteLine(GetName(PY_Output + 0) + "=" + Output530_C(IndataConfig(PY_Output + 0)))
                        objWriter.WriteLine(GetName(PY_Output + 1) + "=" + Output530_C(IndataConfig(PY_Output + 1)))
                    Else
                        objWriter.WriteLine(GetName(PY_Output + 0) + "=" + Output530_E(IndataConfig(PY_Output + 0)))
                        objWriter.WriteLine(GetName(PY_Output + 1) + "=" + Output530_E(IndataConfig(PY_Output + 1)))
                    End If
                End If
                '模块
                If InitValue(1) = 0 Then
                    objWriter.WriteLine(GetName(PY_Module + 0) + "=" + ChangePri_C(IndataConfig(PY_Module + 0)))
                Else
                    objWriter.WriteLine(GetName(PY_Module + 0) + "=" + ChangePri_E(IndataConfig(PY_Module + 0)))
                End If
                objWriter.WriteLine(GetName(PY_Module + 1) & "=" & IndataConfig(PY_Module + 1))
                ' PY_Module + 2 is never written, and PY_Module + 3 is written only for HAT530.
                If InitValue(0) = "HAT530" Then
                    If InitValue(1) = 0 Then
                        objWriter.WriteLine(GetName(PY_Module + 3) + "=" + BreakSet530_C(IndataConfig(PY_Module + 3)))
                    Else
                        objWriter.WriteLine(GetName(PY_Module + 3) + "=" + BreakSet530_E(IndataConfig(PY_Module + 3)))
                    End If
                End If

            End If
        Catch Exp As Exception
            ' Any exception while writing, such as an open failure or a bad index or lookup, stops
            ' before the preview. Finally still runs before the Return.
            MsgBox(Info(info_Text.打印发生错误))
            Return
        Finally
            ' The writer must be closed here so that pd_BeginPrint can open the same file for
            ' reading. If the open call itself failed, objWriter is still Nothing and the check
            ' skips the close.
            If objWriter IsNot Nothing Then objWriter.Close()
        End Try

        '========打印=========
        Try
            ' A new document is created on each call, so the handlers below are attached only to
            ' this document.
            Dim pd As PrintDocument = New PrintDocument()

            printFont = New Font("Arial", 10)

            'Specify the methods that handle the BeginPrint, EndPrint, and PrintPage events.
            AddHandler pd.BeginPrint, AddressOf pd_BeginPrint
            AddHandler pd.EndPrint, AddressOf pd_EndPrint
            AddHandler pd.PrintPage, AddressOf pd_PrintPage

            ' Assigning the document to the shared dialog replaces the one from any earlier call.
            PrintPreviewDialog1.Document = pd

            'Set the zoom percentage to 100 percent.
            PrintPreviewDialog1.PrintPreviewControl.Zoom = 1.0

            'Maximize the preview window.
            PrintPreviewDialog1.WindowState = FormWindowState.Maximized

            'Show the dialog.
            PrintPreviewDialog1.ShowDialog()

        Catch Exp As Exception
            ' If an exception escapes after pd_BeginPrint has opened the reader, it is closed here
            ' before the message is shown.
            If streamToPrint IsNot Nothing Then
                streamToPrint.Close()
            End If
            MsgBox(Info(info_Text.打印发生错误))
            Return
        End Try

    End Sub

    Private Sub pd_BeginPrint(ByVal sender As Object, ByVal ev As PrintEventArgs)
        ' BeginPrint fires when the preview is rendered and again if the user prints from the
        ' dialog. Resetting the counter and reopening the file here makes each pass start at page
        ' 1 and at the first line.
        PageNum = 0
        streamToPrint = New StreamReader(Application.StartupPath + "\PrintConfigTemp.hgm")
    End Sub

    Private Sub pd_EndPrint(ByVal sender As Object, ByVal ev As PrintEventArgs)
        streamToPrint.Close()
        ' The completion message appears only for real printing that was not cancelled. Preview
        ' rendering reports PrintToPreview and shows nothing.
        If ev.PrintAction = PrintAction.PrintToPrinter AndAlso Not ev.Cancel Then
            MsgBox(Info(info_Text.打印完毕), (MsgBoxStyle.Information), Info(info_Text.提示))
        End If
    End Sub

    Private Sub pd_PrintPage(ByVal Sender As Object, ByVal ev As PrintPageEventArgs)
        Dim linesPerPage As Integer = 0
        Dim yPos As Single = 0
        Dim count As Integer = 0
        ' Text starts 50 units up and to the left of the margin box, so the columns sit partly
        ' outside it.
        Dim leftMargin As Single = ev.MarginBounds.Left - 50
        Dim topMargin As Single = ev.MarginBounds.Top - 50
        Dim line As String = Nothing

        ' One column holds the margin height divided by the line height, rounded by CInt, plus 7
        ' more rows. The page holds two such columns. Example: height 900 and line height 15 give
        ' 60 + 7 = 67 lines per column and 134 per page.
        linesPerPage = 2 * (CInt((ev.MarginBounds.Height) / (printFont.GetHeight(ev.Graphics))) + 7)

        PageNum = PageNum + 1
        If InitValue(1) = 0 Then
            ' Title and page number are drawn at fixed heights of 10 and 30, independent of the
            ' margins. The page number's x position comes from the margin width minus 50.
            ev.Graphics.DrawString(InitValue(0) & " 配置", New Font("Arial", 14), Brushes.Black, leftMargin, 10, New StringFormat())
            ev.Graphics.DrawString("页:" & PageNum, New Font("Arial", 10), Brushes.Black, ev.MarginBounds.Width - 50, 30, New StringFormat())
        Else
            ev.Graphics.DrawString(InitValue(0) & " Config", New Font("Arial", 14), Brushes.Black, leftMargin, 10, New StringFormat())
            ev.Graphics.DrawString("Page:" & PageNum, New Font("Arial", 10), Brushes.Black, ev.MarginBounds.Width - 50, 30, New StringFormat())
        End If
        While count < linesPerPage
            line = streamToPrint.ReadLine()
            ' ReadLine returns Nothing at the end of the file, so the last page can stop before
            ' either column is full.
            If line Is Nothing Then
                Exit While
            End If
            ' The first half of the count fills the left column. With 134 lines per page, counts 0
            ' to 66 go left and 67 to 133 go right.
            If count < linesPerPage / 2 Then
                yPos = topMargin + (count * printFont.GetHeight(ev.Graphics))
                ev.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            Else
                ' Subtracting half the page count restarts the right column at topMargin, 350
                ' units to the right. Example: count 67 gives row 0 of that column.
                yPos = topMargin + ((count - linesPerPage / 2) * printFont.GetHeight(ev.Graphics))
                ev.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin + 350, yPos, New StringFormat())
            End If


            count += 1
        End While

        ' A page that used its full line count with lines still unread asks for another PrintPage,
        ' which continues from the reader's current position. If the file ends exactly as the page
        ' fills, EndOfStream is True and no blank page follows.
        If streamToPrint.EndOfStream Then
            ev.HasMorePages = False
        Else
            ev.HasMorePages = True
        End If
    End Sub
End Module
