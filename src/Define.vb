''' <summary>
''' Holds program-wide state as module-level fields: one serial port, communication status flags,
''' configuration and real-time data buffers, command flags, and enumerations for actions and
''' languages. Because a VB Module's members are shared, every form that reads or writes these
''' fields sees the same values. The PY_ offsets are computed once, when the module initializes, by
''' chaining the member counts of the Config_ enumerations, so each configuration section begins
''' where the previous one ends. Arrays declared without a size stay Nothing until some caller
''' allocates them.
''' </summary>
Module Define
    Public MonitorContrName As String = "HAT560"
    Public HAT560Version As UInt16 = 0
    ''' <summary>
    ''' Pairs each controller model's name string with its 16-bit code; ConCount is the only
    ''' per-instance field.
    ''' </summary>
    Public Structure ContrType
        Const HAT520_Ushort As UInt16 = &H208     '520
        Const HAT520 As String = "HAT520"
        Const HAT530_Ushort As UInt16 = &H212     '530
        Const HAT530 As String = "HAT530"
        Const HAT560_Ushort As UInt16 = &H560     '1376
        Const HAT560 As String = "HAT560"
        Dim ConCount As Integer
    End Structure

    ''' <summary>
    ''' Groups pending request flags and values; ComCmd holds the single shared instance.
    ''' </summary>
    Public Structure Cmd
        Public RConfig As Boolean           '读配置
        Public WConfig As Boolean
        Public RemoteControl As Byte
        Public RData As Byte
        Public RModeConfig As Boolean
        Public ClrEventLog As Boolean
        Public ReadEventLog As Boolean
        Public ReadJZData As Boolean
        Public WriteJZData As UInt32
        Public WritePicture As Boolean
    End Structure

    ''' <summary>
    ''' One SerialPort object is created when the module initializes and is shared by every caller
    ''' rather than opened per form.
    ''' </summary>
    Public COM As New System.IO.Ports.SerialPort   '端口号
    Public ComData_Err As Boolean = True         '数据通信标志

    Public fr As New System.Windows.Forms.Form
    '修改标题
    Public InitStr As String() = {"模块", "语言", "端口", "技术员1", "技术员2", "工程师"}
    ''' <summary>
    ''' New String(5) gives indices 0 to 5, which is six slots, one for each InitStr entry.
    ''' </summary>
    Public InitValue As String() = New String(5) {}
    ''' <summary>
    ''' Bounds of (1, 1) make a 2 by 2 array, with indices 0 and 1 in each dimension.
    ''' </summary>
    Public OperatePW As String(,) = New String(1, 1) {}
    '标题名称
    Public KeyName As String = ""
    ''===============================================================================================
    'HAT504 
    Public EventLog As String(,) '事件，时间，功能的字符串

    ''' <summary>
    ''' 总数 is the last member, so its value of 5 equals the number of actions before it and can be
    ''' used to size arrays or bound loops.
    ''' </summary>
    Public Enum Action As Byte
        报警停机
        跳闸停机
        不停机
        警告
        指示
        总数
    End Enum

    Public Enum Language As Integer
        简体中文 = 0
        英文 = 1
    End Enum

    Public NOTWriteData As Boolean = False '写配置标志  True：不发数据
    Public GetName As String()          '取名字
    Public GetFunName As String()
    Public GetActionName As String()    '取动作名称
    Public GetValue As String()         '取实时数据名称
    ''===============================================================================================
    '遥控标志
    Public RemoteContorlFlag As Byte = 1 '遥控确认标志
    Public CancelFlag As Byte = 1 '遥控取消标志
    Public ControlTypeFlag As Boolean = False '控制类型标志位False:快 True：慢
    '密码等级
    Public OperatePower As Byte      '操作权限
    Public USB_Com As Boolean   '通信方式，TRUE：USB FALSE:串行
    Public TempContrName As String  '临时变量,用于保存工作模式 0:HAT520 ，1:HAT56，2:HAT560
    Public YzCode As Byte  '遥控码
    Public ActionType As String() 'HAT520 动作类型：停机/跳闸...

    Public ReadWriteFlag As Boolean '用于单片机读写切换标志
    Public CRCL, CRCH As Byte       'CRC计算用到
    ''' <summary>
    ''' This array, like the other unsized UInt16 arrays below, is Nothing until it is allocated, so
    ''' indexing it first throws NullReferenceException.
    ''' </summary>
    Public InData As UInt16()      '通信接口数据
    Public ModAddr As Byte      '模块地址
    Public ModInfo As UInt16()   '对象数据

    Public BCDYear As String                            '回显时间
    Public BCDMonth As String
    Public BCDDay As String
    Public BCDHour As String
    Public BCDMinute As String
    Public BCDSecond As String
    Public BCDWeek As String
    Public Tmr_Rxd_Flag As Boolean  'FALSE:没有超时   TRUE:已超时
    Public Com_Hold As Boolean     '串口使用与否,TRUE:使用中 FALSE：未使用
    Public Com_Err As Boolean      'FALSE:数据正确, TRUE：接收数据错误或没有接收到数据
    Public WorkNum As Byte                 '串口操作对象
    '启动设置,系统设置 

    Public InitConfig As UInt16()     '默认配置
    Public InitFunConfig As UInt16()
    Public indataFunConfig As UInt16()    '功能配置
    Public IndataConfig As UInt16()    '终端配置
    Public ModConfig As UInt16()      '终端模式配置
    Public ModFunConfig As UInt16()    '功能模式配置

    '实时数据
    Public RealTimeData As UInt16()
    '开关状态
    Public BitData As UInt16()
    '设备信息
    Public ContrInfo As UInt16()

    Public ZJDataTime As UInt16()
    Public ComCmd As Cmd
    Public JZSJData As UInt16()   '校正数据设置，0:Vol 1:Current 2:Freq 3:PF_XS
    Public JZDataBuf As UInt16()   '校正数据设置缓冲
    Public Const HAT560_PY1 As Integer = 51   '51-57
    Public Const HAT560_PY2 As Integer = 58   

    ''' <summary>
    ''' Module fields initialize in declaration order, so each offset adds the previous section's 总数
    ''' count to the previous offset; with counts of 4 and 6, PY_System is 4 and PY_Input is 10.
    ''' Moving a line above the field it depends on would read zero.
    ''' </summary>
    Public PY_Timers As UInt16 = 0
    Public PY_System As UInt16 = PY_Timers + Config_Timers.总数
    Public PY_Input As UInt16 = PY_System + Config_System.总数
    Public PY_Output As UInt16 = PY_Input + Config_Input.总数
    Public PY_Module As UInt16 = PY_Output + Config_Output.总数
    ''' <summary>
    ''' The running total after the last section is the length of the whole configuration block.
    ''' </summary>
    Public Config_Count As UInt16 = PY_Module + Config_Module.总数

    ''' <summary>
    ''' Bounds of 7 and 131 give 8 rows of 132 bytes, 1056 bytes in all.
    ''' </summary>
    Public PicData(7, 131) As Byte
    Public AddrPic As UInt32 = &H803F000
    Public Cycle_Select, Onload_Select, Week_Num, Day_Num As Byte
    Public ReturnFlag As Boolean  '操作不满意返回标志
    Public Return_FunNum As UInt16
    Public FirstConnect As Boolean        '第一次连接标志
    Public ConfigIndex As Byte  '配置显示索引
End Module
