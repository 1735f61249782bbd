' The main MDI window of a configuration tool for HAT560, HAT520 and HAT530 controllers. It builds
' a navigation tree in Chinese or English, turns the caption of a clicked node into a child form
' held in the shared fr variable, and shows that form maximized inside itself. Shared settings
' drive everything: InitValue(0) is the model being edited, InitValue(1) the language (0 is
' Chinese) and InitValue(2) the serial port name. Reading and writing a module only set ComCmd
' flags, while TmrMain repeatedly calls MainF.HAT560_Main and mirrors the connection state in the
' status bar and buttons. Config files (.hgm) are name=value text, read into and written from
' IndataConfig.
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Public Class FrmMain

    ''' <summary>
    ''' Gate for TreeView1_AfterSelect. It stays False until FrmMain_load has built the tree, so the
    ''' node selections made while loading open no child form.
    ''' </summary>
    Private LFlag As Boolean = False
    ''' <summary>
    ''' Together with ChildIndex, this records whether the hidden "Data Adjust" page is shown.
    ''' TreeLanguage adds that page only when PNodeIndex = 2 and ChildIndex = 1, so it survives tree
    ''' rebuilds after a language or model change.
    ''' </summary>
    Private PNodeIndex As Integer
    Private ChildIndex As Integer
    Private NetErr As Boolean = False
    ''' <summary>
    ''' Closing the main window raises FrmMain_FormClosing, which saves settings and asks for
    ''' confirmation.
    ''' </summary>
    Private Sub ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Before opening a page, this handler fits the tree to the connected controller
    ''' (Define.MonitorContrName) and closes the current child form. It expands the chosen group and
    ''' collapses the others, then passes the node caption to TreeViewEvents.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If LFlag = False Then Exit Sub

        ' A connected HAT560 needs the second monitoring child (event log). Count < 2 means a tree
        ' built for HAT520/HAT530 left only the display node, so the event log node is added back.
        If Define.MonitorContrName = "HAT560" Then

            If TreeView1.Nodes.Item(1).Nodes.Count < 2 Then
                If InitValue(1) = 0 Then
                    TreeView1.Nodes.Item(1).Nodes.Add("历史记录及模块信息")
                Else
                    TreeView1.Nodes.Item(1).Nodes.Add("Event Log And Module Info")
                End If

            End If

        ElseIf Define.MonitorContrName = "HAT520" Or Define.MonitorContrName = "HAT530" Then
            ' A connected HAT520/HAT530 has no event log, so the second monitoring child is
            ' removed if present.
            If TreeView1.Nodes.Item(1).Nodes.Count > 1 Then
                TreeView1.Nodes.Item(1).Nodes.Item(1).Remove()
            End If
            ' A third root with children is the HAT560 adjust group. It is removed unless the
            ' edited model is HAT560. The HAT520/HAT530 "Data Adjust" root has no children, so it
            ' is kept.
            If (TreeView1.Nodes.Count = 3) Then
                If (TreeView1.Nodes.Item(2).Nodes.Count > 0) And (InitValue(0) <> "HAT560") Then
                    TreeView1.Nodes.Item(2).Remove()
                End If
            End If
        End If
        ' Only one page is open at a time: the previous child form is closed before TreeViewEvents
        ' assigns and shows the next one.
        fr.Close()

        ' Only the HAT560 root captions match here; child captions fall through to TreeViewEvents
        ' unchanged.
        Select Case e.Node.Text
            Case "模块配置", "Edit Config"
                TreeView1.Nodes.Item(0).Expand()
                TreeView1.Nodes.Item(1).Collapse()
            Case "模块监控", "Module Monitoring"
                TreeView1.Nodes.Item(0).Collapse()
                TreeView1.Nodes.Item(1).Expand()
            Case "模块校准", "Module Adjust"
                TreeView1.Nodes.Item(0).Collapse()
                TreeView1.Nodes.Item(1).Collapse()
        End Select
        TreeViewEvents(e.Node.Text)
    End Sub

    ''' <summary>
    ''' Maps a node caption, in either language, to the form for the model in InitValue(0) and shows
    ''' it as a maximized MDI child. A caption with no match, or a case left empty, keeps fr as it
    ''' was.
    ''' </summary>
    Public Sub TreeViewEvents(ByVal TextStr As String)
        ' The title is rebuilt on each call: the model name, then the product version appended
        ' below.
        Me.Text = InitValue(0)

        ' This branches on the edited model, not the connected one. Only the monitoring page also
        ' looks at Define.MonitorContrName, since its values come from the controller actually
        ' connected.
        If InitValue(0) = "HAT560" Then
            Select Case TextStr
                Case "模块配置", "模块设置", "Edit Config", "Module"
                    fr = Frm_Module
                Case "功能设置", "Function"
                    fr = Frm_Func_Set
                Case "系统设置", "System"
                    fr = Frm_System
                Case "定时器设置", "Timers"
                    fr = Frm_Timer
                Case "开关量输入口设置", "Digital Inputs"
                    fr = Frm_Input
                Case "继电器输出口设置", "Relay Outputs"
                    fr = Frm_OutPut
                Case "定时试机", "Timing Commissioning"
                    fr = Frm_Timer_Machine
                Case "用户信息页", "User Page"
                    fr = Frm_DownLoadPic
                Case "模块监控", "远程监控", "Module Monitoring", "Analog Display"
                    ' A connected HAT560 gets Frm_Monitor and a connected HAT520/HAT530 gets
                    ' Frm_Monitor520. Any other name falls back to the edited model; inside this
                    ' HAT560 branch, that fallback always gives Frm_Monitor.
                    If Define.MonitorContrName = "HAT560" Then
                        fr = Frm_Monitor
                    ElseIf Define.MonitorContrName = "HAT520" Or Define.MonitorContrName = "HAT530" Then
                        fr = Frm_Monitor520
                    Else
                        If (InitValue(0) = "HAT560") Then
                            fr = Frm_Monitor
                        Else
                            fr = Frm_Monitor520
                        End If
                    End If

                Case "历史记录及模块信息", "Event Log And Module Info"
                    fr = Frm_Event
                Case "模块校准", "日期/时间", "Module Adjust", "Data/Time"
                    fr = Frm_Calibrate_DataTime
                Case "数据校准", "Data Adjust"
                    fr = Frm_Calibrate_VoltCurrent
            End Select
        Else
            Select Case TextStr
                Case "模块配置", "模块设置", "Edit Config", "Module"
                    fr = Frm_Module520
                ' For HAT520/HAT530, "Function", "Digital Inputs" and the adjust/date captions
                ' assign no form, so fr keeps its previous value.
                Case "功能设置", "Function"

                Case "定时器设置", "Timers"
                    fr = Frm_Timers520
                Case "开关量输入口设置", "Digital Inputs"

                Case "继电器输出口设置", "Relay Outputs"
                    fr = Frm_OutPut530
                Case "电压", "Voltage"
                    fr = Frm_Voltage
                Case "频率", "Frequency"
                    fr = Frm_Frequency
                Case "模块监控", "远程监控", "Module Monitoring", "Analog Display"
                    If Define.MonitorContrName = "HAT560" Then
                        fr = Frm_Monitor
                    Else
                        fr = Frm_Monitor520
                    End If

                Case "历史记录及模块信息", "Event Log And Module Info"
                    fr = Frm_Event
                Case "模块校准", "日期/时间", "Module Adjust", "Data/Time"

                Case "数据校准", "Data Adjust"
                    fr = Frm_Calibrate_VoltCurrent520
            End Select

        End If
        Me.Text += "   V" & Application.ProductVersion
        ' Label1 repeats the page caption, and the child form takes it as its title.
        Me.Label1.Text = TextStr
        fr.Text = TextStr
        fr.AutoScroll = True
        fr.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
        fr.MdiParent = Me
        ' With no control box and a maximized state, the child fills the MDI area, and navigation
        ' happens only through the tree.
        fr.ControlBox = False
        fr.WindowState = FormWindowState.Maximized
        fr.Show()

    End Sub
    ''' <summary>
    ''' Settings are saved before the question is asked, so they are stored even when the user
    ''' cancels. OK runs End, which stops the whole program at once, timers included. Cancel keeps
    ''' the window open.
    ''' </summary>
    Public Sub FrmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Common.SaveConfig()
        Dim r As MsgBoxResult = MsgBox(Common.Info(ParaSet.info_Text.退出), MsgBoxStyle.OkCancel + MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        If (r = MsgBoxResult.Ok) Then
            e.Cancel = False
            End
        ElseIf (r = MsgBoxResult.Cancel) Then
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' A hidden key sequence toggles the "Data Adjust" page. Ctrl+J arrives as a line feed (char
    ''' 10) and adds "J"; Ctrl+Z arrives as char 26 and adds "Z". Any other key clears the buffer,
    ''' and so does a key that arrives while it holds more than three characters. Example: Ctrl+J
    ''' then Ctrl+Z gives "JZ" and toggles the page. Ctrl+Z then Ctrl+J gives "ZJ", which does
    ''' nothing.
    ''' </summary>
    Private Sub FrmMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If (Define.KeyName.Length > 3) Then
            Define.KeyName = ""
        ElseIf (e.KeyChar = vbLf) Then
            Define.KeyName = Define.KeyName & "J"
        ElseIf (e.KeyChar = ChrW(26)) Then
            Define.KeyName = Define.KeyName & "Z"
        Else
            Define.KeyName = ""
        End If
        If (Define.KeyName = "JZ") Then
            ' For HAT560 the page is the second child of the third root. If it is present, it is
            ' removed and the selection moves to the monitoring root. Otherwise it is added and
            ' selected. Setting SelectedNode raises AfterSelect, which opens the matching page.
            If (InitValue(0) = "HAT560") Then
                If (TreeView1.Nodes.Item(2).Nodes.Count > 1) Then
                    TreeView1.Nodes.Item(2).Nodes.Item(1).Remove()
                    TreeView1.SelectedNode = TreeView1.Nodes.Item(1)
                    ChildIndex = 0
                    PNodeIndex = 0
                Else
                    If (InitValue(1) = 0) Then
                        TreeView1.Nodes.Item(2).Nodes.Add("数据校准")
                    Else
                        TreeView1.Nodes.Item(2).Nodes.Add("Data Adjust")
                    End If

                    TreeView1.SelectedNode = TreeView1.Nodes.Item(2).Nodes.Item(1)
                    ChildIndex = 1
                    PNodeIndex = 2
                End If
            Else
                ' For HAT520/HAT530 the page is a third root node, so Count > 2 means it is
                ' currently shown.
                If (TreeView1.Nodes.Count > 2) Then
                    TreeView1.Nodes.Item(2).Remove()
                    ChildIndex = 0
                    PNodeIndex = 0
                Else

                    If (InitValue(1) = 0) Then
                        TreeView1.Nodes.Add("数据校准")
                    Else
                        TreeView1.Nodes.Add("Data Adjust")
                    End If
                    TreeView1.SelectedNode = TreeView1.Nodes.Item(2)
                    ChildIndex = 1
                    PNodeIndex = 2
                End If

            End If

            ' The buffer is cleared after a match, so the next toggle needs a fresh Ctrl+J,
            ' Ctrl+Z.
            Define.KeyName = ""
        End If
    End Sub
    ''' <summary>
    ''' Order matters here. Works and ModelInit prepare data before ComCheck opens a port. The
    ''' language and tree come next. LFlag is turned on only just before the final selection, so
    ''' only that selection opens a page.
    ''' </summary>
    Public Sub FrmMain_load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim k As Integer = 0
        ToolStripTextBox3.BeginUpdate()
        ' Fills the address list with 1..254, the same range ToolStripTextBox3_TextChanged clamps
        ' typed text to.
        For k = 1 To 254
            ToolStripTextBox3.Items.Add(k)
        Next
        ToolStripTextBox3.EndUpdate()

        MainF.Works()
        ModelInit()
        ComCheck()

        If (InitValue(1) = 0) Then
            Me.英文ToolStripMenuItem.Checked = False
            Me.中文ToolStripMenuItem.Checked = True
            Common.changeLanguage("zh-CN", Me)
        Else
            Me.英文ToolStripMenuItem.Checked = True
            Me.中文ToolStripMenuItem.Checked = False
            Common.changeLanguage("en-US", Me)
        End If
        TreeLanguage()
        LFlag = True
        Define.MonitorContrName = InitValue(0)
        ' Fallback for an empty configuration root: it adds a root, forces the model to HAT560 and
        ' hides the config-file box.
        If TreeView1.Nodes.Item(0).Nodes.Count = 0 Then
            If (InitValue(1) = 0) Then
                TreeView1.Nodes.Add("模块配置")
            Else
                TreeView1.Nodes.Add("Edit Config")
            End If
            InitValue(0) = "HAT560"
            ToolStripTextBox4.Text = ""
            ToolStripTextBox4.Visible = False
            ToolStripLabel4.Visible = False
        End If
        TreeView1.Nodes.Item(0).Expand()
        ' Selecting the monitoring root raises AfterSelect with LFlag already True, so the
        ' monitoring page opens on start-up.
        TreeView1.SelectedNode = TreeView1.Nodes.Item(1)

    End Sub

    Private Sub ToolStripTextBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBox3.SelectedIndexChanged
        ' A picked entry sets the module address directly. Typed text goes through the clamping in
        ' the TextChanged handler.
        ModAddr = ToolStripTextBox3.Text
    End Sub

    Private Sub ToolStripTextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBox3.TextChanged
        ' Val gives 0 for non-numeric text, so anything outside 1..254 becomes address 1; typing
        ' 300 or "abc" leaves ModAddr = 1. The text is rewritten only when it differs from the
        ' clamped value, so typing a valid address digit by digit keeps what was typed.
        ModAddr = IIf(((Val(ToolStripTextBox3.Text) > 254) Or (Val(ToolStripTextBox3.Text) < 1)), 1, Val(ToolStripTextBox3.Text))
        If (ToolStripTextBox3.Text <> Trim(Str(ModAddr))) Then
            ToolStripTextBox3.Text = ModAddr
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds both port lists, the toolbar combo and the Port menu, from the serial ports the
    ''' system reports. It restores the saved port in InitValue(2), or else the first port, then
    ''' opens it unless USB_Com is set. Under On Error Resume Next, a failing statement is skipped
    ''' and the next one runs.
    ''' </summary>
    Public Sub ComCheck()
        On Error Resume Next

        端口UToolStripMenuItem.DropDownItems.Clear()
        ToolStripSplitButton1.Items.Clear()
        ToolStripSplitButton1.Items.AddRange(IO.Ports.SerialPort.GetPortNames())
        Dim i As Byte
        For i = 0 To IO.Ports.SerialPort.GetPortNames().GetLongLength(0) - 1
            端口UToolStripMenuItem.DropDownItems.Add(IO.Ports.SerialPort.GetPortNames()(i))
        Next
        If (ToolStripSplitButton1.Items.Count > 0) Then
            ' No saved port name means the first listed port is used.
            If (Len(InitValue(2)) = 0) Then
                ToolStripSplitButton1.SelectedIndex = 0
                端口UToolStripMenuItem.DropDownItems.Item(0).Select()
            Else
                ' The list was just cleared and refilled, so a saved port that no longer exists
                ' leaves SelectedItem as Nothing, and index 0 is used instead. Each change of
                ' selection raises SelectedIndexChanged, which also calls OpenCom.
                ToolStripSplitButton1.SelectedItem = InitValue(2)
                If (ToolStripSplitButton1.SelectedItem Is Nothing) Then
                    ToolStripSplitButton1.SelectedIndex = 0
                End If
            End If
            If (USB_Com = False) Then
                OpenCom()
            End If
        End If
    End Sub

    Private Sub ToolStripSplitButton1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton1.SelectedIndexChanged
        ' The chosen port name becomes the saved setting. "USB" hides the address label and box,
        ' and any other port shows them.
        InitValue(2) = ToolStripSplitButton1.Text
        If InitValue(2) = "USB" Then
            ToolStripLabel3.Visible = False
            ToolStripTextBox3.Visible = False
        Else
            ToolStripLabel3.Visible = True
            ToolStripTextBox3.Visible = True
        End If
        ' The port is reopened on every change of selection.
        OpenCom()
    End Sub

    ''' <summary>
    ''' Copies a Port-menu click into the toolbar combo by index. ComCheck fills both lists in the
    ''' same order, so index i names the same port in each.
    ''' </summary>
    Private Sub 端口UToolStripMenuItem_DropDownItemClicked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 端口UToolStripMenuItem.DropDownItemClicked
        Dim i As Byte
        For i = 0 To 端口UToolStripMenuItem.DropDownItems.Count
            If (端口UToolStripMenuItem.DropDownItems.Item(i).Selected = True) Then
                ToolStripSplitButton1.SelectedIndex = i
                Exit For
            End If
        Next

    End Sub


    Private Sub 端口UToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles 端口UToolStripMenuItem.DropDownOpening
        ' Highlights the menu entry for the port already chosen in the combo before the menu
        ' opens.
        If ToolStripSplitButton1.SelectedIndex >= 0 Then 端口UToolStripMenuItem.DropDownItems.Item(ToolStripSplitButton1.SelectedIndex).Select()
    End Sub

    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        ' The comms error flag is cleared before the rescan, so the next TmrMain tick judges only
        ' the newly opened port.
        Com_Err = False
        ComCheck()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from the model (InitValue(0)) and the language (InitValue(1)). Every
    ''' caption here must match a Case string in TreeViewEvents or TreeView1_AfterSelect exactly, or
    ''' the node opens nothing. HAT560 gets three roots with children. HAT520 gets Module, Timers,
    ''' Voltage and Frequency plus one monitoring child, and HAT530 adds Relay Outputs.
    ''' </summary>
    Public Sub TreeLanguage()
        ' Under Mono, clearing the tree while a root node is selected selects another node and
        ' raises AfterSelect on a half-cleared tree; nothing selected, Clear raises nothing.
        TreeView1.SelectedNode = Nothing
        TreeView1.Nodes.Clear()
        ' Redrawing is suspended until EndUpdate, so the rebuild shows as one change.
        TreeView1.BeginUpdate()
        If (InitValue(0) = "HAT560") Then
            If (InitValue(1) = 0) Then
                TreeView1.Nodes.Add("模块配置")
                With TreeView1.Nodes.Item(0).Nodes
                    .Add("模块设置")
                    .Add("系统设置")
                    .Add("定时器设置")
                    .Add("开关量输入口设置")
                    .Add("继电器输出口设置")
                    .Add("功能设置")
                    .Add("定时试机")
                    .Add("用户信息页")
                End With
                TreeView1.Nodes.Add("模块监控")
                With TreeView1.Nodes.Item(1).Nodes
                    .Add("远程监控")

                    .Add("历史记录及模块信息")
                End With
                TreeView1.Nodes.Add("模块校准")
                TreeView1.Nodes.Item(2).Nodes.Add("日期/时间")
                ' Puts back the hidden "Data Adjust" child when FrmMain_KeyPress last switched it
                ' on.
                If (PNodeIndex = 2) And (ChildIndex = 1) Then
                    TreeView1.Nodes.Item(2).Nodes.Add("数据校准")
                End If
            Else
                TreeView1.Nodes.Add("Edit Config")
                With TreeView1.Nodes.Item(0).Nodes
                    .Add("Module")
                    .Add("System")
                    .Add("Timers")
                    .Add("Digital Inputs")
                    .Add("Relay Outputs")
                    .Add("Function")
                    .Add("Timing Commissioning")
                    .Add("User Page")
                End With
                TreeView1.Nodes.Add("Module Monitoring")
                With TreeView1.Nodes.Item(1).Nodes
                    .Add("Analog Display")
                    .Add("Event Log And Module Info")
                End With
                TreeView1.Nodes.Add("Module Adjust")
                TreeView1.Nodes.Item(2).Nodes.Add("Data/Time")
                If (PNodeIndex = 2) And (ChildIndex = 1) Then
                    TreeView1.Nodes.Item(2).Nodes.Add("Data Adjust")
                End If
            End If

        Else
            If (InitValue(1) = 0) Then
                TreeView1.Nodes.Add("模块配置")
                With TreeView1.Nodes.Item(0).Nodes
                    .Add("模块设置")

                    .Add("定时器设置")

                    .Add("电压")
                    .Add("频率")

                    ' Relay Outputs is offered only for HAT530, which is the one difference from
                    ' HAT520 in this tree.
                    If (InitValue(0) = "HAT530") Then
                        .Add("继电器输出口设置")
                    End If
                End With
                TreeView1.Nodes.Add("模块监控")
                With TreeView1.Nodes.Item(1).Nodes
                    .Add("远程监控")

                End With
                ' For HAT520/HAT530 the page is a root and lands at index 2, which is where
                ' FrmMain_KeyPress looks for it.
                If (PNodeIndex = 2) And (ChildIndex = 1) Then
                    TreeView1.Nodes.Add("数据校准")
                End If

            Else
                TreeView1.Nodes.Add("Edit Config")
                With TreeView1.Nodes.Item(0).Nodes
                    .Add("Module")

                    .Add("Timers")

                    .Add("Voltage")
                    .Add("Frequency")

                    If (InitValue(0) = "HAT530") Then
                        .Add("Relay Outputs")
                    End If
                End With
                TreeView1.Nodes.Add("Module Monitoring")
                With TreeView1.Nodes.Item(1).Nodes
                    .Add("Analog Display")

                End With
                If (PNodeIndex = 2) And (ChildIndex = 1) Then
                    TreeView1.Nodes.Add("Data Adjust")
                End If
            End If
        End If
        TreeView1.EndUpdate()
    End Sub

    ''' <summary>
    ''' The timer is stopped while MainF.HAT560_Main and any message box run, so no tick can start
    ''' inside that work. It is restarted at the end, so the interval counts from the end of each
    ''' pass.
    ''' </summary>
    Private Sub TmrMain_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrMain.Tick

        TmrMain.Stop()

        MainF.HAT560_Main()

        If (Define.ComData_Err = True) Or (Define.Com_Err = True) Then
            ' While comms fail, the handler runs every 500 ms and disables reading and writing.
            ' The status icon alternates each tick as Tag flips between 0 and 1, which makes it
            ' blink once per second.
            TmrMain.Interval = 500
            With ToolStripStatusLabel2
                .Text = Info(ParaSet.info_Text.未连接)
                ToolStripButton1.Enabled = False
                ToolStripButton2.Enabled = False
                写入配置WToolStripMenuItem.Enabled = False
                读取配置RToolStripMenuItem.Enabled = False
                If .Tag = 1 Then
                    .Image = My.Resources.通讯连接
                    .Tag = 0
                Else
                    .Image = My.Resources.通讯故障
                    .Tag = 1
                End If

                .Text = Info(ParaSet.info_Text.通讯失败)
            End With
            ' A read or write that was running loses its progress bar and cancel button when the
            ' link drops.
            If (ComCmd.RModeConfig = True) Or (ComCmd.WConfig = True) Then
                ToolStripProgressBar1.Visible = False
                Button1.Visible = False
            End If
            ToolStripStatusLabel6.Visible = False
        Else
            ' While connected, the handler polls every 5 ms. Writing stays disabled while the open
            ' page is the form named "Frm_实时".
            TmrMain.Interval = 5
            ToolStripStatusLabel2.Text = Info(ParaSet.info_Text.已连接) & " - " & Define.MonitorContrName
            ToolStripStatusLabel2.Image = My.Resources.通讯正常
            ToolStripButton1.Enabled = True
            读取配置RToolStripMenuItem.Enabled = True
            If fr.Name = "Frm_实时" Then
                ToolStripButton2.Enabled = False
                写入配置WToolStripMenuItem.Enabled = False
            Else
                ToolStripButton2.Enabled = True
                写入配置WToolStripMenuItem.Enabled = True
            End If

            ' On the first good connection with a controller name other than "XXX", the user is
            ' asked once whether to read the module's config. OK raises RConfig and sets WorkNum
            ' to 4. FirstConnect is set either way, so in this code the question is not repeated.
            If (Define.FirstConnect = False) And Define.MonitorContrName <> "XXX" Then
                If MsgBox(Info(ParaSet.info_Text.通讯已连接是否读取配置), MsgBoxStyle.OkCancel + MsgBoxStyle.Information) = MsgBoxResult.Ok Then
                    ComCmd.RConfig = True
                    Define.WorkNum = 4
                End If
                Define.FirstConnect = True
            End If

        End If

        TmrMain.Start()
    End Sub

    Private Sub 关于ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 关于ToolStripMenuItem.Click
        ' The main window is disabled so it can't be used while the About window, shown modeless,
        ' is open.
        Me.Enabled = False
        Frm_About.Show()
    End Sub

    Private Sub 操作权限ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 操作权限ToolStripMenuItem.Click
        ' The permission settings open only when the password dialog isn't cancelled and
        ' OperatePower ends up above 0.
        If (InPW.ShowDialog() = Windows.Forms.DialogResult.Cancel) Then Exit Sub
        If (OperatePower > 0) Then
            OperateSet.ShowDialog()
            OperateSet.Close()
        End If
    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click, ToolStripSplitButton2.ButtonClick

    End Sub

    ''' <summary>
    ''' Reads a .hgm file with Input, which returns one comma- or line-delimited field at a time.
    ''' Fields before one starting with "CON" are skipped. That field's text after "=" is the model
    ''' and must be HAT560, HAT520 or HAT530. The first later field starting with "VER" gives the
    ''' version. Every other field stores its text after "=" in IndataConfig, in order from index 0.
    ''' Example: "Module=5" as the first value line sets IndataConfig(0) to "5".
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click, OpenToolStripButton.Click
        Dim OpenDig As New OpenFileDialog()
        Dim Model As String = ""
        Dim Fileversion As String = ""
        Dim File_Num As Integer
        Dim StrT As String = ""
        Dim Config As UInt16 = 0
        OpenDig.Filter = "config.hgm|*.hgm"
        OpenDig.InitialDirectory = IO.Directory.GetCurrentDirectory()
        If OpenDig.ShowDialog(Me) = DialogResult.OK Then
            Dim ff As String = OpenDig.FileName
            ToolStripTextBox4.Text = ff
            ToolStripTextBox4.Visible = True
            ToolStripLabel4.Text = IIf(InitValue(1) = 1, "Config File:", "配置文件：")
            ToolStripLabel4.Visible = True
            Try

                File_Num = FreeFile()
                FileOpen(File_Num, ff, OpenMode.Input)
                While Not EOF(File_Num)
                    Input(File_Num, StrT)
                    If (Model = "") Then
                        If (Trim(StrT).Substring(0, 3).ToUpper() = "CON") Then
                            Model = StrT.Substring(StrT.IndexOf("=") + 1)
                            If Model <> "HAT560" And Model <> "HAT520" And Model <> "HAT530" Then
                                MsgBox(Info(ParaSet.info_Text.文件类型错误), MsgBoxStyle.Exclamation, Info(ParaSet.info_Text.提示))
                                Exit While
                            End If
                        End If
                    Else
                        If (Fileversion = "") AndAlso (Trim(StrT).Substring(0, 3).ToUpper() = "VER") Then
                            Fileversion = StrT.Substring(StrT.IndexOf("=") + 1)
                        Else
                            ' The file's model must equal the model being edited; this is checked
                            ' on each value line. Exit Sub inside Try still runs Finally, so the
                            ' file is closed.
                            If (InitValue(0) <> Model) Then
                                MsgBox(Info(ParaSet.info_Text.文件类型错误), MsgBoxStyle.Exclamation, Info(ParaSet.info_Text.提示))
                                Exit Sub
                            End If
                            StrT = StrT.Substring(StrT.IndexOf("=") + 1)
                            IndataConfig(Config) = StrT
                            Config = Config + 1
                        End If

                    End If
                End While
                If Model = "" Then
                    MsgBox(Info(ParaSet.info_Text.文件类型错误), MsgBoxStyle.Exclamation, Info(ParaSet.info_Text.提示))
                Else
                    ' Toggling fr.Enabled raises the child's EnabledChanged event twice and leaves
                    ' it enabled. ReadWriteFlag tells the direction: True here after loading,
                    ' False in SaveFile before writing.
                    ReadWriteFlag = True
                    fr.Enabled = False
                    fr.Enabled = True
                End If
            Catch ex As Exception
                MsgBox(Info(ParaSet.info_Text.打开文件时出错), MsgBoxStyle.Exclamation, Info(ParaSet.info_Text.提示))
                FileClose(File_Num)
            Finally
                FileClose(File_Num)
            End Try

        End If
    End Sub

    Private Sub 保存SToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存SToolStripMenuItem.Click, SaveToolStripButton.Click
        ' Tries the current file name first. Save As is offered when SaveFile refuses it, for
        ' example when the box is empty after a model change.
        If SaveFile(ToolStripTextBox4.Text) = False Then
            Call 另存为ToolStripMenuItem_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Writes only when the name has at least five characters and ends in ".hgm", in any case.
    ''' Mid(name, Len - 3, 4) takes the last four characters; "a.hgm" has length 5, so Mid starts at
    ''' 2 and gives ".hgm". Otherwise it returns False without touching any file. The names come
    ''' from Fun_Name_init or Fun_Name_init520, filled into GetName just before writing.
    ''' </summary>
    Private Function SaveFile(ByVal FileName As String) As Boolean
        Dim Ffile As Integer
        Dim Num As Integer = 0
        Dim Result As Boolean = False
        If Len(FileName) >= 5 Then
            If LCase(Mid(FileName, Len(FileName) - 3, 4)) = ".hgm" Then
                If (InitValue(0) = "HAT560") Then
                    Fun_Name_init()
                Else
                    Fun_Name_init520()
                End If

                Ffile = FreeFile()
                FileOpen(Ffile, FileName, OpenMode.Output)
                ReadWriteFlag = False
                fr.Enabled = False
                fr.Enabled = True

                ' These two header lines carry the "Con…" and "Ver…" prefixes that
                ' OpenToolStripMenuItem_Click looks for. Print adds no line break, so vbCrLf is
                ' appended explicitly.
                Print(Ffile, "Controller Type=" & InitValue(0) & vbCrLf)
                Print(Ffile, "Version=" & My.Application.Info.Version.ToString() & vbCrLf)

                If (InitValue(0) = "HAT560") Then
                    ' One name=value line per entry, in index order. Reading the file back relies
                    ' on this order, since values are stored by position, not by name.
                    For Num = 0 To HAT560_PY2 - 1
                        Print(Ffile, GetName(Num) & "=" & IndataConfig(Num) & vbCrLf)
                    Next
                Else
                    For Num = 0 To Config_Count - 1
                        Print(Ffile, GetName(Num) & "=" & IndataConfig(Num) & vbCrLf)
                    Next
                End If

                FileClose(Ffile)
                Result = True
            End If

        End If
        Return Result
    End Function
    Private Sub 另存为ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 另存为ToolStripMenuItem.Click
        Dim SaveDlg As New SaveFileDialog()
        With SaveDlg
            .FileName = ""
            .Filter = "config.hgm|*.hgm"
            .InitialDirectory = IO.Directory.GetCurrentDirectory()
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The chosen path goes into the toolbar box, so later plain saves reuse it.
                ToolStripLabel4.Text = IIf(InitValue(1) = 1, "Config File:", "配置文件：")
                ToolStripLabel4.Visible = True
                ToolStripTextBox4.Text = .FileName
                ToolStripTextBox4.Visible = True
                If (SaveFile(ToolStripTextBox4.Text) = True) Then
                    MsgBox(Info(ParaSet.info_Text.文件保存成功), MsgBoxStyle.Exclamation, Info(ParaSet.info_Text.保存))
                Else
                    MsgBox(Info(ParaSet.info_Text.文件类型错误))
                End If

            End If
        End With
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click, 读取配置RToolStripMenuItem.Click
        ' Only raises the ComCmd.RConfig request and resets the progress bar; no port I/O happens
        ' in this handler.
        ComCmd.RConfig = True
        ToolStripProgressBar1.Value = 0
        ToolStripProgressBar1.Visible = True
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click, 写入配置WToolStripMenuItem.Click
        If MsgBox(Info(ParaSet.info_Text.确认将配置写入模块_非专业人员请勿操作), MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, Info(ParaSet.info_Text.警告)) = MsgBoxResult.Ok Then
            ' Writing is refused unless the connected controller reports the same model that is
            ' being edited.
            If Define.MonitorContrName <> InitValue(0) Then
                MsgBox(Info(ParaSet.info_Text.请选择正确的控制器型号), MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            ' These flags are also checked by TmrMain, which hides the progress bar and cancel
            ' button if the link drops during the write.
            ComCmd.RModeConfig = True
            ComCmd.WConfig = True
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Confirming sets CancelFlag to 0; answering Cancel leaves it unchanged.
        If MsgBox(Info(ParaSet.info_Text.确定要取消), MsgBoxStyle.OkCancel + MsgBoxStyle.Question, Info(ParaSet.info_Text.提示)) = MsgBoxResult.Ok Then CancelFlag = 0
    End Sub

    Private Sub 打印PToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打印PToolStripMenuItem.Click
        PrintConfig.ShowPreview()
    End Sub

    Private Sub 中文ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 中文ToolStripMenuItem.Click
        英文ToolStripMenuItem.Checked = False
        中文ToolStripMenuItem.Checked = True
        ' The tree is rebuilt in the new language before the form is translated. Selecting the
        ' config root then raises AfterSelect, which opens its page.
        InitValue(1) = 0
        TreeLanguage()
        Common.changeLanguage("zh-CN", Me)
        TreeView1.Nodes.Item(0).Expand()
        TreeView1.SelectedNode = TreeView1.Nodes.Item(0)
    End Sub

    Private Sub 英文ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 英文ToolStripMenuItem.Click
        英文ToolStripMenuItem.Checked = True
        中文ToolStripMenuItem.Checked = False
        InitValue(1) = 1
        TreeLanguage()
        Common.changeLanguage("en-US", Me)
        TreeView1.Nodes.Item(0).Expand()
        TreeView1.SelectedNode = TreeView1.Nodes.Item(0)
    End Sub

    ''' <summary>
    ''' After confirmation, closes the page, switches the model to HAT560 and reloads defaults
    ''' through ModelInit, which discards the config being edited.
    ''' </summary>
    Private Sub HAT560ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles HAT560ToolStripMenuItem.Click, HAT560ToolStripMenuItem1.Click

        If MsgBox(Info(ParaSet.info_Text.新建), MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, Info(ParaSet.info_Text.警告)) = MsgBoxResult.Ok Then
            fr.Close()
            InitValue(0) = "HAT560"
            ModelInit()
            Me.Text = InitValue(0)
            ToolStripTextBox4.Visible = False
            ToolStripLabel4.Visible = False
            ToolStripTextBox4.Text = ""
            TreeLanguage()
            TreeView1.Nodes.Item(0).Expand()
            TreeView1.SelectedNode = TreeView1.Nodes.Item(0).Nodes.Item(0)
        End If
    End Sub

    Private Sub 模块ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 模块ToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Relies on ModelInit with its default argument to reset the title, the file box and the tree
    ''' for HAT520.
    ''' </summary>
    Private Sub HAT520ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HAT520ToolStripMenuItem.Click, HAT520ToolStripMenuItem1.Click

        If MsgBox(Info(ParaSet.info_Text.新建), MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, Info(ParaSet.info_Text.警告)) = MsgBoxResult.Ok Then
            fr.Close()
            InitValue(0) = "HAT520"
            ModelInit()

        End If
    End Sub


    ''' <summary>
    ''' Same as for HAT520: ModelInit with its default argument resets the defaults, title, file box
    ''' and tree for HAT530.
    ''' </summary>
    Private Sub HAT530ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HAT530ToolStripMenuItem.Click, HAT530ToolStripMenuItem1.Click

        If MsgBox(Info(ParaSet.info_Text.新建), MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, Info(ParaSet.info_Text.警告)) = MsgBoxResult.Ok Then
            fr.Close()
            InitValue(0) = "HAT530"
            ModelInit()

        End If
    End Sub

    ''' <summary>
    ''' Sizes the data arrays for the model, then loads defaults into both IndataConfig and
    ''' ModConfig. HAT560 has HAT560_PY2 (58) config entries; HAT520/HAT530 have
    ''' Config_Count. CopyTo throws if InitConfig is longer than these arrays. BitData, ZJDataTime
    ''' and ModInfo are resized only for HAT560.
    ''' </summary>
    Public Sub ModelInit(Optional ByVal First As Integer = -1)
        ' ReDim without Preserve discards the old contents, so every edited value is replaced by
        ' defaults.
        If (InitValue(0) = "HAT560") Then
            ReDim IndataConfig(HAT560_PY2 - 1)
            ReDim ModConfig(HAT560_PY2 - 1)
            ReDim BitData(HAT560_JianKongBit.总数 - 1)
            ReDim RealTimeData(HAT560_Jiankong.总数 - 1)
            ReDim JZSJData(CompanyJZ.总数 - 1)
            ReDim GetName(HAT560_PY2 - 1)
            ReDim ZJDataTime(HAT560_Adjust.总数 - 1)
            ReDim ModInfo(HAT560_Fun11.总数 - 1)
            IndataConfig_Init()
            AlarmName()
            InitConfig.CopyTo(IndataConfig, 0)
            InitConfig.CopyTo(ModConfig, 0)
        Else
            ReDim IndataConfig(Config_Count - 1)
            ReDim ModConfig(Config_Count - 1)
            ReDim RealTimeData(Monitor.总数 - 1)
            ReDim JZSJData(Adjust_XS.总数 - 1)
            ReDim GetName(Config_Count - 1)
            IndataConfig_Init520()
            InitConfig.CopyTo(IndataConfig, 0)
            InitConfig.CopyTo(ModConfig, 0)

        End If
        ' With First = -1, the default, it also resets the title, clears the file name, rebuilds
        ' the tree and selects the first config page. Any other value only resizes the arrays and
        ' loads defaults. That selection opens a page only once LFlag is True, so during
        ' FrmMain_load it opens nothing.
        If (First = -1) Then
            Me.Text = InitValue(0)
            ToolStripTextBox4.Visible = False
            ToolStripLabel4.Visible = False
            ToolStripTextBox4.Text = ""
            TreeLanguage()
            TreeView1.Nodes.Item(0).Expand()
            TreeView1.SelectedNode = TreeView1.Nodes.Item(0).Nodes.Item(0)
        End If
    End Sub

End Class
