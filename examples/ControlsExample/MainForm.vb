Imports WindowsControlLibrary
Imports WindowsControlLibrary.MyControls

''' <summary>
''' 主窗口：一个控件一个选项卡，控件按其设计器布局显示；控件自己的按钮与值变化照其代码工作，
''' 它们发出的事件（以及示例里“读取”按钮读到的属性）逐行写入下方日志。
''' </summary>
Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' The tab control is added before the log list so that WinForms docking fits the bottom-docked
    ''' log first and lets the tabs fill what is left. Swapping the two Add calls would let the tabs
    ''' extend under the log.
    ''' </summary>
    Private ReadOnly tabs As New TabControl With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Long lines, such as hex dumps of received serial bytes, can be scrolled sideways instead of
    ''' being cut off at the list's edge.
    ''' </summary>
    Private ReadOnly logList As New ListBox With {.Dock = DockStyle.Bottom, .Height = 130, .HorizontalScrollbar = True}

    Public Sub New()
        Text = "WindowsControlLibrary 控件示例"
        ClientSize = New Size(900, 680)
        Controls.Add(tabs)
        Controls.Add(logList)

        ' Each block creates one control, attaches handlers that turn the event arguments into one
        ' log line, and then gives the control its own tab. Tabs appear in the order of the AddTab
        ' calls, and SelectTab uses that order for its indexes.
        Dim gate As New UserControlGate
        AddHandler gate.ValueChanged, Sub(s, c) Log("UserControlGate.ValueChanged: 通信服务器 {0}:{1}，本地端口 {2}，转发服务器 {3}:{4}", c.appCommAddr, c.AppCommPort, c.appLocalListenPort, c.AppTransMitServerIP, c.AppTransMitServerPort)
        AddHandler gate.ValueChangedError, Sub(s, e) Log("UserControlGate.ValueChangedError: {0}", e)
        AddTab("网关配置 Gate", gate)

        Dim gateGB As New UserControlGateGB
        AddHandler gateGB.ValueChanged, Sub(s, c) Log("UserControlGateGB.ValueChanged: 通信服务器 {0}:{1}，本地端口 {2}，数据库 {3}:{4}", c.appCommAddr, c.AppCommPort, c.appLocalListenPort, c.appDatabaseServerAddr, c.appDatabaseServerPort)
        AddHandler gateGB.ValueChangedError, Sub(s, e) Log("UserControlGateGB.ValueChangedError: {0}", e)
        AddTab("国标网关 GateGB", gateGB)

        Dim converter As New UserControlGateConverter
        AddHandler converter.UserSaved, Sub(s, v) Log("UserControlGateConverter.UserSaved: 监听 {0}，转发 {1}:{2}，终端转发 {3}:{4}", v.listenPort, v.transIP, v.transPort, v.tmTransIP, v.tmTransPort)
        AddTab("网关转换 GateConverter", converter)

        Dim oil As New UserControlOilSpeedGate
        ' No event is attached here. The extra button reads the four threshold properties of the
        ' captured control only when it is clicked.
        AddTab("油量/速度门限 OilSpeedGate", oil, "读取门限", Sub() Log("UserControlOilSpeedGate: 加油 {0}，减油 {1}，超速 {2}，低速 {3}", oil.OilAddGate, oil.OilSubGate, oil.OverSpeedGate, oil.LowSpeedGate))

        Dim comm As New UserControlComm
        AddHandler comm.valueChanged, Sub(s, c) Log("UserControlComm.valueChanged: 通信 {0}:{1}，数据库 {2}:{3} 用户 {4}", c.CommAddr, c.CommPort, c.DBAddr, c.DBPort, c.DBUsername)
        AddTab("通信配置 Comm", comm)

        Dim comList As New UserControlComList
        AddHandler comList.RecError, Sub(s, e) Log("UserControlComList.RecError: {0}", e)
        AddHandler comList.HandShake, Sub(s, h) Log("UserControlComList.HandShake: {0}", h)
        ' The handler ignores the last argument and uses isOpen only to pick the opened or closed
        ' wording.
        AddHandler comList.portStatusChanged, Sub(s, name, isOpen, sp) Log("UserControlComList.portStatusChanged: {0} {1}", name, If(isOpen, "已打开", "已关闭"))
        ' BitConverter.ToString writes each byte as two hex digits joined by hyphens, so bytes
        ' 0x01 and 0xAB are logged as "01-AB".
        AddHandler comList.portDataReceived, Sub(s, e, buff, name) Log("UserControlComList.portDataReceived: {0} {1}", name, BitConverter.ToString(buff))
        AddTab("串口 ComList", comList)

        Dim picker As New UserControlDateTimePicker
        ' ReportTotalString is read from the picker when the event is handled, next to the start
        ' and end times carried by the event.
        AddHandler picker.MyValueChange, Sub(s, e) Log("UserControlDateTimePicker.MyValueChange: {0:yyyy-MM-dd HH:mm:ss} 至 {1:yyyy-MM-dd HH:mm:ss}；{2}", e.StartTime, e.EndTime, picker.ReportTotalString)
        AddTab("日期范围 DateTimePicker", picker)

        Dim display As New UserControlDisplayMonitor
        AddTab("监控列 DisplayMonitor", display, "读取显示列", Sub() Log("UserControlDisplayMonitor: 经度 {0}，纬度 {1}，角度 {2}，终端号 {3}", display.appcolLongtitudeShow, display.appcolLatitudeShow, display.appcolAngleShow, display.appColumnTerminalIDShow))

        Dim longTime As New UserControlLongTimeControl
        AddHandler longTime.UserSelectOk, Sub(s, p) Log("UserControlLongTimeControl.UserSelectOk: {0}", p)
        ' The control's UserSelectOk event is logged, and the button calls GetParaSet on demand,
        ' so both ways of getting the parameters can be compared in the log.
        AddTab("休眠模式 LongTimeControl", longTime, "取参数", Sub() Log("UserControlLongTimeControl.GetParaSet: {0}", longTime.GetParaSet()))

        Dim transmit As New UserControlTransmit
        AddHandler transmit.valueChanged, Sub(s, c) Log("UserControlTransmit.valueChanged: 转发服务器 {0}:{1}/{2}，客户端 {3}", c.TransmitServerIP, c.transmitServerTcp1, c.TransMitserverTcp2, c.ClientID)
        AddTab("数据转发 Transmit", transmit)

        Dim transmitHeNan As New UserControlTransmitHeNan
        AddHandler transmitHeNan.valueChanged, Sub(s, c) Log("UserControlTransmitHeNan.valueChanged: 远程服务器 {0}:{1}，本地端口 {2}，接入码 {3}", c.RemoteServerIP, c.RemoteServerPort, c.localServerPort, c.ConnCode)
        AddTab("河南转发 TransmitHeNan", transmitHeNan)

        Dim userConfig As New UserControlUserConfig
        AddTab("自定义状态 UserConfig", userConfig, "读取", Sub() Log("UserControlUserConfig: 名称 {0}，启用 {1}，1={2}，0={3}", userConfig.UserConfigHeader, userConfig.UserConfigIsEnable, userConfig.userConfigTrue, userConfig.userConfigFalse))

        Dim workSheet As New UserControlWorkSheet
        ' The event carries only the sender, so the handler reads the selected work day and mode
        ' from the control itself at that moment.
        AddHandler workSheet.SyncWithServer, Sub(s) Log("UserControlWorkSheet.SyncWithServer: 工作日 {0}，模式 {1}", workSheet.SelectedWorkDay, workSheet.SetMode)
        AddTab("工作时间表 WorkSheet", workSheet)

        Dim pointDialog As New UserControlmanulInputPointDialog
        AddHandler pointDialog.valueChanged, Sub(s, v) Log("UserControlmanulInputPointDialog.valueChanged: {0} ({1}, {2})，确定={3}", v.ptname, v.Lng, v.Lat, v.BtnOk)
        AddTab("手工输入点 manulInputPoint", pointDialog)

        Dim soundPlayer As New UserControlSoundPlayer
        AddHandler soundPlayer.SoundFileChanged, Sub(s, fn) Log("UserControlSoundPlayer.SoundFileChanged: {0}", fn)
        AddTab("报警声音 SoundPlayer", soundPlayer)

        ' The 420×220 panel holds the button at the top and the grid at y 40 with height 170. The
        ' grid ends at 210, and its 400 width fits inside the panel.
        Dim panel As New Panel With {.Size = New Size(420, 220)}
        Dim ynButton As New YNButton With {.Text = "YNButton", .Location = New Point(0, 0), .Size = New Size(100, 30)}
        AddHandler ynButton.Click, Sub(s, e) Log("YNButton.Click")
        Dim grid As New YDataGridView With {.Location = New Point(0, 40), .Size = New Size(400, 170)}
        grid.Columns.Add("tid", "终端号")
        grid.Columns.Add("vno", "车牌号")
        grid.Rows.Add("13800000001", "粤A12345")
        grid.Rows.Add("13800000002", "粤A67890")
        panel.Controls.Add(ynButton)
        panel.Controls.Add(grid)
        AddTab("MyControls (YNButton, YDataGridView)", panel)
    End Sub

    ''' <summary>
    ''' 控件放在自己的选项卡左上角；给出按钮标题时在控件右侧加一个按钮，按下时执行 onClick。
    ''' </summary>
    Private Sub AddTab(ByVal title As String, ByVal ctl As Control, Optional ByVal buttonText As String = Nothing, Optional ByVal onClick As Action = Nothing)
        ' AutoScroll shows scrollbars when a control's designer size is larger than the visible
        ' tab page.
        Dim page As New TabPage(title) With {.AutoScroll = True}
        ctl.Location = New Point(8, 8)
        page.Controls.Add(ctl)
        If buttonText IsNot Nothing Then
            ' ctl.Right is read only after Location has been set, so a control 300 wide places the
            ' button at 8 + 300 + 16 = 324.
            Dim btn As New Button With {.Text = buttonText, .AutoSize = True, .Location = New Point(ctl.Right + 16, 8)}
            AddHandler btn.Click, Sub(s, e) onClick()
            page.Controls.Add(btn)
        End If
        tabs.TabPages.Add(page)
    End Sub

    ''' <summary>
    ''' An index outside 0 to TabCount − 1 is ignored and leaves the current tab selected.
    ''' </summary>
    Public Sub SelectTab(ByVal index As Integer)
        If index >= 0 AndAlso index < tabs.TabCount Then tabs.SelectedIndex = index
    End Sub

    ''' <summary>
    ''' 串口等事件可能来自其他线程，统一转到界面线程写日志。
    ''' </summary>
    Private Sub Log(ByVal format As String, ByVal ParamArray args As Object())
        ' The timestamp and the text are built on the calling thread, so the logged time is when
        ' the event fired, not when the UI thread gets to it.
        Dim line = Now.ToString("HH:mm:ss ") & String.Format(format, args)
        If logList.InvokeRequired Then
            ' BeginInvoke queues the line without blocking the calling thread. Because of this, a
            ' queued line can appear after a line logged directly on the UI thread later.
            logList.BeginInvoke(New Action(Sub() AddLine(line)))
        Else
            AddLine(line)
        End If
    End Sub

    Private Sub AddLine(ByVal line As String)
        logList.Items.Add(line)
        ' Setting TopIndex to the last item scrolls the list so the newest line is always visible.
        logList.TopIndex = logList.Items.Count - 1
    End Sub
End Class
