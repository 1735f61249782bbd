Imports VB = Microsoft.VisualBasic
Module Common

    ''' <summary>
    ''' Receive timeout shared by both transfer routines. They arm it for 1000 ms and poll
    ''' Tmr_Rxd_Flag, which Tmr_Rxd_Tick sets. A Tick-based form timer only fires while messages are
    ''' pumped, and the DoEvents calls in the wait loops are what let it run.
    ''' </summary>
    Public WithEvents Tmr_Rxd As New Timer  '串口接收超时，关闭通讯
    ''' <summary>
    ''' Master switch for ordinary debugPrint messages; messages flagged as exceptions bypass it.
    ''' </summary>
    Public debugFlag As Boolean = True           '是否输出debug
    ''' <summary>
    ''' Besides gating Log.txt writes, it decides, together with the exception flag, whether
    ''' debugPrint builds the log file paths at all.
    ''' </summary>
    Public debugLogFile As Boolean = True       '是否输出Log.txt
    Public debugException As Boolean = True       '是否输出Error.txt

    ''' <summary>
    ''' Returns True when a link is ready. InitValue(2) holds either "USB" or a serial port name.
    ''' USB mode only sets USB_Com and closes any open serial port, so the HID side is not checked
    ''' here. Any exception shows a message box, sets Com_Err and returns False.
    ''' </summary>
    Function OpenCom() As Boolean

        On Error GoTo ErrExit
        If InitValue(2) = "USB" Then
            If COM.IsOpen Then COM.Close()
            USB_Com = True
        Else
            USB_Com = False
            ' An open port is reused when its name still matches the setting; otherwise it is
            ' closed and reopened under the new name.
            If COM.IsOpen Then
                If COM.PortName <> InitValue(2) Then
                    COM.Close()
                Else
                    Com_Err = False
                    Return True
                End If
            Else
                ' After a failed open on the same, still closed, port it returns False without
                ' retrying. The error box is therefore not shown again until Com_Err is cleared or
                ' the configured name changes.
                If Com_Err And COM.PortName = InitValue(2) Then
                    Return False
                End If
            End If
            ' The port name is assigned only while the port is closed, because SerialPort does not
            ' allow renaming an open port.
            COM.PortName = InitValue(2)
            COM.Open()
        End If

        Com_Err = False
        Return True

ErrExit:
        MsgBox(Err.Description, vbExclamation)
        Com_Err = True
        Return False
    End Function

    ''' <summary>
    ''' Reinterprets the 16 bits of an unsigned register value as signed two's complement: 65535
    ''' gives -1, 32768 gives -32768, and 100 stays 100. The subtraction is done in Integer, so the
    ''' result always fits Int16.
    ''' </summary>
    Function Cint16(ByVal Data As UInt16) As Int16
        If Data >= 32768 Then
            Cint16 = Data - 65536
        Else
            Cint16 = Data
        End If
    End Function

    ''' <summary>
    ''' Inverse of Cint16: -1 gives 65535, -32768 gives 32768, and non-negative values pass through
    ''' unchanged.
    ''' </summary>
    Function Cuint16(ByVal Data As Int16) As UInt16
        If Data < 0 Then
            Cuint16 = 65536 + Data
        Else
            Cuint16 = Data
        End If
    End Function

    ''' <summary>
    ''' Reads the module's configuration registers into InData with function 3, one block per
    ''' ReadWriteData call. It returns True only if every block arrived; the first failing block
    ''' returns False and leaves later blocks unread. The progress bar moves only when showBar is
    ''' set: with NowWrite it stays in the 10–30 band, otherwise it climbs towards 95.
    ''' </summary>
    Function ReadModConfig(Optional ByVal showBar As Boolean = True, Optional ByVal NowWrite As Boolean = False) As Boolean
        Dim Ret As Boolean = False
        Dim Num As UInt16
        If Not OpenCom() Then Return Ret

        ' HAT560 layout uses two blocks at HAT560_RConfig_InitAddr, the second offset by
        ' HAT560_WConfig_Addr2. ReadWriteData places the second block after the first in InData
        ' through srcAddr = HAT560_Config1.总数.
        If MonitorContrName = "HAT560" Then
            If showBar Then
                If NowWrite Then
                    FrmMain.ToolStripProgressBar1.Value = 10
                Else
                    FrmMain.ToolStripProgressBar1.Value = 80
                End If
            End If
            If ReadWriteData(ModAddr, 3, HAT560_RConfig_InitAddr, HAT560_Config1.总数) Then
                If showBar Then
                    If NowWrite Then
                        FrmMain.ToolStripProgressBar1.Value = 20
                    Else
                        FrmMain.ToolStripProgressBar1.Value = 80
                    End If
                End If

                Num = HAT560_Config2.总数
                ' With HAT560Version below 544, the second block is read 4 registers shorter.
                If HAT560Version < 544 Then
                    Num = Num - 4
                End If
                If ReadWriteData(ModAddr, 3, HAT560_RConfig_InitAddr + HAT560_WConfig_Addr2, Num) Then
                    If showBar Then
                        If NowWrite Then
                            FrmMain.ToolStripProgressBar1.Value = 30
                        Else
                            FrmMain.ToolStripProgressBar1.Value = 90
                        End If
                    End If
                Else
                    Return Ret
                End If
            Else
                Return Ret
            End If
            Ret = True
        Else
            ' Other models use four blocks (timers, system, output, module), read in this order.
            ' ReadWriteData maps each start address to its PY_ offset in InData.
            If showBar Then
                If NowWrite Then
                    FrmMain.ToolStripProgressBar1.Value = 10
                Else
                    FrmMain.ToolStripProgressBar1.Value = 20
                End If
            End If
            If ReadWriteData(ModAddr, 3, Addr_Timers, Config_Timers.总数) Then
                If showBar Then
                    If NowWrite Then
                        FrmMain.ToolStripProgressBar1.Value = 15
                    Else
                        FrmMain.ToolStripProgressBar1.Value = 40
                    End If
                End If
            Else
                Return Ret
            End If

            If ReadWriteData(ModAddr, 3, Addr_System, Config_System.总数) Then
                If showBar Then
                    If NowWrite Then
                        FrmMain.ToolStripProgressBar1.Value = 20
                    Else
                        FrmMain.ToolStripProgressBar1.Value = 70
                    End If
                End If
            Else
                Return Ret
            End If

            If ReadWriteData(ModAddr, 3, Addr_Output, Config_Output.总数) Then
                If showBar Then
                    If NowWrite Then
                        FrmMain.ToolStripProgressBar1.Value = 25
                    Else
                        FrmMain.ToolStripProgressBar1.Value = 85
                    End If
                End If
            Else
                Return Ret
            End If

            If ReadWriteData(ModAddr, 3, Addr_Module, Config_Module.总数) Then
                If showBar Then
                    If NowWrite Then
                        FrmMain.ToolStripProgressBar1.Value = 30
                    Else
                        FrmMain.ToolStripProgressBar1.Value = 95
                    End If
                End If
            Else
                Return Ret
            End If
            Ret = True
        End If

        Return Ret
    End Function


    ''' <summary>
    ''' Sends one request per packet, parses each reply into the InData word array, and returns True
    ''' when every packet passed its CRC check. Requests use the Modbus-RTU frame: address,
    ''' function, 16-bit start, 16-bit count, CRC low, CRC high. XP is the register offset of the
    ''' current packet; it is added both to the start address sent and to the InData index written.
    ''' A non-zero ByteNum fixes the expected reply length instead of deriving it from FunNum.
    ''' ComData_Err is set from the outcome.
    ''' </summary>
    Public Function ReadWriteData(ByVal Addr As Byte, ByVal FunNum As Byte, ByVal StartAddr As UInt16, ByVal DataLeng As UInt16, Optional ByVal ByteNum As UInt16 = 0) As Boolean
        debugPrint("#############")
        Dim Data() As Byte
        Dim Num, Len1, Len2 As UInt16
        Dim XP, iBytesOfOnePacket As UInt16
        Dim ReadFlag As Boolean
        Dim TryNum, Num3 As Byte
        Dim srcAddr As UInt16

        Dim debugstr As New List(Of String)

        debugstr.Add(VB.Format(Now, "yyyy-MM-dd HH:mm:ss.fff") & "ReadWriteData功能码")
        debugstr.Add(FunNum)
        debugstr.Add("起始地址" & vbTab)
        debugstr.Add(StartAddr)
        debugstr.Add("长度")
        debugstr.Add(DataLeng)
        debugPrint(String.Concat(debugstr.ToArray))
        debugstr.Clear()

        XP = 0
        Len1 = 0
        ' TryNum is set once per call, so the three attempts are shared by all packets rather than
        ' granted to each one.
        TryNum = 3
        Num3 = 3
        srcAddr = 0

        On Error GoTo ErrExit
        ' Held True while the exchange runs and reset at ErrExit.
        Com_Hold = True
#If 1 Then '因为USB接口不能读写太长，需要进行分包处理
        Do
            ' Over USB the address byte is replaced by the counter YzCode, which runs 1 to 255 and
            ' wraps back to 1, one value per packet, so the Addr argument is not sent there.
            If USB_Com Then
                iBytesOfOnePacket = 93 '其实这个在USB驱动中处理也是可以的
                If YzCode = &HFF Then
                    YzCode = 0
                End If
                YzCode += 1
                Addr = YzCode
            Else
                iBytesOfOnePacket = 120  '读写资料支持最大240个Byte，读写参数命令支持最大120Byte
            End If
            ' Only function 3 reads are capped, at 93 registers over USB or 120 over serial. For
            ' example, DataLeng 200 over serial goes out as 120 registers at StartAddr, then 80 at
            ' StartAddr+120.
            If DataLeng > iBytesOfOnePacket And FunNum = &H3 Then
                Len2 = iBytesOfOnePacket
            Else
                Len2 = DataLeng
            End If
#End If

            Do
                ReadFlag = False
                If Com_Err Then GoTo ErrExit
                ' ByteNum is the expected reply size in bytes, Len1 the number of payload bytes to
                ' decode, and Num3 the index of the first payload byte. For function 3 or 11 with
                ' 10 registers: ByteNum = 10*2+5 = 25 and Len1 = 20, so the payload is
                ' Data(3)..Data(22) and the CRC is Data(23) and Data(24).
                If ByteNum = 0 Then
                    If (FunNum = &H3) Or (FunNum = &HB) Then
                        ByteNum = Len2 * 2 + 5  '发送的时候使用16Byte倍数加5，因为一次读16Byte有5Bytes时上位机没有响应
                        Len1 = ByteNum - 5  '整个回复包数量
                        Num3 = 3
                    ElseIf (FunNum = &H1) Then
                        ' Bit-packed reply: one bit per item, rounded up to whole bytes, plus 5
                        ' framing bytes. For example, 10 items give 2+5 = 7 bytes.
                        ByteNum = IIf(Len2 Mod 8 = 0, Len2 \ 8, Len2 \ 8 + 1) + 5
                        Len1 = ByteNum - 5
                        Num3 = 3
                    ElseIf (FunNum = &H5) Then
                        ByteNum = 8
                        Len1 = ByteNum - 6
                        Num3 = 4
                    ElseIf (FunNum = &H6) Then
                        ByteNum = 8
                        Len1 = ByteNum - 6
                        Num3 = 3
                    End If
                Else
                    ' With a caller-given size (ReadEventlog passes 7 or 41), the payload is
                    ' ByteNum minus 5 bytes starting at Data(3); both branches do the same.
                    ' Retries of a derived size also land here, since ByteNum is then non-zero.
                    If (FunNum = &HC) Then
                        Len1 = ByteNum - 5
                        Num3 = 3
                    Else
                        Len1 = ByteNum - 5
                        Num3 = 3
                    End If
                End If
                ' The request is always 8 bytes, and Len2 fills the count field even for functions
                ' 5 and 6.
                ReDim Data(7)
                Data(0) = Addr
                Data(1) = FunNum
                Data(2) = (StartAddr + XP) \ 256
                Data(3) = (StartAddr + XP) Mod 256
                Data(4) = Len2 \ 256
                Data(5) = Len2 Mod 256

                ' The CRC starts at &HFFFF and is fed each byte in order; its low byte is sent
                ' first.
                CRCH = &HFF
                CRCL = &HFF
                Calc_CRC(Data(0))
                Calc_CRC(Data(1))
                Calc_CRC(Data(2))
                Calc_CRC(Data(3))
                Calc_CRC(Data(4))
                Calc_CRC(Data(5))
                Data(6) = CRCL
                Data(7) = CRCH
                debugPrint(String.Concat(VB.Format(Now, "yyyy-MM-dd HH:mm:ss.fff"), "ReadWriteData", IIf(USB_Com, "USB", "COM"), "发送数据", vbTab, ByteArray2HexString(Data)))

                ' After a successful HID write, control jumps past the serial send to Readit; a
                ' failed write abandons the call through ErrExit.
                If USB_Com Then
                    If USB_HID.WriteReport(Data) Then
                        GoTo Readit
                    Else
                        GoTo ErrExit
                    End If
                Else
                    ' Both buffers are emptied before sending, so stale bytes from an earlier
                    ' exchange are not taken as this reply.
                    COM.WriteTimeout = 1000
                    COM.ReadTimeout = 1000
                    COM.DiscardOutBuffer()
                    COM.DiscardInBuffer()
                    COM.Write(Data, 0, 8)
                End If

Readit:
                ' With no expected size (a function code other than 1, 3, 5, 6 or 11, and ByteNum
                ' 0), there is nothing to wait for, and the call returns False right after
                ' sending.
                If ByteNum = 0 Then
                    Return ReadFlag
                End If

                ReDim Data(ByteNum - 1)
                Tmr_Rxd_Flag = False
                Tmr_Rxd.Interval = 1000
                Tmr_Rxd.Enabled = True
                If USB_Com Then
                    ' Over USB, any report read successfully ends the wait.
                    Do Until Tmr_Rxd_Flag
                        If USB_HID.ReadReport(Data) Then Exit Do
                        Application.DoEvents()
                    Loop
                    Tmr_Rxd.Enabled = False
                Else
                    ' Waits until exactly ByteNum bytes are queued or the timer fires. The Read
                    ' below then takes what arrived within ReadTimeout. If nothing arrived, it
                    ' raises a timeout that On Error sends to ErrExit, skipping the remaining
                    ' attempts.
                    Do Until Tmr_Rxd_Flag
                        If COM.BytesToRead = ByteNum Then Exit Do
                        Application.DoEvents()
                    Loop
                    Tmr_Rxd.Enabled = False
                    COM.Read(Data, 0, ByteNum)
                    COM.DiscardInBuffer()
                End If

                debugPrint(String.Concat(VB.Format(Now, "yyyy-MM-dd HH:mm:ss.fff"), "ReadWriteData收到数据", vbTab, ByteArray2HexString(Data)))

                ' Recomputes the CRC over all bytes except the last two, so it can be compared
                ' with the received CRC low and high bytes.
                CRCH = &HFF
                CRCL = &HFF
                For Num = 0 To ByteNum - 3
                    Calc_CRC(Data(Num))
                    Application.DoEvents()
                Next
                ' InData is resized to HAT560_PY2 elements, keeping its contents; the decode loop
                ' grows it further if a packet would write past the end.
                ReDim Preserve InData(HAT560_PY2 - 1)
                '有些命令的返回功能码有问题，需要进行处理
                If ComCmd.RConfig Or ComCmd.RModeConfig Or ComCmd.WConfig Then
                    Select Case StartAddr
                        Case HAT560_RConfig_InitAddr
                            srcAddr = 0
                        Case HAT560_RConfig_InitAddr + HAT560_WConfig_Addr2
                            srcAddr = HAT560_Config1.总数
                        Case Addr_Timers
                            srcAddr = PY_Timers
                        Case Addr_System
                            srcAddr = PY_System
                        Case Addr_Output
                            srcAddr = PY_Output
                        Case Addr_Module
                            srcAddr = PY_Module
                    End Select
                Else
                    srcAddr = 0
                End If
                ' Keeps the reply's function byte in the high half and the following byte in the
                ' low half.
                Return_FunNum = Data(1) * 256 + Data(2)
                '处理数据
                If (Data(ByteNum - 2) = CRCL) And (Data(ByteNum - 1) = CRCH) Then
                    For Num = 0 To Len1 - 1 Step 2
                        If srcAddr + Num \ 2 + XP > InData.GetLength(0) - 1 Then ReDim Preserve InData(srcAddr + Num \ 2 + XP)
                        '第一个字节
                        InData(srcAddr + Num \ 2 + XP) = (Data(Num + Num3))
                        '第二个字节
                        InData(srcAddr + Num \ 2 + XP) = (InData(srcAddr + Num \ 2 + XP) << 8) + Data(Num + Num3 + 1)
                    Next
                    ReadFlag = True
                End If
                If ReadFlag Then Exit Do
                ' A bad CRC costs one attempt; when attempts run out, the call ends with False.
                TryNum -= 1
            Loop Until TryNum <= 0
            If Not ReadFlag Then GoTo ErrExit

            ' Moves on to the next packet for reads longer than one packet. Clearing ByteNum makes
            ' the next packet derive its own reply size.
            If (DataLeng > iBytesOfOnePacket) And (FunNum <> 1) And (FunNum <> 5) And (FunNum <> 6) Then
                XP += iBytesOfOnePacket
                DataLeng -= iBytesOfOnePacket
                ByteNum = 0
            Else
                Exit Do
            End If
        Loop
ErrExit:
        If Not ReadFlag Then
            ComData_Err = True
        Else
            ComData_Err = False
        End If

        Com_Hold = False
        Return ReadFlag
    End Function

    ''' <summary>
    ''' On timeout it signals the polling loops and stops the timer, so the timer fires once per
    ''' arming.
    ''' </summary>
    Sub Tmr_Rxd_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tmr_Rxd.Tick
        Tmr_Rxd_Flag = True
        Tmr_Rxd.Enabled = False
    End Sub

    ''' <summary>
    ''' Feeds one byte into the CRC held in CRCH:CRCL. The byte is XORed into the low half, then the
    ''' value is shifted right eight times, with &amp;HA001 XORed in after each shift whose outgoing
    ''' bit was 1. This is the reflected polynomial of the Modbus CRC-16, so the same routine builds
    ''' requests and checks replies. Callers must set both halves to &amp;HFF before the first byte.
    ''' </summary>
    Sub Calc_CRC(ByVal Va As Byte)
        Dim Num_ As Integer
        CRCL = CRCL Xor Va
        For Num_ = 0 To 7
            If (CRCL And 1) = 1 Then
                ShiftR(CRCH, CRCL)
                CRCH = CRCH Xor &HA0
                CRCL = CRCL Xor &H1
            Else
                ShiftR(CRCH, CRCL)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shifts the 16-bit value VH:VL right by one bit, carrying VH's low bit into VL's top bit;
    ''' VH's top bit becomes 0.
    ''' </summary>
    Sub ShiftR(ByRef VH As Byte, ByRef VL As Byte)
        VL = VL \ 2
        If (VH And 1) = 1 Then VL = VL Or &H80
        VH = VH \ 2
    End Sub

    ''' <summary>
    ''' Returns a with bit b set when Checked and cleared otherwise. For a=&amp;H0005 and b=1 this
    ''' gives &amp;H0007 when checked and &amp;H0005 when not. A UShort shift count is taken modulo
    ''' 16, so b=17 acts on bit 1.
    ''' </summary>
    Function BitSet(ByVal Checked As Boolean, ByVal a As UInt16, ByVal b As UInt16) As UInt16
        Return IIf(Checked, a Or (CUShort(1) << b), a And (Not (CUShort(1) << b)))
    End Function

    ''' <summary>
    ''' Tests bit d1 of the BitData word at index D.
    ''' </summary>
    Function BitDataN(ByVal D As UInt16, ByVal d1 As UInt16) As Boolean
        Return ((BitData(D) >> d1) And 1) = 1
    End Function

    ''' <summary>
    ''' Formats Sec*multiple seconds, dropping zero units above seconds: 45 gives "45s", 125 gives
    ''' "2m 5s", 3600 gives "1h ", 3605 gives "1h 5s", 3725 gives "1h 2m 5s", and 90061 gives "1d 1h
    ''' 1m 1s". Larger units come from the truncated integer part, while the seconds keep any
    ''' fraction, so Sec 75 with multiple 0.1 gives "7.5s".
    ''' </summary>
    Function DisTime(ByVal Sec As UInt32, Optional ByVal multiple As Decimal = 1) As String
        Dim tmp As Decimal
        tmp = multiple * Sec
        If tmp < 60 Then
            DisTime = tmp & "s"
        ElseIf tmp < 3600 Then
            If tmp Mod 60 = 0 Then
                DisTime = CLng(Int(tmp)) \ 60 & "m "
            Else
                DisTime = CLng(Int(tmp)) \ 60 & "m " & tmp Mod 60 & "s"
            End If
        ElseIf tmp < 86400 Then
            If (CLng(Int(tmp Mod 3600)) \ 60) = 0 Then
                If tmp Mod 3600 Mod 60 = 0 Then
                    DisTime = CLng(Int(tmp)) \ 3600 & "h "
                Else
                    DisTime = CLng(Int(tmp)) \ 3600 & "h " & tmp Mod 3600 Mod 60 & "s"
                End If
            Else
                If tmp Mod 3600 Mod 60 = 0 Then
                    DisTime = CLng(Int(tmp)) \ 3600 & "h " & CLng(Int(tmp Mod 3600)) \ 60 & "m "
                Else
                    DisTime = CLng(Int(tmp)) \ 3600 & "h " & CLng(Int(tmp Mod 3600)) \ 60 & "m " & tmp Mod 3600 Mod 60 & "s"
                End If
            End If
        Else
            DisTime = CLng(Int(tmp)) \ 86400 & "d " & _
            IIf(CLng(Int(tmp Mod 86400)) \ 3600 = 0, "", CLng(Int(tmp Mod 86400)) \ 3600 & "h ") & _
             IIf(CLng(Int(tmp Mod 86400 Mod 3600)) \ 60 = 0, "", CLng(Int(tmp Mod 86400 Mod 3600)) \ 60 & "m ") & _
              IIf(tmp Mod 86400 Mod 3600 Mod 60 = 0, "", tmp Mod 86400 Mod 3600 Mod 60 & "s")

        End If
    End Function


    ''' <summary>
    ''' Applies the language to the given form and to each of its MDI children; any failure is
    ''' passed on to the caller.
    ''' </summary>
    Public Sub changeLanguage(ByVal languageName As String, ByVal frm As Form)
        Dim tmpForm As Form
        Try
            LanguageHelper.SetLanguage(languageName, frm)
            For Each tmpForm In frm.MdiChildren
                LanguageHelper.SetLanguage(languageName, tmpForm)
            Next

        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub


    ''' <summary>
    ''' Loads persisted settings into InitValue: index 0 is the model name, 1 the language, 2 the
    ''' port name or "USB", and 3 to 5 the three passwords, which are also copied into OperatePW.
    ''' </summary>
    Sub ReadInitValue()
        InitValue(0) = My.Settings.ModName
        InitValue(1) = My.Settings.Languange
        InitValue(2) = My.Settings.COM
        InitValue(3) = My.Settings.Technician1
        InitValue(4) = My.Settings.Technician2
        InitValue(5) = My.Settings.Engineer
        OperatePW(0, 0) = InitValue(3)
        OperatePW(0, 1) = InitValue(4)
        OperatePW(1, 0) = InitValue(5)
    End Sub

    ''' <summary>
    ''' Reverse of ReadInitValue. OperatePW is copied back into InitValue first, so password changes
    ''' made there are the ones persisted.
    ''' </summary>
    Sub SaveConfig()
        InitValue(3) = OperatePW(0, 0)
        InitValue(4) = OperatePW(0, 1)
        InitValue(5) = OperatePW(1, 0)
        My.Settings.ModName = InitValue(0)
        My.Settings.Languange = InitValue(1)
        My.Settings.COM = InitValue(2)
        My.Settings.Technician1 = InitValue(3)
        My.Settings.Technician2 = InitValue(4)
        My.Settings.Engineer = InitValue(5)
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Returns the Input_C text for an input item index.
    ''' </summary>
    Function DInItemStr(ByVal data As UInt16) As String
        Try
            DInItemStr = Input_C(data)
        Catch ex As Exception
            DInItemStr = Input_C(data)
        End Try
    End Function

    Function OutItemStr(ByVal data As UInt16) As String
        OutItemStr = Output_C(data)
    End Function

    ''' <summary>
    ''' Returns bit D of Data, with D taken modulo 16: Data=&amp;H0008 gives True for D=3 and also
    ''' for D=19.
    ''' </summary>
    Function BitState(ByVal Data As UInt16, ByVal D As UInt16) As Boolean
        BitState = ((Data >> (D Mod 16)) And 1) = 1
    End Function


    ''' <summary>
    ''' Has three display states. A set bit shows the lit image and makes the box visible. A clear
    ''' bit with IsShow swaps in the unlit image without changing visibility. Otherwise the box is
    ''' hidden. SetLed520 behaves the same but reads RealTimeData.
    ''' </summary>
    Sub SetLed(ByVal N As UInt16, ByVal N1 As UInt16, ByRef Pic As PictureBox, Optional ByVal IsShow As Boolean = False)
        If BitState(BitData(N), N1) Then
            Pic.Visible = True
            Pic.Image = My.Resources.LED亮
        ElseIf IsShow Then
            Pic.Image = My.Resources.Green_Ulight
        Else
            Pic.Visible = False
        End If
    End Sub

    Sub SetLed520(ByVal N As UInt16, ByVal N1 As UInt16, ByRef Pic As PictureBox, Optional ByVal IsShow As Boolean = False)
        If BitState(RealTimeData(N), N1) Then
            Pic.Visible = True
            Pic.Image = My.Resources.LED亮
        ElseIf IsShow Then
            Pic.Image = My.Resources.Green_Ulight
        Else
            Pic.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the closed or open switch image for bit N1 of RealTimeData(N); SetInput does the same
    ''' from BitData.
    ''' </summary>
    Sub SetInput530(ByVal N As UInt16, ByVal N1 As UInt16, ByRef Pic As PictureBox)
        If BitState(RealTimeData(N), N1) Then
            Pic.Image = My.Resources.开关_合
        Else
            Pic.Image = My.Resources.开关_断
        End If
    End Sub

    Sub SetInput(ByVal N As UInt16, ByVal N1 As UInt16, ByRef Pic As PictureBox)
        If BitState(BitData(N), N1) Then
            Pic.Image = My.Resources.开关_合
        Else
            Pic.Image = My.Resources.开关_断
        End If
    End Sub

    ''' <summary>
    ''' Language index 0 selects the Chinese table and any other value the English one; the event
    ''' and combo box routines below make the same test.
    ''' </summary>
    Function Info(ByVal inftxt As info_Text) As String
        If InitValue(1) = 0 Then
            Info = info_Text_C(inftxt)
        Else
            Info = info_Text_E(inftxt)
        End If
    End Function

    ''' <summary>
    ''' Reads the device event log with function 12. The first request returns one word in a 7-byte
    ''' reply: its high byte is WriteNum and its low byte ReadNum. Each record is then fetched by
    ''' index with a 41-byte reply (18 words in InData(0)..(17)) and formatted by ReadEvent into the
    ''' next EventLog row. Records are read from ReadNum down to 1, then, when WriteNum is 50 or
    ''' more, from WriteNum down to ReadNum+1: WriteNum 50 and ReadNum 20 give 20..1, then 50..21.
    ''' Any failed read returns False.
    ''' </summary>
    Public Function ReadEventlog() As Boolean
        If Not ReadWriteData(ModAddr, 12, 0, 0, 7) Then
            Return False
        End If

        Dim ReadNum, WriteNum As Byte
        WriteNum = (InData(0) >> 8)
        ReadNum = InData(0) Mod 256

        Dim StartNum As Integer

        ' With no records, a single empty cell is left in EventLog and the event form's button is
        ' re-enabled; Frm_Event.ReadLog is not called.
        If WriteNum = 0 Then  '没有记录
            EventLog = New String(0, 0) {}
            Frm_Event.Button1.Enabled = True
            Return True
        End If

        FrmMain.ToolStripProgressBar1.Visible = True
        FrmMain.ToolStripProgressBar1.Value = 10
        EventLog = New String(WriteNum - 1, 8) {}
        Dim Num As Byte = 0
        If WriteNum < 50 Then
            For StartNum = ReadNum To 1 Step -1
                If ReadWriteData(ModAddr, 12, StartNum - 1, 1, 41) Then
                    ReadEvent(Num)
                    Num += 1
                    ' Each record advances the bar by the integer step 90\WriteNum. With WriteNum
                    ' 40 each record adds 2, so the bar stands at 90 until the final assignment
                    ' sets 100.
                    FrmMain.ToolStripProgressBar1.Value = 10 + (90 \ WriteNum) * Num
                Else
                    Return False
                End If
            Next
        Else
            For StartNum = ReadNum To 1 Step -1
                If ReadWriteData(ModAddr, 12, StartNum - 1, 1, 41) Then
                    ReadEvent(Num)
                    Num += 1
                    FrmMain.ToolStripProgressBar1.Value = 10 + (90 \ WriteNum) * Num
                Else
                    Return False
                End If
            Next
            For StartNum = WriteNum To ReadNum + 1 Step -1
                If ReadWriteData(ModAddr, 12, StartNum - 1, 1, 41) Then
                    ReadEvent(Num)
                    Num += 1
                    FrmMain.ToolStripProgressBar1.Value = 10 + (90 \ WriteNum) * Num
                Else
                    Return False
                End If
            Next
        End If
        FrmMain.ToolStripProgressBar1.Value = 100
        Frm_Event.ReadLog()
        Return True
    End Function


    ''' <summary>
    ''' Fills one EventLog row from the 18 words just read into InData. Date and time bytes are
    ''' printed as two hex digits each, with "20" prefixed to the year byte. Columns 1 and 2 label
    ''' InData(3..5) and InData(6..8). Columns 3 and 4 divide by 10 and show one decimal, so 2305
    ''' gives "230.5". Columns 5 to 7 translate codes, taking the second code from the low byte of
    ''' InData(17) and the third from its high byte.
    ''' </summary>
    Private Sub ReadEvent(ByVal Num As Integer)
        EventLog(Num, 0) = "20" & Hex(InData(0) >> 8).PadLeft(2, "0") & "/" & Hex(InData(0) Mod 256).PadLeft(2, "0") & "/" & Hex(InData(1) >> 8).PadLeft(2, "0") & vbCrLf _
        & Hex(InData(1) Mod 256).PadLeft(2, "0") & ":" & Hex(InData(2) >> 8).PadLeft(2, "0") & ":" & Hex(InData(2) Mod 256).PadLeft(2, "0")
        EventLog(Num, 1) = "UA1=" & InData(3) & vbCrLf & "UB1=" & InData(4) & vbCrLf & "UC1=" & InData(5)
        EventLog(Num, 2) = "UA2=" & InData(6) & vbCrLf & "UB2=" & InData(7) & vbCrLf & "UC2=" & InData(8)
        EventLog(Num, 3) = Format(InData(12) / 10, "0.0")
        EventLog(Num, 4) = Format(InData(13) / 10, "0.0")
        EventLog(Num, 5) = Event_Type(InData(16))
        EventLog(Num, 6) = Event_U1_Type(InData(17) Mod 256)
        EventLog(Num, 7) = Event_U2_Type(InData(17) >> 8)
    End Sub

    ''' <summary>
    ''' Maps an event code to text in the selected language; codes outside 0 to 8 give an empty
    ''' string.
    ''' </summary>
    Public Function Event_Type(ByVal TypeNum As Byte) As String
        Event_Type = ""
        If InitValue(1) = 0 Then
            Select Case TypeNum
                Case 0 : Event_Type = "一路合闸"
                Case 1 : Event_Type = "二路合闸"
                Case 2 : Event_Type = "一路合闸失败"
                Case 3 : Event_Type = "二路合闸失败"
                Case 4 : Event_Type = "一路分闸失败"
                Case 5 : Event_Type = "二路分闸失败"
                Case 6 : Event_Type = "一路开关报警"
                Case 7 : Event_Type = "二路开关报警"
                Case 8 : Event_Type = "强制分断"
            End Select
        Else
            Select Case TypeNum
                Case 0 : Event_Type = "1# Shut"
                Case 1 : Event_Type = "2# Shut"
                Case 2 : Event_Type = "1# Fail to Shut"
                Case 3 : Event_Type = "2# Fail to Shut"
                Case 4 : Event_Type = "1# Fail to Break off"
                Case 5 : Event_Type = "2# Fail to Break off"
                Case 6 : Event_Type = "1# switch Alarm"
                Case 7 : Event_Type = "2# switch Alarm"
                Case 8 : Event_Type = "Breaking Compulsory"
            End Select
        End If
    End Function

    ''' <summary>
    ''' Maps a code to source-1 status text in the selected language; codes outside 0 to 7 give an
    ''' empty string.
    ''' </summary>
    Public Function Event_U1_Type(ByVal TypeNum As Byte) As String
        Event_U1_Type = ""
        If InitValue(1) = 0 Then
            Select Case TypeNum
                Case 0 : Event_U1_Type = "一路过压"
                Case 1 : Event_U1_Type = "一路缺相"
                Case 2 : Event_U1_Type = "一路过频"
                Case 3 : Event_U1_Type = "一路欠频"
                Case 4 : Event_U1_Type = "一路欠压"
                Case 5 : Event_U1_Type = "发电机开机"
                Case 6 : Event_U1_Type = "一路相序错"
                Case 7 : Event_U1_Type = "一路电压正常"
            End Select
        Else
            Select Case TypeNum
                Case 0 : Event_U1_Type = "1# Over Volt"
                Case 1 : Event_U1_Type = "1# Miss Phase"
                Case 2 : Event_U1_Type = "1# Over Freq"
                Case 3 : Event_U1_Type = "1# Below Freq"
                Case 4 : Event_U1_Type = "1# Below Volt"
                Case 5 : Event_U1_Type = "Gens Start"
                Case 6 : Event_U1_Type = "1# reverse phase"
                Case 7 : Event_U1_Type = "1# Volt normal"
            End Select
        End If
    End Function

    ''' <summary>
    ''' Maps a code to source-2 status text in the selected language; codes outside 0 to 7 give an
    ''' empty string.
    ''' </summary>
    Public Function Event_U2_Type(ByVal TypeNum As Byte) As String
        Event_U2_Type = ""
        If InitValue(1) = 0 Then
            Select Case TypeNum
                Case 0 : Event_U2_Type = "二路过压"
                Case 1 : Event_U2_Type = "二路缺相"
                Case 2 : Event_U2_Type = "二路过频"
                Case 3 : Event_U2_Type = "二路欠频"
                Case 4 : Event_U2_Type = "二路欠压"
                Case 5 : Event_U2_Type = "负载过流"
                Case 6 : Event_U2_Type = "二路相序错"
                Case 7 : Event_U2_Type = "二路电压正常"
            End Select
        Else
            Select Case TypeNum
                Case 0 : Event_U2_Type = "2# Over Volt"
                Case 1 : Event_U2_Type = "2# Miss Phase"
                Case 2 : Event_U2_Type = "2# Over Freq"
                Case 3 : Event_U2_Type = "2# Below Freq"
                Case 4 : Event_U2_Type = "2# Below Volt"
                Case 5 : Event_U2_Type = "Over Current"
                Case 6 : Event_U2_Type = "2# reverse phase"
                Case 7 : Event_U2_Type = "2# Volt normal"
            End Select
        End If
    End Function


    ''' <summary>
    ''' Replaces the combo box items with the table that matches the language index.
    ''' </summary>
    Sub CboAddItems(ByVal cbo As ComboBox, ByVal Str_C() As String, ByVal Str_E() As String)
        cbo.Items.Clear()
        If InitValue(1) = 0 Then
            cbo.Items.AddRange(Str_C)
        Else
            cbo.Items.AddRange(Str_E)
        End If
    End Sub

    '用于SD卡读
    Public Function ReadWriteZiKu(ByVal Addr As Byte, ByVal FunNum As Byte, ByVal StartAddr As UInt64, ByVal DataLeng As UInt64, Optional ByVal ByteNum As String = "0") As Boolean
        ' Serial-only transfer in packets of up to 104 units of DataLeng, using 32-bit addresses.
        ' Function 9 sends a 10-byte request (address, function, 4-byte start, 2-byte length, CRC)
        ' and expects a 10-byte reply. Function 10 sends bytes parsed from the hex text in
        ' ByteNum, two characters per byte, so DataLeng and XP count characters and its address
        ' advances by XP/2. Only the reply CRC is checked; the reply bytes are not stored
        ' anywhere. TryNum is shared across packets.
        Dim Len1 As UInt16 = 0
        Dim Num, XP, iBytesOfOnePacket As UInt16
        Dim ReadFlag As Boolean
        Dim TryNum As Byte = 3
        Dim Data(0) As Byte

        XP = 0

        On Error GoTo ErrExit
        Com_Hold = True
        Do
            iBytesOfOnePacket = 104  '读写资料支持最大240个Byte，读写参数命令支持最大120Byte
            If DataLeng > iBytesOfOnePacket Then
                Len1 = iBytesOfOnePacket
            Else
                Len1 = DataLeng
            End If
            ' During a picture write, the bar moves 4 per packet and stops below 100.
            If ComCmd.WritePicture Then
                If FrmMain.ToolStripProgressBar1.Value < 96 Then
                    FrmMain.ToolStripProgressBar1.Value += 4
                End If
            End If

            Do
                ReadFlag = False
                If Com_Err Then GoTo ErrExit
                If FunNum = 9 Then

                    ReDim Data(9)
                    Data(0) = Addr
                    Data(1) = FunNum
                    Data(2) = StartAddr >> 24
                    Data(3) = (StartAddr >> 16) And &HFF
                    Data(4) = (StartAddr >> 8) And &HFF
                    Data(5) = StartAddr And &HFF
                    Data(6) = Len1 >> 8
                    Data(7) = Len1 And &HFF

                    CRCH = &HFF
                    CRCL = &HFF
                    For Num = 0 To 7
                        Calc_CRC(Data(Num))
                    Next
                    Data(8) = CRCL
                    Data(9) = CRCH
                ElseIf FunNum = 10 Then
                    ' The frame is 7 header bytes, Len1/2 data bytes and 2 CRC bytes. For example,
                    ' Len1 104 gives 52 data bytes and a 61-byte frame.
                    ReDim Data(7 + Len1 / 2 + 1)
                    Data(0) = Addr
                    Data(1) = FunNum
                    Data(2) = (StartAddr + (XP / 2)) >> 24
                    Data(3) = ((StartAddr + (XP / 2)) >> 16) And &HFF
                    Data(4) = ((StartAddr + (XP / 2)) >> 8) And &HFF
                    Data(5) = (StartAddr + (XP / 2)) And &HFF
                    Data(6) = Len1 / 2
                    If Len1 = 0 Then
                        Data(7) = "&h" & ByteNum.Substring(XP * 2, 2)
                    ElseIf Len1 / 2 >= 1 Then
                        For Num = 0 To (Len1 / 2) - 1
                            ' Each "&h" plus two characters is converted implicitly to a Byte, so
                            ' ByteNum must hold hex digit pairs.
                            Data(7 + Num) = "&h" & ByteNum.Substring(Num * 2 + XP, 2)
                        Next
                    End If
                    CRCH = &HFF
                    CRCL = &HFF
                    For Num = 0 To 6 + (Len1 / 2)
                        Calc_CRC(Data(Num))
                    Next
                    Data(7 + Len1 / 2) = CRCL
                    Data(8 + Len1 / 2) = CRCH
                End If


                COM.WriteTimeout = 1000
                COM.ReadTimeout = 1000
                COM.DiscardOutBuffer()
                COM.DiscardInBuffer()
                COM.Write(Data, 0, Data.Length)

                ' The reply buffer is 10 bytes for function 9 and Len1+9 for function 10; the wait
                ' loop needs exactly that many bytes queued.
                ReDim Data(9)
                If FunNum = 10 Then
                    ReDim Data(7 + Len1 + 1)
                End If
                Tmr_Rxd_Flag = False
                Tmr_Rxd.Interval = 1000
                Tmr_Rxd.Enabled = True
                Do Until Tmr_Rxd_Flag
                    If COM.BytesToRead = Data.Length Then Exit Do
                    Application.DoEvents()
                Loop
                Tmr_Rxd.Enabled = False
                COM.Read(Data, 0, Data.Length)
                COM.DiscardInBuffer()

                CRCH = &HFF
                CRCL = &HFF
                For Num = 0 To Data.Length - 3
                    Calc_CRC(Data(Num))
                    Application.DoEvents()
                Next

                ' A CRC mismatch resends the same packet; the third failure over the whole call
                ' exits with False.
                If (Data(Data.Length - 2) = CRCL) And (Data(Data.Length - 1) = CRCH) Then
                    ReadFlag = True
                End If
                If ReadFlag Then Exit Do
                TryNum -= 1
                If TryNum <= 0 Then GoTo ErrExit
            Loop
            If DataLeng > iBytesOfOnePacket Then
                XP += iBytesOfOnePacket
                DataLeng -= iBytesOfOnePacket
            Else
                ReadFlag = True
                Exit Do
            End If
        Loop
ErrExit:
        If Not ReadFlag Then
            ComData_Err = True
        Else
            ComData_Err = False
        End If
        Com_Hold = False
        Return ReadFlag
    End Function

    ''' <summary>
    ''' Appends msg to text files in the all-users application data folder. With exceptionFlag and
    ''' debugException, it writes Error.txt (created if missing) and, if Log.txt already exists,
    ''' Log.txt too. Otherwise, with debugFlag and debugLogFile, it appends to Log.txt only when
    ''' that file already exists, so ordinary logging stays off until the file is created. File
    ''' errors are swallowed.
    ''' </summary>
    Public Sub debugPrint(ByVal msg As String, Optional ByVal exceptionFlag As Boolean = False)
        Dim debug_temp_file As String = ""
        Dim debug_error_file As String = ""
        If exceptionFlag Or debugLogFile Then
            debug_temp_file = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & "\Log.txt"
            debug_error_file = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & "\Error.txt"
        End If

        If exceptionFlag And debugException Then
            Try

                ' A file over 512 KB is copied to its own name plus a yyyyMMddHHmmss stamp and
                ' ".txt", then emptied before the append.
                If IO.File.Exists(debug_error_file) AndAlso FileLen(debug_error_file) > 1024 * 512 Then
                    FileCopy(debug_error_file, debug_error_file & Format(Now, "yyyyMMddHHmmss") & ".txt")
                    IO.File.Create(debug_error_file).Dispose()
                End If
                IO.File.AppendAllText(debug_error_file, msg & vbNewLine)

                If IO.File.Exists(debug_temp_file) Then
                    If FileLen(debug_temp_file) > 1024 * 512 Then
                        FileCopy(debug_temp_file, debug_temp_file & Format(Now, "yyyyMMddHHmmss") & ".txt")
                        IO.File.Create(debug_temp_file).Dispose()
                    End If
                    IO.File.AppendAllText(debug_temp_file, msg & vbNewLine)
                End If
            Catch ex As Exception
            End Try

        ElseIf debugFlag Then
            If debugLogFile Then

                Try
                    If IO.File.Exists(debug_temp_file) Then
                        If FileLen(debug_temp_file) > 1024 * 512 Then
                            FileCopy(debug_temp_file, debug_temp_file & Format(Now, "yyyyMMddHHmmss") & ".txt")
                            IO.File.Create(debug_temp_file).Dispose()
                        End If
                        IO.File.AppendAllText(debug_temp_file, msg & vbNewLine)
                    End If
                Catch ex As Exception
                End Try


            End If

        End If
    End Sub
    ''' <summary>
    ''' Each byte becomes two uppercase hex digits preceded by a space, so {&amp;H01, &amp;HAB}
    ''' gives " 01 AB"; Nothing or an empty array gives "".
    ''' </summary>
    Public Function ByteArray2HexString(ByVal data() As Byte) As String
        Dim str As String = ""
        Dim t As String = ""
        If data IsNot Nothing AndAlso data.Length > 0 Then
            For Each item As Byte In data
                t = Hex(item)
                If t.Length = 1 Then t = "0" & t
                str = str + " " + t
            Next
        End If
        Return str
    End Function
End Module
