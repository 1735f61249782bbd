''' <summary>
''' Declares zero-based slot indexes for grouped controller data, plus a set of hexadecimal address
''' constants. Every enum numbers its members from 0 in declaration order, and its closing 总数 member
''' equals the count of members before it, so it can size an array or bound a loop. Removing or
''' inserting any member, including a 保留 one, shifts every later value and the count. Nothing here
''' ties an enum to an address.
''' </summary>
Module Mod_Enum
    ''' <summary>
    ''' With default numbering, each 保留N placeholder here keeps the value N, and 总数 comes out as 23.
    ''' </summary>
    Public Enum Config_System
        供电系统
        额定电压
        额定频率
        过压使能
        过压阈值
        过压返回值
        过压延时值
        保留7
        欠压阈值
        欠压返回值
        欠压延时值
        过频使能
        过频阈值
        过频返回值
        过频延时值
        欠频使能
        欠频阈值
        欠频返回值
        欠频延时值
        缺相监测使能
        逆相序监测使能
        保留21
        保留22
        总数
    End Enum
    Public Enum Config_Output
        输出口1设置
        输出口2设置
        总数
    End Enum
    ''' <summary>
    ''' 总数 is set to 0 with no other members, so this group holds no slots.
    ''' </summary>
    Public Enum Config_Input
        总数 = 0
    End Enum
    Public Enum Adjust_XS
        UA1系数
        UB1系数
        UC1系数
        UA2系数
        UB2系数
        UC2系数
        UAB1系数
        UBC1系数
        UCA1系数
        UAB2系数
        UBC2系数
        UCA2系数
        正常延时系数1
        正常延时系数2
        总数
    End Enum
    Public Enum Config_Module
        切换优先级设置
        模块地址 '模块地址
        自动_手动
        分断位设置
        总数
    End Enum
    Public Enum Config_Timers
        一路电压异常延时时间
        二路电压异常延时时间
        发电机组开机延时
        发电机组停机延时
        合闸延时
        分闸延时
        过转换延时
        开关转换间隔
        保留8
        保留9
        保留10
        保留11
        总数
    End Enum
    Public Enum Jiankong_0
        保留0
        保留1
        保留2
        保留3
        保留4
        保留5
        保留6
        保留7
        保留8
        保留9
        保留10
        保留11
        保留12
        保留13
        保留14
        保留15
        总数 = 16
    End Enum
    Public Enum Fun_05
        遥控1路合闸 = 0
        保留1
        遥控2路合闸
        保留3
        自动_手动
        保留5
        总数
    End Enum

    ''' <summary>
    ''' Values follow declaration order, so the member named 保留2 sits at 3 and 手动 at 5, and 总数 is 6,
    ''' as in Fun_05.
    ''' </summary>
    Public Enum HAT520_Fun05
        遥控一路合闸 = 0
        保留1
        遥控二路合闸
        保留2
        自动手动模式
        手动
        总数
    End Enum

    Public Enum Jiankong_1
        一路开关状态
        一路正常
        二路开关状态
        二路正常
        自动_手动
        一路切换优先
        二路切换优先
        发电机开机输出状态
        强制分断输入口状态
        保留9
        保留10
        保留11
        保留12
        保留13
        保留14
        保留15
        总数
    End Enum
    ''' <summary>
    ''' The second eight members mirror the first eight, so each 二路 member is its 一路 counterpart
    ''' plus 8: 二路缺相 is 3 + 8 = 11.
    ''' </summary>
    Public Enum Jiankong_2
        一路异常
        一路电压过高
        一路电压过低
        一路缺相
        一路逆相序
        一路过频
        一路欠频
        保留7
        二路异常
        二路电压过高
        二路电压过低
        二路缺相
        二路逆相序
        二路过频
        二路欠频
        保留15
        总数

    End Enum
    Public Enum Jiankong_3
        可编程输出口1状态
        可编程输出口2状态
        保留2
        保留3
        保留4
        保留5
        保留6
        保留7
        保留8
        保留9
        保留10
        保留11
        保留12
        保留13
        保留14
        保留15
        总数
    End Enum
    Public Enum Jiankong_4
        保留0
        保留1
        保留2
        保留3
        保留4
        保留5
        保留6
        保留7
        保留8
        保留9
        保留10
        保留11
        保留12
        保留13
        保留14
        保留15
        总数
    End Enum
    ''' <summary>
    ''' Counting from 保留0 = 0, the plain 保留 lands on 15 while the member named 保留15 lands on 26; 总数
    ''' is 43.
    ''' </summary>
    Public Enum Monitor
        保留0 = 0
        一路开关状态
        一路异常
        输出口状态
        保留4
        一路UAB
        一路UBC
        一路UCA
        一路UA
        一路UB
        一路UC
        一路UA相位
        一路UB相位
        一路UC相位
        一路频率
        保留
        二路UAB
        二路UBC
        二路UCA
        二路UA
        二路UB
        二路UC
        二路UA相位
        二路UB相位
        二路UC相位
        二路频率
        保留15
        一路电压正常延时时间
        二路电压正常延时时间
        ATS状态
        ATS状态延时值
        一路状态
        一路状态延时值
        二路状态
        二路状态延时值
        控制器型号
        控制器软件版本
        控制器硬件版本
        发布年
        发布月
        发布日
        保留41
        保留42
        总数
    End Enum
    ''' <summary>
    ''' Ordered by value, the bases run Monitor, Timers, System, Input, Output, Module, Adjust.
    ''' </summary>
    Public Const Addr_Adjust As UInt32 = &H7D0
    Public Const Addr_Monitor As UInt32 = &H0
    Public Const Addr_Timers As UInt32 = &H3E8
    Public Const Addr_System As UInt32 = &H44C
    Public Const Addr_Input As UInt32 = &H578
    Public Const Addr_Output As UInt32 = &H5DC
    Public Const Addr_Module As UInt32 = &H640
End Module
