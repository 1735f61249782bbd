''' <summary>
''' Stand-in for a HAT520, HAT530 or HAT560 controller (not the real thing): it answers the frames
''' the program sends on its end of the serial link, keeps what is written, and prints one line per
''' answered request. Args: model (HAT560 default, HAT520, HAT530), its end of the link, address (1).
''' </summary>
Module Controller
    Dim Model As String = "HAT560"
    Dim Addr As Byte = 1
    Dim Is560 As Boolean
    Dim Port As IO.Stream
    ' Registers as read. HAT560 writes below 128 land at register 20 + their address (the read
    ' space puts the live values at 0-19); HAT520/HAT530 read and write the same registers.
    Dim Reg(2047) As UInt16
    Dim St(2) As UInt16                     ' status words: JianKong1-3 (HAT560), Jiankong_1-3
    Dim Clk As Date = #6/15/2021 8:30:00 AM#, ClkSet As Date = Now
    Dim Ev(49)() As UInt16, EvNum, EvNext As Integer
    Dim Pic(1055) As Byte, PicBase As Long

    Sub Main(ByVal args() As String)
        If args.Length > 0 Then Model = args(0).ToUpper
        Dim path As String = If(args.Length > 1, args(1), "/tmp/hat500-ctl")
        If args.Length > 2 Then Addr = CByte(args(2))
        Is560 = Model = "HAT560"
        If Is560 Then
            Fill(0, 400, 401, 399, 398, 402, 400, 230, 231, 229, 228, 232, 230, 0, 0, 0, 500, 499)
            Fill(20, 15, 8, 15, 8, 3, 3, 2, 1, 5, 5, 3, 10, 600, 600, 45, 220, 115, 110, 85, 90, 540, 510, 460, 490,
                 0, 0, 0, 0, Addr, 1234, 1, 0, 1, 1, 14, 16, 20, 21, 18, 3, 7)
            Fill(71, 1010, 1020, 1030, 990, 980, 970, 0, 0, 0, 1005, 1015, 1025, 995, 985, 975)
            Fill(86, 1, &HAF, 1, 0, 1, 1000, 100)
            Fill(135, &H21, &H7, &H1, &H9, &H30, 0, 4, 7, 30, 0, 1)
            St(0) = &H3B : St(1) = &H1001        ' 1# closed, both normal, auto, 1# priority; warning
        Else
            Fill(5, 400, 401, 399, 230, 231, 229, 0, 120, 240, 500, 0, 398, 402, 400, 228, 232, 230, 0, 120, 240, 499)
            Fill(35, If(Model = "HAT530", 530, 520), 120, 101, 2021, 6, 15)
            Fill(1000, 8, 8, 3, 60, 3, 3, 1, 2)
            Fill(1100, 1, 220, 600, 0, 118, 114, 5, 0, 80, 84, 5, 1, 108, 105, 5, 1, 92, 95, 5, 0, 1)
            Fill(1500, 10, 6)
            Fill(1600, 1, Addr, 1, 1)
            Fill(2000, 1010, 1020, 1030, 990, 980, 970, 1005, 1015, 1025, 995, 985, 975, 100, 100)
            St(0) = &H3B                         ' 1# closed, both normal, auto, 1# priority
        End If
        For i = 3 To 1 Step -1
            AddEvent(If(i = 2, 1, 0), Clk.AddHours(-i))
        Next
        Port = New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite, 1)
        Log("controller stand-in " & Model & ", address " & Addr & ", on " & path)
        Dim buf As New List(Of Byte), b(1023) As Byte, last As Date = Now
        Try
            Do
                Dim n As Integer = Port.Read(b, 0, b.Length)
                If n <= 0 Then Exit Do
                If (Now - last).TotalMilliseconds > 300 Then buf.Clear()   ' a gap ends a broken frame
                last = Now
                buf.AddRange(New ArraySegment(Of Byte)(b, 0, n))
                Do While buf.Count >= 7          ' requests are 8 bytes, 0x09 is 10 and 0x0A is 7 + n + 2
                    Dim len As Integer = If(buf(1) = 9, 10, If(buf(1) = 10, 9 + buf(6), 8))
                    If buf.Count < len Then Exit Do
                    Dim c As Integer = Crc(buf, len - 2)
                    If buf(len - 2) = (c And &HFF) And buf(len - 1) = c >> 8 Then
                        Try
                            Answer(buf.GetRange(0, len).ToArray)
                        Catch ex As Exception When Not TypeOf ex Is IO.IOException
                            Log("error: " & ex.Message)
                        End Try
                        buf.RemoveRange(0, len)
                    Else
                        buf.RemoveAt(0)
                    End If
                Loop
            Loop
        Catch ex As IO.IOException
            Log("link closed: " & ex.Message)
        End Try
    End Sub

    Sub Fill(ByVal r As Integer, ByVal ParamArray v() As Integer)
        For i = 0 To v.Length - 1
            Reg(r + i) = v(i)
        Next
    End Sub

    Sub Log(ByVal s As String)
        Console.WriteLine(Format(Now, "HH:mm:ss.fff") & " " & s)
    End Sub

    Function Crc(ByVal d As IList(Of Byte), ByVal n As Integer) As Integer
        Dim c As Integer = &HFFFF
        For i = 0 To n - 1
            c = c Xor d(i)
            For k = 1 To 8
                c = If((c And 1) = 1, (c >> 1) Xor &HA001, c >> 1)
            Next
        Next
        Return c
    End Function

    Function Bcd(ByVal v As Integer) As UInt16
        Return (v \ 10) * 16 + v Mod 10
    End Function

    Function Clock() As Date
        Return Clk + (Now - ClkSet)
    End Function

    Sub Answer(ByVal f() As Byte)
        ' Requests to address 0 get a reply here, while a Modbus server sends no response to a
        ' broadcast.
        If f(0) <> Addr And f(0) <> 0 Then Return
        Dim fn As Byte = f(1), r As Integer = f(2) * 256 + f(3), v As Integer = f(4) * 256 + f(5)
        Dim o As New List(Of Byte) From {f(0), fn}
        Select Case fn
            Case 3, &HB
                If fn = &HB And Not Is560 Then
                    o(1) = &H8B : o.Add(1) : o.AddRange(New Byte(11) {})   ' exception reply, 17 bytes
                    Log("0B info -> 8B01 (" & Model & ")")
                Else
                    ' A Modbus server answers a read of more than 125 registers with exception 03,
                    ' and a read past its last register with exception 02. Here no reply is sent
                    ' at all.
                    If r + v > Reg.Length Or v > 125 Then Return
                    Dim t As Date = Clock()
                    If Is560 Then
                        Fill(128, Bcd(t.Year Mod 100), Bcd(t.Month), Bcd(t.Day), Bcd(t.Hour), Bcd(t.Minute), Bcd(t.Second), t.DayOfWeek)
                    Else
                        Fill(1, St(0), St(1), St(2))
                    End If
                    Dim w() As Integer = {&H560, &H231, 0, 0, &H2021, &H615}
                    o.Add(2 * v)
                    For i = r To r + v - 1
                        Dim x As Integer = If(fn = &HB, If(i < 6, w(i), 0), Reg(i))
                        o.Add(x >> 8) : o.Add(x And &HFF)
                    Next
                    Log(If(fn = 3, "03 read reg ", "0B info reg ") & r & " count " & v)
                End If
            Case 6
                o = New List(Of Byte)(f) : o.RemoveRange(6, 2)
                Dim k As Integer = If(Is560 And r < 128, r + 20, r)
                If k >= Reg.Length Then Return
                If Is560 And k >= 128 And k < 134 Then
                    Dim t As Date = Clock(), p() As Integer = {t.Year, t.Month, t.Day, t.Hour, t.Minute, t.Second}
                    p(k - 128) = (v >> 4) * 10 + (v And 15) + If(k = 128, 2000, 0)
                    Try
                        Clk = New Date(p(0), p(1), Math.Min(p(2), Date.DaysInMonth(p(0), p(1))), p(3), p(4), p(5))
                        ClkSet = Now
                    Catch ex As ArgumentException
                    End Try
                Else
                    Reg(k) = v
                End If
                Log("06 write reg " & r & " = " & v)
            Case 1
                o.Add((v + 7) \ 8)
                o.AddRange(New Byte((v + 7) \ 8 - 1) {})
                For i = 0 To v - 1
                    If r + i < 48 AndAlso (St((r + i) \ 16) >> ((r + i) Mod 16) And 1) = 1 Then o(3 + i \ 8) = o(3 + i \ 8) Or (1 << (i Mod 8))
                Next
                Log("01 read coils " & r & " count " & v)
            Case 5
                o = New List(Of Byte)(f) : o.RemoveRange(6, 2)
                ' Values other than &HFF00 are echoed with no effect, while Modbus answers any
                ' value other than &HFF00 or 0 with exception 03.
                If v = &HFF00 Then Coil(r)
                Log("05 coil " & r & " = " & Hex(v) & ", status " & Hex(St(0)) & " " & Hex(St(1)) & " " & Hex(St(2)))
            Case &HC
                If v = 0 And r = &HFF Then
                    EvNum = 0 : EvNext = 0
                    o = New List(Of Byte)(f) : o.RemoveRange(6, 2)
                    Log("0C clear log")
                ElseIf v = 0 Then
                    o.AddRange({2, EvNum, EvNext})
                    Log("0C header WriteNum " & EvNum & " ReadNum " & EvNext)
                Else
                    o.Add(36)
                    For Each x As Integer In If(r < 50 AndAlso Ev(r) IsNot Nothing, Ev(r), New UInt16(17) {})
                        o.Add(x >> 8) : o.Add(x And &HFF)
                    Next
                    Log("0C record " & r)
                End If
            Case 9
                o = New List(Of Byte)(f) : o.RemoveRange(8, 2)
                Dim code As Integer = f(6) * 256 + f(7)
                PicBase = ((CLng(f(2)) * 256 + f(3)) * 256 + f(4)) * 256 + f(5)
                If code = 0 Then Array.Clear(Pic, 0, Pic.Length)
                Log("09 picture code " & code & " at " & Hex(PicBase))
                If code = 2 Then
                    Dim p As String = IO.Path.Combine(IO.Path.GetTempPath, "hat500-picture.pbm")
                    Dim s As New Text.StringBuilder("P1" & vbLf & "132 64" & vbLf)
                    For y = 0 To 63
                        For x = 0 To 131
                            s.Append(If((Pic((y \ 8) * 132 + x) >> (y Mod 8) And 1) = 1, "1 ", "0 "))
                        Next
                        s.Append(vbLf)
                    Next
                    IO.File.WriteAllText(p, s.ToString)
                    Log("picture written to " & p)
                End If
            Case 10
                o = New List(Of Byte)(f) : o.RemoveRange(7, f.Length - 7)
                Dim a As Long = ((CLng(f(2)) * 256 + f(3)) * 256 + f(4)) * 256 + f(5)
                For i = 0 To f(6) - 1
                    If a - PicBase + i >= 0 And a - PicBase + i < Pic.Length Then Pic(a - PicBase + i) = f(7 + i)
                    o.AddRange(Text.Encoding.ASCII.GetBytes(Hex(f(7 + i)).PadLeft(2, "0"c)))   ' the bytes as hex text
                Next
                Log("0A picture data at " & Hex(a) & " count " & f(6))
            ' Modbus answers a function code it does not support with exception 01. Here the frame
            ' is consumed and nothing is sent.
            Case Else
                Return
        End Select
        Dim c As Integer = Crc(o, o.Count)
        o.Add(c And &HFF) : o.Add(c >> 8)
        Port.Write(o.ToArray, 0, o.Count)
        Port.Flush()
    End Sub

    ''' <summary>A coil set on (&amp;HFF00), in HAT560_Fun05 or HAT520_Fun05 order.</summary>
    Sub Coil(ByVal k As Integer)
        Select Case If(Is560 Or k = 0 Or k = 2 Or k = 4 Or k = 5, k, -1)
            Case 0 : St(0) = (St(0) And Not 4) Or 1 : AddEvent(0, Clock())
            Case 2 : St(0) = (St(0) And Not 1) Or 4 : AddEvent(1, Clock())
            Case 1 : St(0) = St(0) And Not 1 : AddEvent(8, Clock())
            Case 3 : St(0) = St(0) And Not 4 : AddEvent(8, Clock())
            Case 4 : St(0) = If(Is560, St(0) Xor 16, St(0) Or 16)
            Case 5 : St(0) = If(Is560, (St(0) And Not 64) Or 32, St(0) And Not 16)
            Case 6 : St(0) = (St(0) And Not 32) Or 64
            Case 7 : St(0) = St(0) And &HFF : St(1) = St(1) And &H4000       ' alarm reset
            Case 8 : St(0) = St(0) Or 128
            Case 9 : St(0) = St(0) And Not 128
        End Select
    End Sub

    ''' <summary>One record in ReadEvent's layout into the ring of 50.</summary>
    Sub AddEvent(ByVal type As Integer, ByVal t As Date)
        Dim u As Integer = If(Is560, 6, 8), u2 As Integer = If(Is560, 9, 19)
        Ev(EvNext) = {Bcd(t.Year Mod 100) << 8 Or Bcd(t.Month), Bcd(t.Day) << 8 Or Bcd(t.Hour), Bcd(t.Minute) << 8 Or Bcd(t.Second),
                      Reg(u), Reg(u + 1), Reg(u + 2), Reg(u2), Reg(u2 + 1), Reg(u2 + 2), 0, 0, 0,
                      Reg(If(Is560, 15, 14)), Reg(If(Is560, 16, 25)), 0, 0, type, &H707}
        EvNext = (EvNext + 1) Mod 50
        EvNum = Math.Min(EvNum + 1, 50)
    End Sub
End Module
