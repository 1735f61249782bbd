''' <summary>
''' Monitoring page of a HAT560: the values of RealTimeData (HAT560_Jiankong order), the 48 status
''' lamps and the two switches of BitData, and a remote button for each HAT560_Fun05 command.
''' </summary>
Public Class Frm_Monitor
    Inherits MonitorPage
    ' Rows UAB UBC UCA UA UB UC Hz, for 1# then 2#, as HAT560_Jiankong indexes.
    Private ReadOnly Reg() As Integer = {0, 1, 2, 6, 7, 8, 15, 3, 4, 5, 9, 10, 11, 16}

    Public Sub New()
        AlarmName()     ' ModelInit names the lamps only when the loaded model is HAT560
        Table({"UAB (V)", "UBC (V)", "UCA (V)", "UA (V)", "UB (V)", "UC (V)", "F (Hz)"})
        Switch(0, 300, 10) : Switch(1, 360, 10)
        For c = 0 To HAT560_Fun05.总数 - 1
            Remote(CType(c, HAT560_Fun05).ToString(), c, 440 + (c \ 5) * 130, 10 + (c Mod 5) * 30)
        Next
        For k = 0 To 47
            Lamp(GetActionName(k), k, 10 + (k \ 16) * 200, 200 + (k Mod 16) * 22)
        Next
    End Sub

    Protected Overrides Sub ShowData()
        For i = 0 To 13
            Values(i).Text = If(i Mod 7 = 6, Format(RealTimeData(Reg(i)) / 10, "0.0"), CStr(RealTimeData(Reg(i))))
        Next
        For Each p In Lamps
            SetLed(p.Tag \ 16, p.Tag Mod 16, p, True)
        Next
        SetInput(HAT560_JianKongBit.一路开关状态, JianKong1.一路开关状态, Switches(0))
        SetInput(HAT560_JianKongBit.一路开关状态, JianKong1.二路开关状态, Switches(1))
    End Sub
End Class

''' <summary>
''' What both monitoring pages share: controls built in code (values, lamps with their names, the two
''' switches, remote buttons) and a timer of their own that shows the link's data while open.
''' </summary>
Public MustInherit Class MonitorPage
    Inherits Form
    Public Values As New List(Of Label), Lamps As New List(Of PictureBox), Switches(1) As PictureBox
    Private WithEvents Tmr As New Timer With {.Interval = 500}

    Protected MustOverride Sub ShowData()

    Protected Function Cell(ByVal text As String, ByVal x As Integer, ByVal y As Integer) As Label
        Cell = New Label With {.Text = text, .Location = New Point(x, y), .AutoSize = True}
        Controls.Add(Cell)
    End Function

    ''' <summary>A caption a row and columns 1# and 2#: Values gets the 1# column, then the 2# one.</summary>
    Protected Sub Table(ByVal rows() As String)
        Cell("1#", 110, 10) : Cell("2#", 190, 10)
        For i = 0 To rows.Length * 3 - 1
            If i < rows.Length Then Cell(rows(i), 10, 32 + i * 22) Else Values.Add(Cell("", 30 + (i \ rows.Length) * 80, 32 + (i Mod rows.Length) * 22))
        Next
    End Sub

    ''' <summary>A lamp with its name; Tag is its bit: word Tag \ 16, bit Tag Mod 16.</summary>
    Protected Sub Lamp(ByVal name As String, ByVal bit As Integer, ByVal x As Integer, ByVal y As Integer)
        Lamps.Add(New PictureBox With {.Tag = bit, .Location = New Point(x, y), .Size = New Size(16, 16)})
        Controls.Add(Lamps(Lamps.Count - 1))
        Cell(name, x + 20, y)
    End Sub

    Protected Sub Switch(ByVal i As Integer, ByVal x As Integer, ByVal y As Integer)
        Cell(i + 1 & "#", x, y)
        Switches(i) = New PictureBox With {.Location = New Point(x, y + 20), .Size = New Size(32, 32)}
        Controls.Add(Switches(i))
    End Sub

    ''' <summary>A button for remote command code; after confirmation HAT560_Main case 4 sends it.</summary>
    Protected Sub Remote(ByVal name As String, ByVal code As Integer, ByVal x As Integer, ByVal y As Integer)
        Dim b As New Button With {.Text = name, .Location = New Point(x, y), .Size = New Size(120, 26)}
        AddHandler b.Click, Sub()
                                If MsgBox(name & "?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, Info(ParaSet.info_Text.提示)) = MsgBoxResult.Ok Then ComCmd.RemoteControl = code + 1
                            End Sub
        Controls.Add(b)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ShowData()
        Tmr.Start()
    End Sub

    Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
        ShowData()
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        Tmr.Dispose()
        MyBase.OnFormClosed(e)
    End Sub
End Class
