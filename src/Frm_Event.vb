''' <summary>
''' 历史记录及模块信息 / Event Log And Module Info (HAT560): Read asks MainF case 7 for the event log
''' (ReadEventlog calls ReadLog), Clear asks case 8 to empty it; ModInfo is shown on a timer.
''' </summary>
Public Class Frm_Event
    Inherits Form
    Friend WithEvents Button1 As New Button With {.AutoSize = True}
    Friend WithEvents BtnClear As New Button With {.AutoSize = True}
    Friend DataGridView1 As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False,
        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Friend LblInfo As New Label With {.AutoSize = True, .Margin = New Padding(12, 8, 3, 3)}
    Friend WithEvents Tmr As New Timer With {.Interval = 1000}

    Public Sub New()
        Dim en As Boolean = InitValue(1) = 1
        For Each h As String In IIf(en, {"Time", "1# Volts", "2# Volts", "1# Hz", "2# Hz", "Event", "1# State", "2# State"},
                                    {"时间", "一路电压", "二路电压", "一路频率", "二路频率", "事件", "一路状态", "二路状态"})
            DataGridView1.Columns.Add(h, h)
        Next
        DataGridView1.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        ' Cells wrap, so each row is made three text lines tall plus padding.
        DataGridView1.RowTemplate.Height = 3 * Font.Height + 8
        Button1.Text = IIf(en, "Read", "读取")
        BtnClear.Text = IIf(en, "Clear", "清除")
        Dim top As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        top.Controls.AddRange({Button1, BtnClear, LblInfo})
        Controls.AddRange({DataGridView1, top})
    End Sub

    ''' <summary>
    ''' The grid is rebuilt from EventLog: one row per first index, with entries 0..7 in header
    ''' order. Read stays disabled from its click until this runs.
    ''' </summary>
    Public Sub ReadLog()
        DataGridView1.Rows.Clear()
        For i = 0 To EventLog.GetLength(0) - 1
            Dim row(7) As Object
            For k = 0 To 7
                row(k) = EventLog(i, k)
            Next
            DataGridView1.Rows.Add(row)
        Next
        Button1.Enabled = True
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' This blocks a second request while one is pending; ReadLog enables the button again.
        Button1.Enabled = False
        ComCmd.ReadEventLog = True
    End Sub

    Private Sub BtnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnClear.Click
        ' Cancel leaves the flag unset. The grid keeps its rows until the next Read.
        If MsgBox(Info(ParaSet.info_Text.清除历史记录提示), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then ComCmd.ClrEventLog = True
    End Sub

    Private Sub Frm_Event_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Tmr.Start()
        ' One tick is called right away, so the module info shows on opening without waiting a
        ' second.
        Tmr_Tick(Nothing, Nothing)
    End Sub

    Private Sub Frm_Event_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Tmr.Stop()
    End Sub

    Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
        ' Until ModInfo holds every HAT560_Fun11 entry, the label keeps its previous text.
        If ModInfo Is Nothing OrElse ModInfo.Length < HAT560_Fun11.总数 Then Exit Sub
        Dim n() As String = IIf(InitValue(1) = 1, {"Model", "Version", "Factory Year", "Factory Date"}, {"控制器型号", "控制器版本号", "出厂年限", "出厂月日"})
        ' Each value is shown in hex. The last one is padded to four digits, so &H615 shows as
        ' 0615.
        LblInfo.Text = n(0) & ": " & Hex(ModInfo(HAT560_Fun11.控制器型号)) & "    " & n(1) & ": " & Hex(ModInfo(HAT560_Fun11.控制器版本号)) & "    " &
            n(2) & ": " & Hex(ModInfo(HAT560_Fun11.出厂年限)) & "    " & n(3) & ": " & Hex(ModInfo(HAT560_Fun11.出厂月日)).PadLeft(4, "0")
    End Sub
End Class
