''' <summary>
''' What the clock, timing commissioning and Data Adjust pages share: ComCmd.ReadJZData is set while
''' the page is open, a timer of its own shows what HAT560_Main case 9 read (ZJDataTime when Clock,
''' else JZSJData), a row per register holds its name, the value read and a new value (one the user
''' has not changed follows the value read), and Write hands JZDataBuf to case 10 at register Reg.
''' </summary>
Public Class AdjustPage
    Inherits Form
    Friend Table As New TableLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .ColumnCount = 3}
    Friend WithEvents BtnWrite As New Button With {.Text = IIf(InitValue(1) = 1, "Write", "写入")}
    Private WithEvents Tmr As New Timer With {.Interval = 500}
    Friend Idx As New List(Of Integer), Cur As New List(Of Label), NewV As New List(Of NumericUpDown)
    Protected Clock As Boolean, All As Boolean, Reg As UInt16

    Public Sub New()
        Controls.Add(Table)
    End Sub

    ''' <summary>A row for entry i of the data read; bcd rows show hex digits, a read-only one is never written.</summary>
    Protected Sub AddRow(ByVal i As Integer, ByVal name As String, Optional ByVal bcd As Boolean = False, Optional ByVal ro As Boolean = False)
        If Idx.Count = 0 Then
            For Each s In IIf(InitValue(1) = 1, {"Name", "Value", "New value"}, {"名称", "当前值", "设定值"})
                Table.Controls.Add(New Label With {.Text = s, .AutoSize = True})
            Next
        End If
        Idx.Add(i)
        Cur.Add(New Label With {.AutoSize = True, .Tag = 0, .Text = "0"})
        NewV.Add(New NumericUpDown With {.Maximum = 65535, .Hexadecimal = bcd, .Enabled = Not ro})
        Table.Controls.Add(New Label With {.Text = name, .AutoSize = True})
        Table.Controls.Add(Cur.Last)
        Table.Controls.Add(NewV.Last)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Table.Controls.Add(BtnWrite)
        ComCmd.ReadJZData = True
        Tmr.Start()
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        Tmr.Stop()
        ComCmd.ReadJZData = False
        MyBase.OnFormClosed(e)
    End Sub

    Protected Overridable Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
        Dim d As UInt16() = IIf(Clock, ZJDataTime, JZSJData)
        For k = 0 To Idx.Count - 1
            If NewV(k).Text = Cur(k).Text Then NewV(k).Value = d(Idx(k))
            Cur(k).Tag = d(Idx(k))
            Cur(k).Text = IIf(NewV(k).Hexadecimal, Hex(d(Idx(k))), d(Idx(k)))
        Next
    End Sub

    ''' <summary>From the first row to the last: the new values (All) or the changed ones, 65535 for the rest.</summary>
    Protected Overridable Function Buffer() As UInt16()
        Dim b = Enumerable.Repeat(65535US, Idx.Last - Idx(0) + 1).ToArray()
        For k = 0 To Idx.Count - 1
            If NewV(k).Enabled And (All Or NewV(k).Value <> Cur(k).Tag) Then b(Idx(k) - Idx(0)) = NewV(k).Value
        Next
        Return b
    End Function

    Private Sub BtnWrite_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnWrite.Click
        JZDataBuf = Buffer()
        ComCmd.WriteJZData = (CUInt(ModAddr) << 16) Or Reg
    End Sub
End Class
