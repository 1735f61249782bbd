''' <summary>
''' Fills the module-level tables the program reads by index: setting names in GetName, default
''' setting values in InitConfig, and status and alarm names in GetActionName. Each device family
''' has a name routine and a defaults routine that share one slot layout, so slot i of the names
''' labels slot i of the defaults. The 560 pair uses literal indices plus HAT560_PY1, and the 520
''' pair uses the PY_System, PY_Output and PY_Module offsets. Every routine re-creates its array, so
''' whichever family ran last owns it. The name routines read InitValue(1) when called, so they must
''' run again after it changes.
''' </summary>
Module Initial_Value
    ''' <summary>
    ''' HAT560 setting names, one per InitConfig slot filled by IndataConfig_Init; index i here
    ''' names value i there.
    ''' </summary>
    Public Sub Fun_Name_init()

        ' LanIndex only holds the base of the last group of seven names and is assigned before its
        ' first use.
        Dim LanIndex As Integer
        ' 58 entries, 0 to 57. ReDim without Preserve drops any table built earlier, including a
        ' HAT520 one.
        ReDim GetName(HAT560_PY2 - 1)

        ' InitValue(1) is text compared with a number, so it must hold a numeric string; a
        ' non-numeric one throws InvalidCastException.
        If InitValue(1) = 0 Then

            ' Indices 0 to 50 are literal, so HAT560_PY1 must be above 50 or the later group
            ' overwrites some of these names. Both language branches fill the same indices, so a
            ' setting keeps its slot whichever language is chosen.
            GetName(0) = "一路电压正常延时时间(秒)"
            GetName(1) = "一路电压异常延时时间(秒)"
            GetName(2) = "二路电压正常延时时间(秒)"
            GetName(3) = "二路电压异常延时时间(秒)"
            GetName(4) = "合闸延时(秒)"
            GetName(5) = "分闸延时(秒)"
            ' Reserved names still take slots; dropping one would move every later name off the
            ' default stored at its index in InitConfig.
            GetName(6) = "开关转换间隔(秒)"
            GetName(7) = "过转换延时(秒)"
            GetName(8) = "再扣合闸延时(秒)"
            GetName(9) = "再扣分闸延时(秒)"
            GetName(10) = "油机开机延时时间(秒)"
            GetName(11) = "油机停止延时时间(秒)"
            GetName(12) = "循环运行时间(分)"
            GetName(13) = "循环停机时间(分)"
            GetName(14) = "发电机故障鉴别时间(秒)"
            GetName(15) = "额定电压"
            GetName(16) = "电压过高阈值(%)"
            GetName(17) = "电压过高返回值(%)"
            GetName(18) = "电压过低阈值(%)"
            GetName(19) = "电压过低返回值(%)"
            GetName(20) = "过频阈值(%)"
            GetName(21) = "过频返回值(%)"
            GetName(22) = "欠频阈值(%)"
            GetName(23) = "欠频返回值(%)"
            GetName(24) = "保留2"
            GetName(25) = "保留3"
            GetName(26) = "保留4"
            GetName(27) = "保留5"
            GetName(28) = "模块地址"
            GetName(29) = "口令设置"
            GetName(30) = "系统类型设置"
            GetName(31) = "分断位设置"
            GetName(32) = "接线输入设置"
            GetName(33) = "切换优先级设置"
            GetName(34) = "输出口1设置"
            GetName(35) = "输出口2设置"
            GetName(36) = "输出口3设置"
            GetName(37) = "输出口4设置"
            GetName(38) = "输出口5设置"
            GetName(39) = "可编程输入口1设置"
            GetName(40) = "可编程输入口2设置"
            GetName(41) = "可编程输入口3设置"
            GetName(42) = "可编程输入口4设置"
            GetName(43) = "保留6"
            GetName(44) = "保留7"
            GetName(45) = "保留8"
            GetName(46) = "保留9"
            GetName(47) = "保留10"
            GetName(48) = "保留11"
            GetName(49) = "保留12"
            GetName(50) = "保留13"

            ' This group starts at HAT560_PY1 (51), so changing that constant moves these seven
            ' names; PY1 + 6 must stay below HAT560_PY2.
            LanIndex = HAT560_PY1
            GetName(LanIndex + 0) = "语言设置"
            GetName(LanIndex + 1) = "功能设置"
            GetName(LanIndex + 2) = "手动自动模式设置"
            GetName(LanIndex + 3) = "保留14"
            GetName(LanIndex + 4) = "电压互感器使能"
            GetName(LanIndex + 5) = "电压互感器初级电压"
            GetName(LanIndex + 6) = "电压互感器次级电压"

        Else
            ' The English branch must match the Chinese one index for index, so a new setting goes
            ' at the same index in both branches and in IndataConfig_Init.
            GetName(0) = "1# Volts Normal Delay(s)"
            GetName(1) = "1# Volts Abnormal Delay(s)"
            GetName(2) = "2# Volts Normal Delay(s)"
            GetName(3) = "2# Volts Abnormal Delay(s)"
            GetName(4) = "Close Delay(s)"
            GetName(5) = "Open Delay(s)"
            GetName(6) = "Transfer Interval(s)"
            GetName(7) = "Transfer Delay Expired(s)"
            GetName(8) = "Again Close Delay(s)"
            GetName(9) = "Again Open Delay(s)"
            GetName(10) = "Gen Start Delay(s)"
            GetName(11) = "Gen Stop Delay(s)"
            GetName(12) = "Cycle Running Time(min)"
            GetName(13) = "Cycle Stop Time(min)"
            GetName(14) = "Gen Alarm Delay(s)"
            GetName(15) = "Rated Voltage"
            GetName(16) = "Voltage High Set Value(%)"
            GetName(17) = "Voltage High Return Value(%)"
            GetName(18) = "Voltage Low Set Value(%)"
            GetName(19) = "Voltage Low Return(%)"
            GetName(20) = "Frequency High Set Value(%)"
            GetName(21) = "Frequency High Return Value(%)"
            GetName(22) = "Frequency Low Set Value(%)"
            GetName(23) = "Frequency Low Return(%)"
            GetName(24) = "Reserved2"
            GetName(25) = "Reserved3"
            GetName(26) = "Reserved4"
            GetName(27) = "Reserved5"
            GetName(28) = "Module Address"
            GetName(29) = "Password"
            GetName(30) = "System Type"
            GetName(31) = "Neutral Position"
            GetName(32) = "AC System"
            GetName(33) = "Priority"
            GetName(34) = "Output 1"
            GetName(35) = "Output 2"
            GetName(36) = "Output 3"
            GetName(37) = "Output 4"
            GetName(38) = "Output 5"
            GetName(39) = "Input 1"
            GetName(40) = "Input 2"
            GetName(41) = "Input 3"
            GetName(42) = "Input 4"
            GetName(43) = "Reserved6"
            GetName(44) = "Reserved7"
            GetName(45) = "Reserved8"
            GetName(46) = "Reserved9"
            GetName(47) = "Reserved10"
            GetName(48) = "Reserved11"
            GetName(49) = "Reserved12"
            GetName(50) = "Reserved13"
            LanIndex = HAT560_PY1
            ' Same base offset as the Chinese group, so "Language" and "语言设置" share slot
            ' HAT560_PY1.
            GetName(LanIndex + 0) = "Language"
            GetName(LanIndex + 1) = "Function"
            GetName(LanIndex + 2) = "Manual/Auto"
            GetName(LanIndex + 3) = "Reserved14"
            GetName(LanIndex + 4) = "PT_Enable"
            GetName(LanIndex + 5) = "Primary"
            GetName(LanIndex + 6) = "Secondary"
        End If

    End Sub
    ''' <summary>
    ''' HAT520 setting names, 41 entries laid out by the PY_ offsets: timers 0-11, system 12-34,
    ''' outputs 35-36, module 37-40.
    ''' </summary>
    Public Sub Fun_Name_init520()

        ' Config_Count sizes the 520 table; without Preserve this replaces a HAT560 table built by
        ' Fun_Name_init.
        ReDim GetName(Config_Count - 1)

        ' Same language switch as Fun_Name_init: zero picks the Chinese names and any other value
        ' the English ones.
        If InitValue(1) = 0 Then

            ' Timers sit at literal 0 to 11, and slots 8 to 11 fill the gap up to PY_System. A
            ' timer added past 11 would collide with the system block unless PY_System moves.
            GetName(0) = "一路电压异常延时时间(秒)"
            GetName(1) = "二路电压异常延时时间(秒)"
            GetName(2) = "发电机组开机延时(秒)"
            GetName(3) = "发电机组停机延时(秒)"
            GetName(4) = "合闸延时(秒)"
            GetName(5) = "分闸延时"
            GetName(6) = "过转换延时(秒)"
            GetName(7) = "开关转换间隔"
            GetName(8) = "保留"
            GetName(9) = "保留"
            GetName(10) = "保留"
            GetName(11) = "保留"

            ' PY_System + n is slot 12 + n, so PY_System + 20 is 32. Slots 33 and 34 get no name
            ' in either language and stay Nothing.
            GetName(PY_System + 0) = "供电系统"
            ' Rated voltage at PY_System + 1 pairs with the default 230 that IndataConfig_Init520
            ' stores at the same offset.
            GetName(PY_System + 1) = "额定电压"
            GetName(PY_System + 2) = "额定频率"
            GetName(PY_System + 3) = "过压使能"
            GetName(PY_System + 4) = "电压过高阈值(%)"
            GetName(PY_System + 5) = "电压过高返回值(%)"
            GetName(PY_System + 6) = "过压延时值(s)"
            ' The Chinese branch puts a reserved label at PY_System + 7, so code reading this slot
            ' gets text in one language and Nothing in the other and must handle both.
            GetName(PY_System + 7) = "保留7"
            GetName(PY_System + 8) = "电压过低阈值(%)"
            GetName(PY_System + 9) = "电压过低返回值(%)"
            GetName(PY_System + 10) = "欠压延时值(s)"
            GetName(PY_System + 11) = "过频使能"
            GetName(PY_System + 12) = "过频阈值(%)"
            GetName(PY_System + 13) = "过频返回值(%)"
            GetName(PY_System + 14) = "过频延时值(s)"
            GetName(PY_System + 15) = "欠频使能"
            GetName(PY_System + 16) = "欠频阈值(%)"
            GetName(PY_System + 17) = "欠频返回值(%)"
            GetName(PY_System + 18) = "欠频延时值(s)"
            GetName(PY_System + 19) = "缺相监测使能"
            GetName(PY_System + 20) = "逆相序监测使能"
            ' PY_Output equals PY_Input, so the outputs begin at 35, right after the system block.
            GetName(PY_Output + 0) = "输出口1设置"
            GetName(PY_Output + 1) = "输出口2设置"
            ' PY_Module + 3 = 40 is the last slot Config_Count allows; a fifth module entry needs
            ' Config_Count raised.
            GetName(PY_Module + 0) = "切换优先级设置"
            GetName(PY_Module + 1) = "模块地址"
            GetName(PY_Module + 2) = "自动_手动"
            GetName(PY_Module + 3) = "分断位设置"
        Else
            ' English timer names mirror the Chinese ones at the same indices 0 to 11, including
            ' the four reserved placeholders.
            GetName(0) = "1# Volts Abnormal Delay(s)"
            GetName(1) = "2# Volts Abnormal Delay(s)"
            GetName(2) = "Gen Start Delay(s)"
            GetName(3) = "Gen stop Delay(s)"
            GetName(4) = "Close Delay(s)"
            GetName(5) = "Open Delay"
            GetName(6) = "Transfer Delay Expired(s)"
            GetName(7) = "Transfer Interval"
            GetName(8) = "Reserved"
            GetName(9) = "Reserved"
            GetName(10) = "Reserved"
            GetName(11) = "Reserved"


            GetName(PY_System + 0) = "AC System"
            GetName(PY_System + 1) = "Rated Voltage"
            GetName(PY_System + 2) = "Rated Frequency"
            GetName(PY_System + 3) = "Over Voltage Enable"
            ' The labels at PY_System + 4, 8, 12 and 16 are identical in English, as are the
            ' Return and Delay labels. Only the index, or the enable name just before each group,
            ' tells which limit a slot holds.
            GetName(PY_System + 4) = "Set Value(%)"
            GetName(PY_System + 5) = "Return(%)"
            GetName(PY_System + 6) = "Delay(s)"
            ' PY_System + 7 gets no English name and stays Nothing in this branch.
            GetName(PY_System + 8) = "Set Value(%)"
            GetName(PY_System + 9) = "Return(%)"
            GetName(PY_System + 10) = "Delay(s)"
            GetName(PY_System + 11) = "Over Frequency Enable"
            GetName(PY_System + 12) = "Set Value(%)"
            GetName(PY_System + 13) = "Return(%)"
            GetName(PY_System + 14) = "Delay(s)"
            GetName(PY_System + 15) = "Under Frequency Enable"
            GetName(PY_System + 16) = "Set Value(%)"
            GetName(PY_System + 17) = "Return(%)"
            GetName(PY_System + 18) = "Delay(s)"
            GetName(PY_System + 19) = "Loss of Phase"
            GetName(PY_System + 20) = "Phase Sequence Wrong"
            GetName(PY_Output + 0) = "Output 1"
            GetName(PY_Output + 1) = "Output 2"
            GetName(PY_Module + 0) = "Priority"
            GetName(PY_Module + 1) = "Module Address"
            GetName(PY_Module + 2) = "Auto/Hand"
            GetName(PY_Module + 3) = "Neutral Position"
        End If
    End Sub
    ''' <summary>
    ''' HAT560 defaults, using the same 58-slot layout and indices as Fun_Name_init. InitConfig is
    ''' shared with the HAT520 defaults, so it holds whichever family's layout was built last; pair
    ''' it with the matching name table.
    ''' </summary>
    Public Sub IndataConfig_Init()
        ' Starts at 0 but is first read after being set to HAT560_PY1.
        Dim LanIndex As Integer = 0
        ' Without Preserve this discards any HAT520 defaults; every slot from 0 to 50 is assigned
        ' below.
        ReDim InitConfig(HAT560_PY2 - 1)
        '默认配置

        InitConfig(0) = 10
        ' Slot i is the default for GetName(i); for example, slot 15 holds 230 under "Rated
        ' Voltage" and slot 28 holds 1 under "Module Address".
        InitConfig(1) = 5
        InitConfig(2) = 10
        InitConfig(3) = 5
        InitConfig(4) = 5
        InitConfig(5) = 5
        InitConfig(6) = 1
        InitConfig(7) = 0
        InitConfig(8) = 10
        InitConfig(9) = 10
        InitConfig(10) = 1
        InitConfig(11) = 5
        ' Slots 12 and 13 hold 720 each, and their names are marked in minutes, while slots 0 to
        ' 11 and 14 are marked in seconds, so these counts use a different unit.
        InitConfig(12) = 720
        InitConfig(13) = 720
        InitConfig(14) = 60
        InitConfig(15) = 230
        ' In these defaults the return values lie between the two thresholds: high 120 with return
        ' 115, and low 80 with return 85.
        InitConfig(16) = 120
        InitConfig(17) = 115
        InitConfig(18) = 80
        InitConfig(19) = 85
        ' The frequency pairs follow the same pattern: over 550 with return 520, and under 450
        ' with return 480.
        InitConfig(20) = 550
        InitConfig(21) = 520
        InitConfig(22) = 450
        InitConfig(23) = 480
        ' The reserved slots 24 to 27, like 43 to 50 below, are set to 0 explicitly.
        InitConfig(24) = 0
        InitConfig(25) = 0
        InitConfig(26) = 0
        InitConfig(27) = 0
        InitConfig(28) = 1
        InitConfig(29) = 318
        InitConfig(30) = 0
        InitConfig(31) = 1
        InitConfig(32) = 0
        InitConfig(33) = 0
        InitConfig(34) = 15
        InitConfig(35) = 12
        InitConfig(36) = 24
        InitConfig(37) = 27
        InitConfig(38) = 17
        InitConfig(39) = 1
        InitConfig(40) = 0
        InitConfig(41) = 0
        InitConfig(42) = 0
        InitConfig(43) = 0
        InitConfig(44) = 0
        InitConfig(45) = 0
        InitConfig(46) = 0
        InitConfig(47) = 0
        InitConfig(48) = 0
        InitConfig(49) = 0
        InitConfig(50) = 0
        ' Seven values in slots 51 to 57, in the order of the names at the same offsets.
        LanIndex = HAT560_PY1
        InitConfig(LanIndex + 0) = 0
        InitConfig(LanIndex + 1) = &HBF
        InitConfig(LanIndex + 2) = 0
        InitConfig(LanIndex + 3) = 0
        InitConfig(LanIndex + 4) = 0
        ' The last two defaults, 600 and 300, belong to the primary and secondary voltage names at
        ' HAT560_PY1 + 5 and + 6.
        InitConfig(LanIndex + 5) = 600
        InitConfig(LanIndex + 6) = 300

    End Sub
    ''' <summary>
    ''' HAT520 defaults in the 41-slot layout of Fun_Name_init520. ReDim zeroes every UInt16, so a
    ''' slot not assigned below defaults to 0.
    ''' </summary>
    Public Sub IndataConfig_Init520()
        ' Replaces any HAT560 defaults; the size must equal the one used by Fun_Name_init520 so
        ' each default has a name slot.
        ReDim InitConfig(Config_Count - 1)
        '默认配置

        InitConfig(0) = 5
        ' Timer defaults at 0 to 11 match the timer names; for example, slot 3 holds 90 under "Gen
        ' stop Delay(s)".
        InitConfig(1) = 5
        InitConfig(2) = 1
        InitConfig(3) = 90
        InitConfig(4) = 5
        InitConfig(5) = 5
        InitConfig(6) = 0
        InitConfig(7) = 1
        InitConfig(8) = 0
        InitConfig(9) = 0
        InitConfig(10) = 0
        InitConfig(11) = 0

        InitConfig(PY_System + 0) = 0

        InitConfig(PY_System + 1) = 230
        InitConfig(PY_System + 2) = 500

        InitConfig(PY_System + 3) = 1
        ' Over-voltage enable is 1, with threshold 115 and return 113 just under it; the
        ' under-voltage pair 75 and 77 mirrors this from below.
        InitConfig(PY_System + 4) = 115
        InitConfig(PY_System + 5) = 113

        InitConfig(PY_System + 6) = 3

        ' PY_System + 7 gets 1 even though its name is a reserved label in Chinese and empty in
        ' English.
        InitConfig(PY_System + 7) = 1

        InitConfig(PY_System + 8) = 75
        InitConfig(PY_System + 9) = 77


        InitConfig(PY_System + 10) = 3
        InitConfig(PY_System + 11) = 0
        ' Frequency pairs: over 110 with return 104, and under 90 with return 96. Their enable
        ' slots, + 11 and + 15, hold 0, while the voltage enable at + 3 holds 1.
        InitConfig(PY_System + 12) = 110
        InitConfig(PY_System + 13) = 104
        InitConfig(PY_System + 14) = 3
        InitConfig(PY_System + 15) = 0
        InitConfig(PY_System + 16) = 90
        InitConfig(PY_System + 17) = 96
        InitConfig(PY_System + 18) = 3
        ' Loss-of-phase enable defaults to 1 and phase-sequence enable to 0.
        InitConfig(PY_System + 19) = 1
        InitConfig(PY_System + 20) = 0
        ' Slots PY_System + 21 and + 22 get defaults but no names in either language. PY_Output
        ' must lie past PY_System + 22, or the output defaults below would overwrite them.
        InitConfig(PY_System + 21) = 0
        InitConfig(PY_System + 22) = 0

        ' Output slots 35 and 36.
        InitConfig(PY_Output + 0) = 20
        InitConfig(PY_Output + 1) = 23

        ' Order matches the names at PY_Module: priority, address, auto/manual, neutral position.
        InitConfig(PY_Module + 0) = 0  ''优先级
        ' Module address defaults to 1, as in slot 28 of the HAT560 defaults.
        InitConfig(PY_Module + 1) = 1   ''ModAddr
        InitConfig(PY_Module + 2) = 0  ''自动手动
        InitConfig(PY_Module + 3) = 0  ''分断位
    End Sub
    ''' <summary>
    ''' Status and alarm names, filled in Chinese only, whatever InitValue(1) holds. They come in
    ''' three blocks of 16, with LanIndex at 0, 16 and 32.
    ''' </summary>
    Public Sub AlarmName()
        ' LanIndex is not used by the first block, which takes literal indices 0 to 15.
        Dim LanIndex As Integer = 0
        ' 48 = 3 x 16; a name past index 47 needs this raised.
        Const Actionnum As Integer = 48
        ' Without Preserve this rebuilds the table on every call. Nothing here reads InitValue(1),
        ' so the names stay Chinese after a language change.
        ReDim GetActionName(Actionnum - 1)
        ' Each name's index is its position in the status and alarm list; the blocks of 16 give
        ' names 0 to 15, 16 to 31 and 32 to 47.
        GetActionName(0) = "1#开关状态"
        GetActionName(1) = "1#电压正常"
        GetActionName(2) = "2#开关状态"
        GetActionName(3) = "2#电压正常"
        GetActionName(4) = "自动/手动"
        GetActionName(5) = "一路切换优先"
        GetActionName(6) = "二路切换优先"
        GetActionName(7) = "发电机开机输出状态"
        GetActionName(8) = "严重故障"
        GetActionName(9) = "1#开关报警"
        GetActionName(10) = "2#开关报警"
        GetActionName(11) = "1#合闸失败"
        GetActionName(12) = "2#合闸失败"
        GetActionName(13) = "1#分闸失败"
        GetActionName(14) = "2#分闸失败"
        GetActionName(15) = "开关转换失败"
        ' Set absolutely to 16 here but advanced by 16 below, so the third block's base follows
        ' from this one.
        LanIndex = 16
        GetActionName(LanIndex + 0) = "一般警告"
        GetActionName(LanIndex + 1) = "1#电压过高"
        GetActionName(LanIndex + 2) = "1#电压过低"
        GetActionName(LanIndex + 3) = "1#缺相"
        GetActionName(LanIndex + 4) = "2#电压过高"
        GetActionName(LanIndex + 5) = "二#电压过低"
        GetActionName(LanIndex + 6) = "2#缺相"
        ' Placeholder names keep later entries at their positions; removing one shifts every name
        ' after it.
        GetActionName(LanIndex + 7) = "保留"
        GetActionName(LanIndex + 8) = "1#过频"
        GetActionName(LanIndex + 9) = "1#欠频"
        GetActionName(LanIndex + 10) = "2#过频"
        GetActionName(LanIndex + 11) = "2#欠频"
        GetActionName(LanIndex + 12) = "公共报警"
        GetActionName(LanIndex + 13) = "延时报警输出"
        GetActionName(LanIndex + 14) = "可编程输入口1状态"
        GetActionName(LanIndex + 15) = "一路电压异常"
        ' 16 + 16 = 32, so the last block fills 32 to 47, exactly the Actionnum slots.
        LanIndex = LanIndex + 16
        GetActionName(LanIndex + 0) = "二路电压异常"
        GetActionName(LanIndex + 1) = "1#发电机开机"
        GetActionName(LanIndex + 2) = "2#发电机开机"
        GetActionName(LanIndex + 3) = "一路逆相序"
        GetActionName(LanIndex + 4) = "二路逆相序"
        GetActionName(LanIndex + 5) = "可编程输出1状态"
        GetActionName(LanIndex + 6) = "可编程输出2状态"
        GetActionName(LanIndex + 7) = "保留"
        GetActionName(LanIndex + 8) = "保留"
        GetActionName(LanIndex + 9) = "可编程输入口2状态"
        GetActionName(LanIndex + 10) = "可编程输入口3状态"
        GetActionName(LanIndex + 11) = "可编程输入口4状态"
        GetActionName(LanIndex + 12) = "可编程输出口3状态"
        GetActionName(LanIndex + 13) = "可编程输出口4状态"
        GetActionName(LanIndex + 14) = "可编程输出口5状态"
        GetActionName(LanIndex + 15) = "远程开机输入"
    End Sub
End Module
