''' <summary>
''' Drives all serial traffic with a controller through a step counter, WorkNum, which HAT560_Main
''' advances by one on each call. Successive calls first poll identity and live values, then service
''' any pending request flags held in ComCmd. The steps fill shared arrays (ModInfo, RealTimeData,
''' BitData, ModConfig, IndataConfig, JZSJData) that the rest of the program reads.
''' MonitorContrName, set while polling, decides which register layout later steps use. In most
''' steps a failed exchange sets WorkNum to 0, so the next call reopens the port and clears pending
''' flags. Works sets the port parameters and enables TmrMain, and ReadConfig and WriteConfig do the
''' bulk configuration transfer for steps 5 and 6.
''' </summary>
Module MainF

    ''' <summary>
    ''' Runs one step per call. WorkNum is incremented first, so a 0 left by a failure becomes 1 and
    ''' the port is reopened. Case Else turns 12 into 1, which the next call raises to 2, so the
    ''' normal cycle runs steps 2 to 11 and repeats step 1 only after a failure.
    ''' </summary>
    Public Sub HAT560_Main()
        Dim i As Integer = 0
        WorkNum = WorkNum + 1

        ' A pending calibration write overrides the counter and jumps straight to step 10, ahead
        ' of polling and every other request.
        If (ComCmd.WriteJZData > 0) Then
            WorkNum = 10 '先写校准数据
        End If

        Select Case WorkNum
            Case 1
                ' Clears every pending request when the link is set up, but sets RModeConfig to
                ' True so that step 3 reads the module configuration on the first pass.
                ComCmd.RConfig = False
                ComCmd.WConfig = False
                ComCmd.RData = 0
                ComCmd.RModeConfig = True
                ComCmd.WriteJZData = 0
                ComCmd.RemoteControl = 0
                ComCmd.WritePicture = False

                ' When Com_Err is set, or opening fails, WorkNum returns to 0, so each following
                ' call retries this step until the port opens.
                If Com_Err = False Then
                    '打开PC端串口
                    If OpenCom() = False Then
                        WorkNum = 0
                        Exit Select
                    End If
                Else
                    WorkNum = 0
                End If
                FrmMain.ToolStripProgressBar1.Visible = False
            Case 2
                '读实时数据
                If ReadWriteData(ModAddr, &HB, &H0, HAT560_Fun11.总数, 0) = False Then
                    WorkNum = 0
                    MonitorContrName = "XXX"
                Else
                    If Return_FunNum = &H8B01 Then
                        If ReadWriteData(ModAddr, &H3, Monitor.控制器型号, 1, 0) = False Then
                            WorkNum = 0
                            MonitorContrName = "XXX"
                            Exit Select
                        Else
                            ' Any model word other than the two known values leaves the name
                            ' "XXX". In that case the ReDim below is skipped and step 9 does
                            ' nothing.
                            If InData(0) = ContrType.HAT520_Ushort Then
                                MonitorContrName = "HAT520"
                            ElseIf InData(0) = ContrType.HAT530_Ushort Then
                                MonitorContrName = "HAT530"
                            Else
                                MonitorContrName = "XXX"
                            End If

                            ' ModConfig is resized only when its length disagrees with the
                            ' detected model's layout, so repeated polls keep existing values; for
                            ' HAT520/HAT530 the length is Config_Count.
                            If ModConfig.Length <> Config_Count And MonitorContrName <> "XXX" Then
                                ReDim ModConfig(Config_Count - 1)
                            End If
                        End If
                    Else
                        ' ModInfo is rebuilt on every poll from the first HAT560_Fun11.总数 words of
                        ' InData, so index 0 is the model and index 1 the version, following the
                        ' enum order.
                        ReDim ModInfo(HAT560_Fun11.总数 - 1)
                        For i = 0 To HAT560_Fun11.总数 - 1
                            ModInfo(i) = InData(i)
                        Next
                        If ModInfo(HAT560_Fun11.控制器型号) = ContrType.HAT560_Ushort Then
                            MonitorContrName = "HAT560"
                            ' HAT560Version later decides which HAT560_Config2 entries WriteConfig
                            ' sends.
                            HAT560Version = ModInfo(HAT560_Fun11.控制器版本号)
                        Else
                            MonitorContrName = "XXX"
                        End If
                        ' HAT560_Config1 has 51 members and HAT560_Config2 has 7, so a HAT560
                        ' needs 58 ModConfig entries (indices 0 to 57).
                        If ModConfig.Length <> HAT560_Config1.总数 + HAT560_Config2.总数 And MonitorContrName <> "XXX" Then
                            ReDim ModConfig(HAT560_Config1.总数 + HAT560_Config2.总数 - 1)
                        End If
                    End If

                    If MonitorContrName = "HAT560" Then
                        ' Reads the 20 HAT560_Jiankong words starting at JianKongAddr into
                        ' RealTimeData; the status bits are read only if this succeeds.
                        If ReadWriteData(ModAddr, &H3, JianKongAddr, HAT560_Jiankong.总数, 0) = False Then
                            WorkNum = 0
                        Else
                            ReDim RealTimeData(HAT560_Jiankong.总数 - 1)
                            For i = 0 To HAT560_Jiankong.总数 - 1
                                RealTimeData(i) = InData(i)
                            Next

                            ' Uses function &H1 for &H30 (48) items, which is three 16-bit words
                            ' and matches the three 16-member enums JianKong1 to JianKong3.
                            ' BitData keeps one word per HAT560_JianKongBit member.
                            If ReadWriteData(ModAddr, &H1, &H0, &H30, 0) = False Then
                                WorkNum = 0
                            Else
                                ReDim BitData(HAT560_JianKongBit.总数 - 1)
                                For i = 0 To HAT560_JianKongBit.总数 - 1
                                    ' Swaps the two bytes of each word: InData(i) = &H1234 becomes
                                    ' (&H34 << 8) + &H12 = &H3412.
                                    BitData(i) = ((InData(i) And &HFF) << 8) + ((InData(i) >> 8) And &HFF)
                                Next
                            End If
                        End If
                    Else
                        ' HAT520, HAT530 and an unrecognised model read the Monitor block from
                        ' Addr_Monitor instead, so the length and layout of RealTimeData depend on
                        ' MonitorContrName.
                        If ReadWriteData(ModAddr, &H3, Addr_Monitor, Monitor.总数, 0) = False Then
                            WorkNum = 0
                        Else
                            ReDim RealTimeData(Monitor.总数 - 1)
                            For i = 0 To Monitor.总数 - 1
                                RealTimeData(i) = InData(i)
                            Next
                        End If
                    End If
                End If
            Case 3
                '读模块配置
                If ComCmd.RModeConfig = False Then
                    Exit Select
                Else
                    If ReadModConfig(False, False) = False Then
                        WorkNum = 0
                    Else
                        ' Array.Copy needs InData to hold at least ModConfig.Length values, and
                        ' ModConfig must already be sized for the model by step 2.
                        Array.Copy(InData, ModConfig, ModConfig.Length)
                    End If
                End If
                FrmMain.ToolStripProgressBar1.Visible = False
                ' Cleared even after a failure. With WorkNum at 0, step 1 sets the flag True again
                ' on reconnect, so the read is repeated after reconnecting.
                ComCmd.RModeConfig = False
            Case 4
                '发送遥控命令
                If ComCmd.RemoteControl Then
                    ' Levels 0 and 3 first show InPW, which may change OperatePower. Only levels
                    ' 1, 2, 4 and 5 may send, and a refused command is still cleared at the end of
                    ' the step.
                    If OperatePower = 0 Or OperatePower = 3 Then
                        InPW.ShowDialog()
                    End If
                    If OperatePower = 1 Or OperatePower = 2 Or OperatePower = 4 Or OperatePower = 5 Then
                        ' While RemoteContorlFlag is 0 the value written is 0, otherwise &HFF00.
                        ' After each processed command the flag is set to 1, so later commands
                        ' send &HFF00 until it is set back to 0.
                        If RemoteContorlFlag = 0 Then '点动
                            If ReadWriteData(ModAddr, &H5, ComCmd.RemoteControl - 1, 0, 0) = False Then
                                ' On failure the command is left set, but step 1 clears
                                ' RemoteControl on reconnect, so it is not resent.
                                WorkNum = 0
                                Exit Select
                            End If
                        Else
                            If ReadWriteData(ModAddr, &H5, ComCmd.RemoteControl - 1, &HFF00, 0) = False Then
                                WorkNum = 0
                                Exit Select
                            End If
                        End If
                    End If
                    RemoteContorlFlag = 1
                    ComCmd.RemoteControl = 0
                End If
            Case 5
                '读模块初值
                If ComCmd.RConfig = False Then
                    Exit Select
                End If
                ' Deferred while a module-configuration read from step 3 is still pending; RConfig
                ' stays set and is retried on the next cycle.
                If ComCmd.RModeConfig = True Then
                    Exit Select
                End If
                ' When the connected model differs from InitValue(0), the name is stored and
                ' ModelInit(-1) is called with NOTWriteData held True for the whole call.
                If InitValue(0) <> MonitorContrName Then
                    NOTWriteData = True
                    InitValue(0) = MonitorContrName
                    FrmMain.ModelInit(-1)
                    NOTWriteData = False
                End If

                If ReadConfig() Then
                    FrmMain.ToolStripProgressBar1.Value = 100
                    FrmMain.ToolStripProgressBar1.Visible = False
                    FrmMain.ToolStripProgressBar1.Value = 0
                    ' IndataConfig receives the values just read; WriteConfig later compares
                    ' ModConfig against it index by index and writes only the entries that differ.
                    Array.Copy(InData, IndataConfig, IndataConfig.Length)
                    ReadWriteFlag = True
                    fr.Enabled = False
                    fr.Visible = False
                    fr.Visible = True
                    fr.Enabled = True
                    ' InitValue(1) = 1 selects the English text and any other value the Chinese
                    ' text; step 6 uses the same rule for Button1.
                    FrmMain.ToolStripLabel4.Text = IIf(InitValue(1) = 1, "Config File:", "配置文件：")
                    FrmMain.ToolStripLabel4.Visible = True
                    FrmMain.ToolStripTextBox4.Text = InitValue(0)
                    FrmMain.ToolStripTextBox4.Visible = True
                    MsgBox(Info(ParaSet.info_Text.读取配置完成), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
                Else
                    MsgBox(Info(ParaSet.info_Text.读取数据失败), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
                End If
                ' Cleared whether or not the read succeeded, so a failed read is not retried
                ' automatically.
                ComCmd.RConfig = False
            Case 6
                '写模块配置
                If ComCmd.WConfig = False Then
                    Exit Select
                End If

                ' Levels 0 and 3 are prompted. Only 1, 2, 4 and 5 may write, and any other level
                ' gets the no-permission message.
                If OperatePower = 0 Or OperatePower = 3 Then
                    InPW.ShowDialog()
                End If
                If OperatePower = 1 Or OperatePower = 2 Or OperatePower = 4 Or OperatePower = 5 Then
                    FrmMain.ToolStripProgressBar1.Value = 0
                    FrmMain.ToolStripProgressBar1.Visible = True
                    FrmMain.Button1.Text = IIf(InitValue(1) = 1, "Cancel", "取消")
                    FrmMain.Button1.Visible = True

                    ' Rereads the module configuration into ModConfig just before writing, so
                    ' WriteConfig compares against what the controller holds now.
                    If ReadModConfig(False, True) = False Then
                        WorkNum = 0
                        Exit Select
                    Else
                        Array.Copy(InData, ModConfig, ModConfig.Length)
                    End If

                    ' ReadWriteFlag is False during a write and True after a successful read in
                    ' step 5.
                    ReadWriteFlag = False
                    fr.Enabled = False
                    fr.Enabled = True
                    If WriteConfig() Then
                        MsgBox(Info(ParaSet.info_Text.模块配置写入完成), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
                    Else
                        MsgBox(Info(ParaSet.info_Text.写入数据失败), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
                        FrmMain.Button1.Visible = False
                        FrmMain.ToolStripProgressBar1.Value = 0
                        FrmMain.ToolStripProgressBar1.Visible = False
                    End If
                Else
                    MsgBox(Info(ParaSet.info_Text.密码错误或无权操作), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
                    FrmMain.ToolStripProgressBar1.Visible = False
                    FrmMain.Button1.Visible = False
                    FrmMain.ToolStripProgressBar1.Value = 0
                    FrmMain.ToolStripProgressBar1.Visible = False
                End If
                ' WriteConfig aborts while CancelFlag is 0; setting it to 1 here lets the next
                ' write proceed. If the reread above fails, Exit Select skips both lines and step
                ' 1 clears WConfig on reconnect.
                CancelFlag = 1
                ComCmd.WConfig = False
            Case 7
                '读历史记录
                If ComCmd.ReadEventLog Then
                    ' The result only picks the message. WorkNum is left unchanged on failure, so
                    ' polling continues without a reconnect.
                    If ReadEventlog() Then
                        MsgBox(Info(ParaSet.info_Text.读历史记录成功))
                    Else
                        MsgBox(Info(ParaSet.info_Text.读历史记录失败))
                    End If
                    FrmMain.ToolStripProgressBar1.Visible = False
                    FrmMain.ToolStripProgressBar1.Value = 0
                    ComCmd.ReadEventLog = False
                End If
            Case 8
                '清历史记录
                If ComCmd.ClrEventLog Then
                    ' Clearing history allows more levels than a configuration write: only 0 is
                    ' prompted, and levels 1 to 5, including 3, may proceed.
                    If OperatePower = 0 Then
                        InPW.ShowDialog()
                    End If
                    If OperatePower = 1 Or OperatePower = 2 Or OperatePower = 3 Or OperatePower = 4 Or OperatePower = 5 Then
                        ' A failed clear only shows a message and does not reset WorkNum.
                        If ReadWriteData(ModAddr, &HC, &HFF, &H0, 8) = False Then
                            MsgBox(Info(ParaSet.info_Text.清除历史记录失败), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
                        Else
                            MsgBox(Info(ParaSet.info_Text.清除历史记录成功), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
                            ' The grid is emptied only when fr equals Frm_Event and the grid holds
                            ' two or more rows.
                            If fr.Equals(Frm_Event) Then
                                If Frm_Event.DataGridView1.RowCount >= 2 Then
                                    Frm_Event.DataGridView1.Rows.Clear()
                                    Frm_Event.DataGridView1.Refresh()
                                End If
                            End If
                        End If
                    End If
                    ComCmd.ClrEventLog = False
                End If
            Case 9
                '读校准数据
                If ComCmd.ReadJZData Then
                    ' Skipped until step 2 has identified a model.
                    If MonitorContrName = "XXX" Then
                        Exit Select
                    End If
                    If MonitorContrName = "HAT560" Then
                        ' A HAT560 reads its 20-word HAT560_Adjust block from address 128 into
                        ' ZJDataTime, then the 15 CompanyJZ words from CompanyJZAddr + &H14, that
                        ' is 51 + 20 = 71.
                        If ReadWriteData(ModAddr, &H3, HAT560_Adjust_Addr, HAT560_Adjust.总数, 0) = False Then
                            WorkNum = 0
                        Else
                            ReDim ZJDataTime(HAT560_Adjust.总数 - 1)
                            For i = 0 To HAT560_Adjust.总数 - 1
                                ZJDataTime(i) = InData(i)
                            Next

                            If ReadWriteData(ModAddr, &H3, CompanyJZAddr + &H14, CompanyJZ.总数, 0) = False Then
                                WorkNum = 0
                            Else
                                For i = 0 To CompanyJZ.总数 - 1
                                    ' JZSJData is not resized here, so it must already hold at
                                    ' least CompanyJZ.总数 (15) entries, or Adjust_XS.总数 entries for
                                    ' the other models.
                                    JZSJData(i) = InData(i)
                                Next
                            End If
                        End If
                    Else
                        If ReadWriteData(ModAddr, &H3, Addr_Adjust, Adjust_XS.总数, 0) = False Then
                            WorkNum = 0
                        Else
                            For i = 0 To Adjust_XS.总数 - 1
                                JZSJData(i) = InData(i)
                            Next
                        End If
                    End If
                End If
            Case 10
                '写校准数据
                If ComCmd.WriteJZData Then
                    ' Calibration uses a different permission set from configuration writes:
                    ' levels 0 and 2 are prompted, and 1, 3, 4 and 5 may write.
                    If OperatePower = 0 Or OperatePower = 2 Then
                        InPW.ShowDialog()
                    End If
                    If OperatePower = 1 Or OperatePower = 3 Or OperatePower = 4 Or OperatePower = 5 Then
                        ' Writes each JZDataBuf entry to its own register with function &H6.
                        ' Entries equal to 65535 are skipped, so that value marks registers left
                        ' unchanged.
                        For i = 0 To JZDataBuf.Length() - 1
                            If JZDataBuf(i) <> 65535 Then
                                ' WriteJZData packs the module address in its high 16 bits and the
                                ' first register in its low 16 bits. For example, &H10033 sends
                                ' JZDataBuf(0) to module 1, register &H33, and JZDataBuf(2) to
                                ' register &H35.
                                If ReadWriteData(ComCmd.WriteJZData >> 16, &H6, (ComCmd.WriteJZData And &HFFFFL) + i, JZDataBuf(i), 0) = False Then
                                    ' The first failure stops the loop and drops the whole
                                    ' request; entries written before it stay written.
                                    WorkNum = 0
                                    ComCmd.WriteJZData = 0
                                    ControlTypeFlag = False
                                    Exit Select
                                End If
                            End If
                        Next
                    End If
                    ' Also cleared when permission is refused, so the request is dropped rather
                    ' than retried.
                    ComCmd.WriteJZData = 0
                    ControlTypeFlag = False
                End If
            Case 11
                '写图片
                If ComCmd.WritePicture = False Then
                    Exit Select
                End If

                If OperatePower = 0 Or OperatePower = 2 Then
                    InPW.ShowDialog()
                End If
                ' Levels 0 and 2 are prompted; 1, 3, 4 and 5 may upload. The upload is four
                ' ReadWriteZiKu calls at AddrPic: mode 9 with 0, mode 9 with 1, mode 10 with the
                ' image text, and mode 9 with 2. A failure stops the sequence.
                If OperatePower = 1 Or OperatePower = 3 Or OperatePower = 4 Or OperatePower = 5 Then
                    FrmMain.ToolStripProgressBar1.Visible = True
                    FrmMain.ToolStripProgressBar1.Value = 3
                    If ReadWriteZiKu(0, 9, AddrPic, 0, "0") = False Then
                        WorkNum = 0
                        FrmMain.ToolStripProgressBar1.Visible = False
                        MsgBox(Info(ParaSet.info_Text.写入数据失败), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
                        ' Exit Sub leaves WritePicture set, but WorkNum is 0, so step 1 clears the
                        ' flag on the next call.
                        Exit Sub
                    End If

                    FrmMain.ToolStripProgressBar1.Value = 5
                    If ReadWriteZiKu(0, 9, AddrPic, 1, "0") = False Then
                        WorkNum = 0
                        FrmMain.ToolStripProgressBar1.Visible = False
                        MsgBox(Info(ParaSet.info_Text.写入数据失败), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
                        Exit Sub
                    End If

                    FrmMain.ToolStripProgressBar1.Value = 15
                    Dim StrPic As String = ""
                    ' Encodes PicData row by row, with dimension 0 as the outer loop. Right keeps
                    ' the last two characters of the zero-padded hex text, so 10 gives Hex "A" and
                    ' then "0A", and Len(StrPic) is twice the element count.
                    For i = 0 To PicData.GetLength(0) - 1
                        For j As Integer = 0 To PicData.GetLength(1) - 1
                            StrPic = StrPic + Right("0" + Hex(PicData(i, j)), 2)
                        Next
                    Next

                    If ReadWriteZiKu(0, 10, AddrPic, Len(StrPic), StrPic) = False Then
                        WorkNum = 0
                        FrmMain.ToolStripProgressBar1.Visible = False
                        MsgBox(Info(ParaSet.info_Text.写入数据失败), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
                        Exit Sub
                    End If

                    FrmMain.ToolStripProgressBar1.Value = 98
                    If ReadWriteZiKu(0, 9, AddrPic, 2, "0") = False Then
                        WorkNum = 0
                        ' A failure of this final call resets WorkNum without showing a message.
                        Exit Sub
                    End If
                    FrmMain.ToolStripProgressBar1.Value = 100
                    FrmMain.ToolStripProgressBar1.Visible = False
                    MsgBox(Info(ParaSet.info_Text.模块配置写入完成), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
                End If
                ComCmd.WritePicture = False
            Case Else
                ' Reached from 12 after step 11, or from any other unmatched value. Setting 1 here
                ' makes the next call run step 2, not step 1.
                WorkNum = 1
        End Select
    End Sub

    ''' <summary>
    ''' Loads saved settings with ReadInitValue, then sets 9600 baud, 8 data bits and one stop bit
    ''' on COM before enabling TmrMain. Parity and the port name are not set here.
    ''' </summary>
    Public Sub Works()
        ReadInitValue()

        COM.BaudRate = 9600
        COM.DataBits = 8
        COM.StopBits = IO.Ports.StopBits.One
        FrmMain.TmrMain.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns False at once while COM_Hold is set, because Exit Function returns the default
    ''' value. Otherwise it clears ReadWriteFlag, reads the full configuration through
    ''' ReadModConfig(True, False), and shows its own error box on failure.
    ''' </summary>
    Public Function ReadConfig() As Boolean
        Dim success As Boolean = False
        If COM_Hold Then Exit Function
        ReadWriteFlag = False
        If ReadModConfig(True, False) = False Then
            MsgBox(Info(ParaSet.info_Text.读取数据失败), MsgBoxStyle.Critical)
        Else
            success = True
        End If
        Return success
    End Function

    ''' <summary>
    ''' Sends, one register at a time, each entry where the controller's copy ModConfig differs from
    ''' the edited copy IndataConfig, mapping the index to a register address for the detected
    ''' model. Success is judged by the progress bar, which reads 100 only when the loop reached the
    ''' last index, so a cancel or an abandoned retry returns False.
    ''' </summary>
    Public Function WriteConfig() As Boolean
        Dim i As Integer = 0
        Dim ConfigAddr As UInt16 = 0
        Dim AddOk As Boolean = False
        Dim Ack As Boolean = False
        If COM_Hold Then Exit Function
        ' ModConfig must be at least as long as IndataConfig, since both are indexed by i.
        For i = 0 To IndataConfig.GetLongLength(0) - 1
            If ModConfig(i) <> IndataConfig(i) And CancelFlag <> 0 Then
                If MonitorContrName = "HAT560" Then
                    ' On a HAT560, indices 0 to 50 map to HAT560_WConfig_Addr1 + i (0 to 50), and
                    ' indices 51 to 57 map to HAT560_WConfig_Addr2 + i − 51 (66 to 72).
                    If i < HAT560_Config1.总数 Then
                        ConfigAddr = HAT560_WConfig_Addr1 + i
                    End If
                    If i >= (HAT560_Config1.总数) And i < (HAT560_Config1.总数 + HAT560_Config2.总数) Then
                        ' Controllers reporting a version below &H220 do not receive indices 54 to
                        ' 57, which is HAT560_Config2 from 保留 onward. The progress bar is still
                        ' advanced before the skip.
                        If (HAT560Version < &H220 And i >= (HAT560_Config1.总数 + 3)) Then
                            FrmMain.ToolStripProgressBar1.Value = 70 + i * 30 \ (IndataConfig.GetLongLength(0) - 1)
                            Continue For
                        End If

                        ConfigAddr = HAT560_WConfig_Addr2 + i - HAT560_Config1.总数
                    End If
                Else
                    ' Other models split the index range by the PY_ offsets into the Addr_Timers,
                    ' Addr_System, Addr_Output and Addr_Module blocks; each address is the block
                    ' base plus the offset within that block.
                    If i < PY_System Then
                        ConfigAddr = Addr_Timers + i
                    End If
                    If i >= PY_System And i < PY_Input Then
                        ConfigAddr = Addr_System + i - PY_System
                    End If
                    If i >= PY_Output And i < PY_Module Then
                        ConfigAddr = Addr_Output + i - PY_Output
                    End If
                    If i >= PY_Module And i < Config_Count Then
                        ConfigAddr = Addr_Module + i - PY_Module
                    End If
                End If

                If AddOk = False Then
                    ' Writes with function 6 to module address 0. On failure the user chooses:
                    ' Retry decrements i so Next returns to the same index, and Cancel leaves the
                    ' loop with progress below 100.
                    If ReadWriteData(0, 6, ConfigAddr, IndataConfig(i), 0) = False Then
                        If MsgBox(Info(ParaSet.info_Text.写入数据失败), MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation) = MsgBoxResult.Retry Then
                            i = i - 1
                        Else
                            Exit For
                        End If
                    End If
                End If

            ElseIf CancelFlag = 0 Then
                ' Reached when CancelFlag is 0. Hides the progress bar and the button, then
                ' returns False without writing anything further.
                Ack = False
                FrmMain.ToolStripProgressBar1.Visible = False
                FrmMain.Button1.Visible = False
                Exit Function
            End If
            ' Maps progress onto 70 to 100. With 58 entries, i = 28 gives 70 + 840 \ 57 = 70 + 14
            ' = 84, and i = 57 gives exactly 100.
            FrmMain.ToolStripProgressBar1.Value = 70 + i * 30 \ (IndataConfig.GetLongLength(0) - 1)
        Next

        If FrmMain.ToolStripProgressBar1.Value = 100 Then
            Ack = True
            FrmMain.ToolStripProgressBar1.Visible = False
            FrmMain.Button1.Visible = False
        End If

        Return Ack
    End Function

End Module

''' <summary>
''' Holds register layouts as enums, where member order is register order and the closing 总数 member,
''' counted from 0, equals the number of entries. It also holds the HAT560 base addresses that the
''' polling steps combine with those layouts.
''' </summary>
Module Mod_ComProtocol

    ''' <summary>
    ''' 15 entries read in step 9 from CompanyJZAddr + &amp;H14 into JZSJData; index i comes from
    ''' register base + i.
    ''' </summary>
    Enum CompanyJZ
        UA1系数
        UB1系数
        UC1系数
        UA2系数
        UB2系数
        UC2系数
        保留1
        保留2
        保留3
        UAB1系数
        UBC1系数
        UCA1系数
        UAB2系数
        UBC2系数
        UCA2系数
        总数
    End Enum

    ''' <summary>
    ''' Start address of the HAT560 real-time block read in step 2.
    ''' </summary>
    Public JianKongAddr As UInt16 = 0

    ''' <summary>
    ''' 51 entries, written from HAT560_WConfig_Addr1 by WriteConfig. Each member value is also a
    ''' position in ModConfig and IndataConfig.
    ''' </summary>
    Enum HAT560_Config1
        一路电压正常延时时间
        一路电压异常延时时间
        二路电压正常延时时间
        二路电压异常延时时间
        合闸延时
        分闸延时
        开关转换间隔
        过转换延时
        再扣合闸延时
        再扣分闸延时
        油机开机延时时间
        油机停止延时时间
        循环运行时间
        循环停机时间
        发电机故障鉴别时间
        额定电压
        电压过高阈值
        电压过高返回阈值
        电压过低阈值
        电压过低返回阈值
        过频阈值
        过频返回阈值
        欠频阈值
        欠频返回阈值
        保留2
        保留3
        保留4
        保留5
        模块地址
        口令
        系统类型设置
        分断位设置
        接线输入设置
        切换优先级设置
        输出口1设置
        输出口2设置
        输出口3设置
        输出口4设置
        输出口5设置
        可编程输入口1设置
        可编程输入口2设置
        可编程输入口3设置
        可编程输入口4设置
        保留6
        保留7
        保留8
        保留9
        保留10
        保留11
        保留12
        保留13
        总数
    End Enum

    ''' <summary>
    ''' 7 entries that follow HAT560_Config1 in ModConfig and are written from HAT560_WConfig_Addr2.
    ''' Entries from 保留 onward go only to controllers reporting version &amp;H220 or later.
    ''' </summary>
    Enum HAT560_Config2
        语言设置
        功能设置
        手动自动
        保留
        电压互感器使能
        电压互感器初级电压
        电压互感器次级电压
        总数
    End Enum

    ''' <summary>
    ''' Base addresses for the HAT560: WriteConfig uses WConfig_Addr1 and WConfig_Addr2, and step 9
    ''' uses Adjust_Addr and CompanyJZAddr.
    ''' </summary>
    Public HAT560_RConfig_InitAddr As UInt16 = 20
    Public HAT560_WConfig_Addr1 As UInt16 = 0
    Public HAT560_WConfig_Addr2 As UInt16 = 66
    Public HAT560_Adjust_Addr As UInt16 = 128
    Public CompanyJZAddr As UInt16 = 51

    Enum HAT560_Fun05
        遥控一路合闸
        遥控一路分闸
        遥控二路合闸
        遥控二路分闸
        自动手动模式
        一路主用状态
        二路主用状态
        报警复位
        遥控油机开机
        遥控油机停机
        总数
    End Enum


    ''' <summary>
    ''' 6 words read with function &amp;HB in step 2; only 控制器型号 and 控制器版本号 are used there.
    ''' </summary>
    Enum HAT560_Fun11
        控制器型号
        控制器版本号
        保留1
        保留2
        出厂年限
        出厂月日
        总数
    End Enum

    Enum HAT560_AddrAny
        时钟年
        时钟月
        时钟日
        时钟时
        时钟分
        时钟秒
        时钟星期
        总数
    End Enum

    ''' <summary>
    ''' 20 words read from HAT560_Adjust_Addr into ZJDataTime in step 9.
    ''' </summary>
    Enum HAT560_Adjust
        时钟年
        时钟月
        时钟日
        时钟时
        时钟分
        时钟秒
        时钟星期
        定时试机时钟年
        定时试机时钟月
        定时试机时钟日
        定时试机时钟时
        定时试机时钟分
        定时试机时钟秒
        定时试机时钟星期
        定时试机循环周期
        定时试机持续时间
        定时试机持续剩余时间
        定时试机带载
        保留1
        保留2
        总数
    End Enum

    ''' <summary>
    ''' JianKong1, JianKong2 and JianKong3 each have 16 members, the bit count of one BitData word.
    ''' </summary>
    Enum JianKong1
        一路开关状态
        一路电压正常
        二路开关状态
        二路电压正常
        自动或者手动模式
        一路切换优先
        二路切换优先
        发电机开机输出状态
        严重故障
        一路开关报警
        二路开关报警
        一路合闸失败
        二路合闸失败
        一路分闸失败
        二路分闸失败
        开关转换失败
        总数
    End Enum

    Enum JianKong2
        一般警告
        一路电压过高
        一路电压过低
        一路缺相
        二路电压过高
        二路电压过低
        二路缺相
        保留1
        一路过频
        一路欠频
        二路过频
        二路欠频
        公共报警
        延时报警输出
        可编程输入口1状态
        一路电压异常
        总数
    End Enum

    Enum JianKong3
        二路电压异常
        一路发电机开机
        二路发电机开机
        一路逆相序
        二路逆相序
        可编程口1输出
        可编程口2输出
        保留1
        保留2
        可编程输入口2状态
        可编程输入口3状态
        可编程输入口4状态
        可编程输出口3状态
        可编程输出口4状态
        可编程输出口5状态
        远程开机输入
        总数
    End Enum

    ''' <summary>
    ''' Its 3 members repeat the first names of JianKong1, JianKong2 and JianKong3, and BitData is
    ''' sized by its count.
    ''' </summary>
    Enum HAT560_JianKongBit
        一路开关状态
        一般警告
        二路电压异常
        总数
    End Enum

    ''' <summary>
    ''' 20 words read into RealTimeData for a HAT560 in step 2; the 保留 entries keep later members at
    ''' their register offsets.
    ''' </summary>
    Enum HAT560_Jiankong
        一路电压UAB
        一路电压UBC
        一路电压UCA
        二路电压UAB
        二路电压UBC
        二路电压UCA
        一路电压UA
        一路电压UB
        一路电压UC
        二路电压UA
        二路电压UB
        二路电压UC
        保留1
        保留2
        保留3
        一路频率
        二路频率
        保留4
        保留5
        保留6
        总数
    End Enum

End Module
