''' <summary>
''' Holds the display text for option lists and message boxes as pairs of string arrays: a _C array
''' in Chinese and an _E array in English, plus a _TW weekday copy. Entries at the same index in a
''' pair mean the same thing, so one stored number or selected index picks the text in either
''' language. The info_Text enum names the positions of the two message arrays. No code runs here:
''' every field is a public, writable module-level array, initialized when the module is first used,
''' so a change made anywhere is seen program-wide.
''' </summary>
Module ParaSet

    ''' <summary>
    ''' Four source combinations; the _C entry and the _E entry at the same index describe the same
    ''' arrangement, so index 2 is mains on both sides in either language.
    ''' </summary>
    Public SystemSet_C() As String = New String() {"1#市电 2#发电", "1#发电 2#市电", "1#市电 2#市电", "1#发电 2#发电"}
    Public SystemSet_E() As String = New String() {"1# Mains 2# Gens", "1# Gens 2# Mains", "1# Mains 2# Mains", "1# Gens 2# Gens"}

    ''' <summary>
    ''' Three choices at indexes 0 to 2, from two breaking positions down to none; the English array
    ''' keeps the same order.
    ''' </summary>
    Public BreakSet_C() As String = New String() {"两个分断位", "一个分断位", "没分断位"}
    Public BreakSet_E() As String = New String() {"Two Breaking", "One Breaking", "No Breaking"}

    ''' <summary>
    ''' This shorter list has no two-position choice, so "One Breaking" is index 0 here but index 1
    ''' in BreakSet_E; an index meant for one list must not be shown through the other.
    ''' </summary>
    Public BreakSet530_C() As String = New String() {"一个分断位", "没分断位"}
    Public BreakSet530_E() As String = New String() {"One Breaking", "No Breaking"}

    ''' <summary>
    ''' Wiring modes at indexes 0 to 3, with single phase at 2 and two-phase three-wire at 3.
    ''' </summary>
    Public ConnInput_C() As String = New String() {"三相四线", "三相三线", "单相", "两相三线"}
    Public ConnInput_E() As String = New String() {"3 Phase,4 Wire(3P4W)", "3 Phase,3 Wire(3P3W)", "Single Phase,2 Wire(1P2W)", "2 Phase,3 Wire(2P3W)"}

    ''' <summary>
    ''' Same wording as ConnInput but fewer entries and a different order: two-phase three-wire is
    ''' index 1 here but 3 in ConnInput, and three-phase three-wire has no entry.
    ''' </summary>
    Public SystemSet520_C() As String = New String() {"三相四线", "两相三线", "单相"}
    Public SystemSet520_E() As String = New String() {"3 Phase,4 Wire(3P4W)", "2 Phase,3 Wire(2P3W)", "Single Phase,2 Wire(1P2W)"}

    ''' <summary>
    ''' Index 0 or 1 makes source 1 or source 2 the preferred one, and index 2 gives neither
    ''' priority.
    ''' </summary>
    Public ChangePri_C() As String = New String() {"一路切换优先", "二路切换优先", "切换无优先"}
    Public ChangePri_E() As String = New String() {"1# Priority", "2# Priority", "No Priority"}

    Public Language_C() As String = New String() {"简体中文", "英文"}
    Public Language_E() As String = New String() {"Chinese", "English"}

    ''' <summary>
    ''' Index 0 is manual and 1 is auto, so a 0/1 mode flag selects its text directly.
    ''' </summary>
    Public AutoHand_C() As String = New String() {"手动", "自动"}
    Public AutoHand_E() As String = New String() {"Manual", "Auto"}

    ''' <summary>
    ''' Index 0 is off and 1 is on, so a 0/1 enable flag selects its text directly.
    ''' </summary>
    Public Enable_C() As String = New String() {"不使能", "使能"}
    Public Enable_E() As String = New String() {"Disenable", "Enable"}

    ''' <summary>
    ''' Index 0 is Sunday and 6 is Saturday, the same order as System.DayOfWeek; Week_TW carries the
    ''' same seven strings as Week_C.
    ''' </summary>
    Public Week_C() As String = New String() {"星期日", "星期一", "星期二", "星期三", "星期四", "星期五", "星期六"}
    Public Week_TW() As String = New String() {"星期日", "星期一", "星期二", "星期三", "星期四", "星期五", "星期六"}
    Public Week_E() As String = New String() {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"}

    ''' <summary>
    ''' Index n - 1 holds day n, so the 15th is at index 14; each language has 31 entries.
    ''' </summary>
    Public Day_C() As String = New String() {"1号", "2号", "3号", "4号", "5号", "6号", "7号", "8号", "9号", "10号", "11号", "12号", "13号", "14号", "15号", "16号", "17号", "18号", "19号", "20号", "21号", "22号", "23号", "24号", "25号", "26号", "27号", "28号", "29号", "30号", "31号"}
    Public Day_E() As String = New String() {"1st", "2nd", "3rd", "4th", "5th", "6th", "7th", "8th", "9th", "10th", "11th", "12th", "13th", "14th", "15th", "16th", "17th", "18th", "19th", "20th", "21th", "22th", "23th", "24th", "25th", "26th", "27th", "28th", "29th", "30th", "31th"}

    ''' <summary>
    ''' Each text opens with a two-digit code equal to its index, 00 to 13, and Input_C keeps the
    ''' same order.
    ''' </summary>
    Public Input_E() As String = New String() {"00 Not Used", "01 Breaking Compulsorily", "02 Test Off-Load", _
                                                  "03 Test On-Load", "04 Test Lamp", "05 1# Gens Alarm", _
                                                  "06 2# Gens Alarm", "07 Remote Start", "08 Trip Alarm", _
                                                  "09 1# Master Input", "10 2# Master Input", _
                                                  "11 Reserved", "12 Reserved", "13 Reserved"}

    Public Input_C() As String = New String() {"00 未使用", "01 强制分断", "02 不带载试机", _
                                                   "03 带载试机", "04 试灯输入", "05 1#机组故障输入", _
                                                   "06 2#机组故障输入", "07 远端开机输入", "08 开关脱扣输入", _
                                                   "09 1#切换优先输入", "10 2#切换优先输入", _
                                                   "11 保留", "12 保留", "13 保留"}

    ''' <summary>
    ''' 32 entries whose leading codes, 00 to 31, equal their indexes; Output_E follows the same
    ''' order, so one index selects matching text.
    ''' </summary>
    Public Output_C() As String = New String() {"00 未使用", "01 严重故障", "02 转换失败输出", _
    "03 一般警告输出", "04 报警输出(延时)", "05 1#电压正常输出", _
    "06 1#电压异常输出", "07 2#电压正常输出", "08 2#电压异常输出", "09 保留", _
    "10 自动状态输出", "11 手动状态输出", "12 油机起动常开输出", _
    "13 油机起动常闭输出", "14 1#开关合闸输出", "15 1#开关分闸输出", "16 2#开关合闸输出", _
    "17 2#开关分闸输出", "18 公共报警输出", "19 定时开机有效", _
    "20 1#合闸状态输出", "21 2#合闸状态输出", _
    "22 1#油机起动常开输出", "23 2#油机起动常开输出", _
    "24 ATS电源A相", "25 ATS电源B相", "26 ATS电源C相", _
    "27 ATS电源N相", "28 1#2#电压均异常输出", "29 保留", "30 保留", "31 保留"}

    Public Output_E() As String = New String() {"00 Not Used", "01 Critical Failure", "02 Fail of Transfer", _
    "03 Warning Alarm Output", "04 Alarm Output(Delay)", "05 1# Volts Normal", _
    "06 1# Volts Abnormal", "07 2# Volts Normal", "08 2# Volts Abnormal", "09 Reserverd", _
    "10 Auto Status Output", "11 Manual Status Output", "12 Gens Start Output(N/O)", _
    "13 Gens Start Output(N/C)", "14 1# Close Output", "15 1# Open Output", "16 2# Close Output", _
    "17 2# Open Output", "18 Common Alarm Output", "19 Timing Commissioning", _
    "20 1# Close Status Output", "21 2# Close Status Output", _
    "22 1# Gen Start Output", "23 2# Gen Start Output", _
    "24 ATS Power A Phase", "25 ATS Power B Phase", "26 ATS Power C Phase", _
    "27 ATS Power N Phase", "28 1#2# Volts Abnormal", "29 Reserverd", "30 Reserverd", "31 Reserverd"}

    ''' <summary>
    ''' Messages follow the order of info_Text; a message that spans lines is joined with &amp; and
    ''' vbCrLf inside a single element, so it still takes only one index.
    ''' </summary>
    Public info_Text_C() As String = New String() {"通讯失败!", "读取数据失败!", "写入数据失败!", "文件类型错误!", _
    "打开文件时出错!", "提示", "警告", "错误", "读取配置完成!", "模块配置写入完成!", "通讯故障", "已连接", _
    "此次操作将会从模块中彻底删除所" & vbCrLf & "有的事件日志,你确信这样做吗?", "字符不存在,请选用其它字符!", "误差太大,不能写入!", _
    " 警 告 报 警 ", " 停 机 报 警 ", " 跳 闸 报 警 ", "关于", "同样的设置已经存在输入口", "确认将配置写入模块?非专业人员请勿操作!", "清除历史记录失败", _
    "清除历史记录成功", "读取配置数据错误", "初始化配置文件不存在,请与厂家联系!", "修改", "的默认配置后再重新起动!", "初始化错误", "保存", "文件保存成功!", _
    "文件不存在", "缺少字库文件,请与厂家联系!", "保存历史记录成功", "没有要保存的内容", "此次操作将新建模块,你确信这样做吗?", "密码输入不一致!", "密码错误或无权操作!", "跳闸不停机", "字库不正确,请与厂家联系!", "确定要取消?", "读历史记录成功", _
    "读历史记录失败", "开停机事件", "停机报警", "跳闸停机报警", "网络检测失败!", "跳闸不停机报警", "输入显示内容,如：温度高警告", "输入站点信息,如：北城区2号机组.", "你确信退出吗?", "输入传感器名称,如：温度传感器2", "已经打开此程序!", _
    "打印完毕!", "打印发生错误!", "用户自定标签中存在以下新的字符,您可以通过USB连接后写入，或者您选择其它字符代替", "输入显示内容,如：维护时间到", _
    "文件错误,请与厂家联系", "该型号控制器的测试软件尚未上传,请通知厂商添加!", "网络连接超时!", "请选择正确的控制器型号", "模块版本低,不能写入!", "通讯已连接，是否读取配置?"}


    ''' <summary>
    ''' Same 62 positions as info_Text_C; entry 12 is joined from three pieces with two line breaks
    ''' but remains one element.
    ''' </summary>
    Public info_Text_E() As String = New String() {"COM Failure!", _
    "Read data failure!", "The download data failure!", "Document type mistake!", "Can't open file!", "Info", _
    "Warn", "Error", "The data reads to complete!", "The data writes in to complete!", _
    "COM Err", "COM OK", "This time operation will from delete all " & vbCrLf & _
    "clearance logs thoroughly in the module, " & vbCrLf & "do you make sure to do like this?", _
    "Character does not exist, please choose other characters!", _
    "The error is too big so it can not write!", " WARNING ", " SHUTDOWN ", " ELRCTRICAL TRIP ", "About", _
    "The options of the same hases already exist to input.", _
    "You make sure config to write in the module? " & vbCrLf & "The not professional personnel pleases not the operation!", _
    "Clear eventLog failure!", "Clear eventLog complete!", _
    "Read config data failure!", "The config docunment doesn't exist,please contact the manufacturer!", _
    "After Modify", "Default config restart!", "Initialize err", "Save", "Save complete!", _
    "The document doesn't exist", "The GB document doesn't exist,please contact the manufacturer!", _
    "Save eventLog complete", "Nothing to save!", _
    "This operation will make new module,do you make sure to do like this?", "Two input anticoincidence!", _
    "The password err or no power to operate!", "Trip not Stop", _
    "The fonts err,please contact the manufacturer!", "Are you make sure to cancel?", _
    "Read event log complete!", "Read event log failure!", "Start Stop", _
    "Shutdowm Alarm", "Electrical trip alarm", "Network detect is failed!", " ELRCTRICAL TRIP NOT SHUTDOWN", _
    "Input display string as:High Tempreture Warn.", "Input description as:North Urban Area Generator Set Two.", _
    "Do you make sure to exit?", "Input config sensor name as:Tempreture2.", _
    "A previous instance of this application is already opened!", "Print Success!", "Print Error!", _
    "User defined labels of the following new characters, you can write " & vbCrLf & _
    "through USB connection, or you choose another character instead of.", _
    "Input display string as:Maintenance Time.", "File error,please contact the manufacturer", _
    "The module's test software has not been upload yet.", "Network Timeout", _
    "Please select the suitable model", "It can't be wirtten because of the low module version.", _
    "Communication has been connected." & vbCrLf & "Read the configuration or not?"}

    ''' <summary>
    ''' Eleven actions at indexes 0 to 10; the English array lists them in the same order.
    ''' </summary>
    Public ATSAction_C() As String = New String() {"一路正在合闸", "一路正在分闸", "二路正在合闸", "二路正在分闸", "转换延时", _
    "一路强制合闸", "一路强制分闸", "二路强制合闸", "二路强制分闸", "一路强制合闸(报警后)", "二路强制合闸(报警后)"}

    Public ATSAction_E() As String = New String() {"1# Closing", "1# Opening", "2# Closing", "2# Opening", "Transfer Delay", _
    "1# Close Compulsorily", "1# Open Compulsorily", "2# Close Compulsorily", "2# Open Compulsorily", "1# Close Compulsorily(Alarm)", "2# Close Compulsorily(Alarm)"}

    ''' <summary>
    ''' Four states per source: 0 normal, 1 normal with delay, 2 abnormal, 3 abnormal with delay;
    ''' the State2 arrays repeat this layout for source 2.
    ''' </summary>
    Public State1_C() As String = New String() {"一路正常", "一路正常延时", "一路异常", "一路异常延时"}

    Public State1_E() As String = New String() {"1# Normal", "1# Normal Delay", "1# Abnormal", "1# Abnormal Delay"}

    Public State2_C() As String = New String() {"二路正常", "二路正常延时", "二路异常", "二路异常延时"}

    Public State2_E() As String = New String() {"2# Normal", "2# Normal Delay", "2# Abnormal", "2# Abnormal Delay"}

    ''' <summary>
    ''' Members run 0 to 61, matching the 62 entries of each message array, so info_Text.跳闸不停机 (37)
    ''' selects "跳闸不停机" or "Trip not Stop". A new message has to go in at the same position in the
    ''' enum and in both arrays. Names and text can differ: 未连接 (10) selects 通讯故障 or "COM Err".
    ''' </summary>
    Public Enum info_Text
        通讯失败
        读取数据失败
        写入数据失败
        文件类型错误
        打开文件时出错
        提示
        警告
        错误
        读取配置完成
        模块配置写入完成
        未连接
        已连接
        清除历史记录提示
        字符不存在_请选用其它字符
        误差太大_不能写入
        警告报警
        停机报警
        跳闸报警
        关于
        同样的设置已经存在输入口
        确认将配置写入模块_非专业人员请勿操作
        清除历史记录失败
        清除历史记录成功
        读取配置数据错误
        初始化配置文件不存在_请与厂家联系
        修改
        的默认配置后再重新起动
        初始化错误
        保存
        文件保存成功
        文件不存在
        缺少字库文件_请与厂家联系
        保存历史记录成功
        没有要保存的内容
        新建
        密码输入不一致
        密码错误或无权操作
        跳闸不停机
        字库不正确_请与厂家联系
        确定要取消
        读历史记录成功
        读历史记录失败
        开停机事件
        停机报警事件
        跳闸停机报警
        网络检测失败
        跳闸不停机报警
        输入显示内容
        输入站点信息
        退出
        输入传感器名称
        是否打开此应用程序
        打印完毕
        打印发生错误
        用户自定标签中存在以下新的字符_您可以通过USB连接后写入_或者您选择其它字符代替
        输入维护报警显示字符串
        文件错误请与厂家联系
        该型号控制器的测试软件尚未上传
        网络连接超时
        请选择正确的控制器型号
        模块版本低不能写入
        通讯已连接是否读取配置
    End Enum
    ''' <summary>
    ''' 24 entries whose codes, 00 to 23, equal their indexes; the numbering differs from Output_C,
    ''' so ATS power A phase is 20 here but 24 there.
    ''' </summary>
    Public Output530_C() As String = {"00 未使用", "01 一路电压正常输出", "02 一路电压异常输出", "03 二路电压正常输出", "04 二路电压异常输出", "05 一路二路电压均异常输出", "06 自动状态输出", "07 手动状态输出", "08 发电机开机常开输出", "09 发电机开机常闭输出", "10 一路开关合闸输出", "11 开关分闸输出", "12 二路开关合闸输出", "13 保留", "14 保留", "15 保留", "16 一路合闸状态输出", "17 二路合闸状态输出", "18 保留", "19 保留", "20 ATS电源A相", "21 ATS电源B相", "22 ATS电源C相", "23 ATS电源N相"}
    Public Output530_E() As String = {"00 Not Used", "01 1# Volts Normal", "02 1# Volts Abnormal", "03 2# Volts Normal", "04 2# Volts Abnormal", "05 1# & 2# Volts Abnormal", "06 Auto Status Output", "07 Manual Status Output", "08 Gens Start Output(N/O)", "09 Gens Start Output(N/C)", "10 1# Close Output", "11 Open Output", "12 2# Close Output", "13 Reserved", "14 Reserved", "15 Reserved", "16 1# Close Status Output", "17 2# Close Status Output", "18 Reserved", "19 Reserved", "20 ATS Power A Phase", "21 ATS Power B Phase", "22 ATS Power C Phase", "23 ATS Power N Phase"}

End Module
