Imports System.Drawing
Imports System.Windows.Forms
Imports WindowsControlLibrary
Imports WindowsControlLibrary.MyControls
Imports WindowsControlLibrary.TerminalWorkSheet

''' <summary>
''' 003 Windows Forms controls: each control sits on a shown form (run under xvfb-run),
''' a value is set, its own button is pressed, and the event or result is read.
''' </summary>
Public Class ControlsTests
    Implements IDisposable

    ' Exceptions thrown in a control's own handlers or painting. Without a ThreadException handler
    ' Mono shows its error dialog and the test hangs; the test fails instead.
    Private Shared ReadOnly uiErrors As New List(Of Exception)

    ''' <summary>
    ''' Runs once, before the first test instance is built, so the handler is attached a single time
    ''' for the whole class; every instance adds to and reads the same list, which is why each
    ''' access takes the same lock that Dispose uses.
    ''' </summary>
    Shared Sub New()
        AddHandler Application.ThreadException, Sub(s, e)
                                                    SyncLock uiErrors
                                                        uiErrors.Add(e.Exception)
                                                    End SyncLock
                                                End Sub
    End Sub

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, so resetting the
    ''' shared list and counter here makes Dispose judge only the errors and boxes of the test that
    ''' just ran.
    ''' </summary>
    Public Sub New()
        SyncLock uiErrors
            uiErrors.Clear()
        End SyncLock
        messageBoxes = 0
        ' Started before the control is made: its designer code can already open a box.
        AddHandler watchdog.Tick, Sub(s, e) CloseMessageBoxes()
        ' A Windows Forms timer ticks only while messages are pumped; a modal box runs its own
        ' message loop, so the tick still fires while the box is open, and CloseMessageBoxes shuts
        ' it within about 50 ms.
        watchdog.Start()
    End Sub

    ''' <summary>
    ''' Instance field, so each test owns its timer; field initializers run before the constructor
    ''' body, so the timer already exists when the Tick handler is attached.
    ''' </summary>
    Private ReadOnly watchdog As New System.Windows.Forms.Timer With {.Interval = 50}

    ''' <summary>
    ''' The timer is disposed first so no box is counted while the checks run; the error message
    ''' joins every collected exception on its own line, so all of them show when the test fails. If
    ''' the box count is not zero, the exception check is not reached.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        watchdog.Dispose()
        Assert.Equal(0, messageBoxes)
        SyncLock uiErrors
            Assert.True(uiErrors.Count = 0, String.Join(Environment.NewLine, uiErrors))
        End SyncLock
    End Sub

    ' Message boxes the controls' own Catch blocks open (MsgBox appError); a UI timer closes
    ' them so a test cannot hang on a modal box, and counts them here.
    Private Shared messageBoxes As Integer

    ''' <summary>
    ''' OpenForms is copied with ToList because closing a form removes it from that collection while
    ''' it is being walked. A form counts as a message box when its type name contains "MessageBox";
    ''' each one found is counted once and closed.
    ''' </summary>
    Private Shared Sub CloseMessageBoxes()
        For Each fm In Application.OpenForms.Cast(Of Form)().ToList()
            If fm.GetType().Name.Contains("MessageBox") Then
                messageBoxes += 1
                fm.Close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sizes the form to fit the control with a 20 px margin and a floor of 300 by 100; for
    ''' example, an 80 by 30 button gets a 320 by 120 client area. Show followed by DoEvents creates
    ''' the handles and runs the load events before the test touches the control. The caller's Using
    ''' disposes the form together with the control it holds.
    ''' </summary>
    Private Shared Function Host(ctl As Control) As Form
        Dim f As New Form With {.StartPosition = FormStartPosition.Manual, .ShowInTaskbar = False,
                                .ClientSize = New Size(Math.Max(ctl.Width, 300) + 20, Math.Max(ctl.Height, 100) + 20)}
        f.Controls.Add(ctl)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Shared Function Find(Of T As Control)(root As Control, name As String) As T
        ' True searches every nested child, so a box inside a group or panel is still found by
        ' name.
        Dim found = root.Controls.Find(name, True)
        Assert.NotEmpty(found)
        ' Only the first match is used; if it is not a T, CType throws and the test fails there.
        Return CType(found(0), T)
    End Function

    ''' <summary>
    ''' ButtonModi toggles the control: the first click opens the boxes for editing, and the second
    ''' confirms them, raises ValueChanged with the values and locks the boxes again. The values are
    ''' set through the control's public properties rather than typed.
    ''' </summary>
    <Fact>
    Public Sub Gate_ModifyThenConfirm_RaisesValueChangedWithTheBoxes()
        Dim gate As New UserControlGate
        Using f = Host(gate)
            Dim got As GateCfg = Nothing
            AddHandler gate.ValueChanged, Sub(s, cfg) got = cfg
            Dim modi = Find(Of Button)(gate, "ButtonModi")
            Assert.False(Find(Of TextBox)(gate, "TextBoxCommAddr").Enabled)
            modi.PerformClick()
            Assert.True(Find(Of TextBox)(gate, "TextBoxCommAddr").Enabled)
            gate.AppCommAddr = "127.0.0.1"
            gate.AppCommPort = 9001
            gate.AppTransMitServerIP = "127.0.0.2"
            gate.AppTransMitServerPort = 9002
            modi.PerformClick()
            Assert.NotNull(got)
            Assert.Equal("127.0.0.1", got.appCommAddr)
            Assert.Equal(9001, got.AppCommPort)
            Assert.Equal("127.0.0.2", got.AppTransMitServerIP)
            Assert.Equal(9002, got.AppTransMitServerPort)
            Assert.False(Find(Of TextBox)(gate, "TextBoxCommAddr").Enabled)
            ' A blank port is reported through ValueChangedError; the fields stay open to fix it.
            Dim errs As New List(Of String)
            AddHandler gate.ValueChangedError, Sub(s, msg) errs.Add(msg)
            ' Reopens editing, so that the blanked port below is checked on a confirm click.
            modi.PerformClick()
            Find(Of TextBox)(gate, "TextBoxDatabasePort").Text = ""
            modi.PerformClick()
            Assert.Single(errs)
            ' The caption stays the one shown while editing, meaning the rejected confirm left the
            ' control in edit mode.
            Assert.Equal("确定", modi.Text)
            Assert.True(Find(Of TextBox)(gate, "TextBoxCommAddr").Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' Here the values are typed straight into the boxes, some of them masked, so the control's own
    ''' parsing of its text is what produces the typed numbers in the raised config. After the
    ''' confirm, the button shows its non-editing caption again.
    ''' </summary>
    <Fact>
    Public Sub GateGB_TypedValuesAreRaisedOnConfirm()
        Dim gate As New UserControlGateGB
        Using f = Host(gate)
            Dim got As GateCfgGB = Nothing
            AddHandler gate.ValueChanged, Sub(s, cfg) got = cfg
            Dim modi = Find(Of Button)(gate, "ButtonModi")
            modi.PerformClick()
            Find(Of TextBox)(gate, "TextBoxCommAddr").Text = "127.0.0.9"
            Find(Of MaskedTextBox)(gate, "TextBoxCommPort").Text = "7001"
            Find(Of TextBox)(gate, "TextBoxTransMitServerIP").Text = "127.0.0.8"
            Find(Of MaskedTextBox)(gate, "MaskedTextBoxDatabaseServerPort").Text = "1500"
            modi.PerformClick()
            Assert.NotNull(got)
            Assert.Equal("127.0.0.9", got.appCommAddr)
            Assert.Equal(7001, got.AppCommPort)
            Assert.Equal("127.0.0.8", got.AppTransMitServerIP)
            Assert.Equal(1500, got.appDatabaseServerPort)
            Assert.Equal("修改", modi.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GateConverter_SaveRaisesUserSavedWithThePorts()
        Dim conv As New UserControlGateConverter
        Using f = Host(conv)
            ' Nullable because the event passes a structure; HasValue tells whether UserSaved was
            ' raised at all.
            Dim got As StruGateConverterValue? = Nothing
            AddHandler conv.UserSaved, Sub(s, sv) got = sv
            Dim btn = Find(Of Button)(conv, "ButtonModify")
            btn.PerformClick()
            Assert.Equal("保存", btn.Text)
            conv.ListenPort = 6000
            conv.TransIP = "127.0.0.3"
            conv.TransPort = 6001
            conv.TMTransIp = "127.0.0.4"
            conv.TmTransPort = 6002
            btn.PerformClick()
            Assert.True(got.HasValue)
            Assert.Equal(6000, got.Value.listenPort)
            Assert.Equal("127.0.0.3", got.Value.transIP)
            Assert.Equal(6001, got.Value.transPort)
            Assert.Equal("127.0.0.4", got.Value.tmTransIP)
            Assert.Equal(6002, got.Value.tmTransPort)
            ' A cleared port box keeps the control in edit mode and raises nothing.
            btn.PerformClick()
            ' Cleared so that the HasValue check below sees only what the second save raises.
            got = Nothing
            Find(Of MaskedTextBox)(conv, "MaskedTextBoxListenPort").Text = ""
            btn.PerformClick()
            Assert.False(got.HasValue)
            Assert.Equal("保存", btn.Text)
        End Using
    End Sub

    ''' <summary>
    ''' The setter and getter round-trip a value. Reading the low-speed value while its box is empty
    ''' returns 10 and also writes "10" back into the box.
    ''' </summary>
    <Fact>
    Public Sub OilSpeedGate_ReadsTheBoxes_AndFallsBackTo10OnEmpty()
        Dim gate As New UserControlOilSpeedGate
        Using f = Host(gate)
            gate.OilAddGate = 25
            Assert.Equal(CUShort(25), gate.OilAddGate)
            Find(Of MaskedTextBox)(gate, "MaskedTextBoxLowSpeedGate").Text = ""
            Assert.Equal(CUShort(10), gate.LowSpeedGate)
            Assert.Equal("10", Find(Of MaskedTextBox)(gate, "MaskedTextBoxLowSpeedGate").Text)
        End Using
    End Sub

    ''' <summary>
    ''' Same modify-then-confirm toggle as the gate control. The second part checks that a trailing
    ''' space survives in the box during editing but is absent from the confirmed DBUsername, and
    ''' that a cleared port is confirmed as 0; Dispose then checks that no message box was counted.
    ''' </summary>
    <Fact>
    Public Sub Comm_ModifyThenConfirm_RaisesValueChanged()
        Dim comm As New UserControlComm
        Using f = Host(comm)
            Dim got As CommCfg = Nothing
            AddHandler comm.valueChanged, Sub(s, cfg) got = cfg
            Dim modi = Find(Of Button)(comm, "ButtonModi")
            modi.PerformClick()
            comm.CommAddr = "127.0.0.5"
            comm.CommPort = 5001
            comm.DBAddr = "127.0.0.6"
            comm.DBUsername = "sa"
            modi.PerformClick()
            Assert.NotNull(got)
            Assert.Equal("127.0.0.5", got.CommAddr)
            Assert.Equal(5001, got.CommPort)
            Assert.Equal("127.0.0.6", got.DBAddr)
            Assert.Equal("sa", got.DBUsername)
            ' A space just typed stays in the box; a port box cleared to type anew opens no error box.
            modi.PerformClick()
            Dim user = Find(Of TextBox)(comm, "TextBoxDBUsername")
            user.Text = "sa "
            Assert.Equal("sa ", user.Text)
            Find(Of MaskedTextBox)(comm, "TextBoxCommPort").Text = ""
            modi.PerformClick()
            Assert.Equal("sa", got.DBUsername)
            Assert.Equal(0, got.CommPort)
        End Using
    End Sub

    <Fact>
    Public Sub ComList_ListsThePorts_AndReportsOneItCannotOpen()
        ' Mono opens only real serial devices: on /dev/null its termios ioctl fails, so the open
        ' goes down the control's error path: RecError, and the control stays closed.
        Dim ports As New UserControlComList
        Using f = Host(ports)
            ' The combo box must list exactly the names the platform reports, in the same order.
            Dim names = New Microsoft.VisualBasic.Devices.Ports().SerialPortNames.ToArray()
            Assert.Equal(names, Find(Of ComboBox)(ports, "ComboBoxComList").Items.Cast(Of String)().ToArray())
            Dim errors As New List(Of String)
            Dim states As New List(Of Boolean)
            AddHandler ports.RecError, Sub(s, msg) errors.Add(msg)
            ' Collects every status change, so the Empty check below proves the failed open never
            ' reported the port as opened.
            AddHandler ports.portStatusChanged, Sub(s, name, status, sp) states.Add(status)
            Dim oc = Find(Of Button)(ports, "ButtonOC")
            ports.PortName = "/dev/null"
            oc.PerformClick()
            Assert.Single(errors)
            Assert.Empty(states)
            Assert.False(ports.Port().IsOpen)
            ' The caption and the enabled baud-rate box both show that the control went back to
            ' its closed state after the error.
            Assert.Equal("打开", oc.Text)
            Assert.True(Find(Of ComboBox)(ports, "ComboBoxBaudrate").Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' Index 1 spans yesterday from midnight to 23:59:59; for example, if today is day D, the start
    ''' is D-1 at 00:00:00 and the end is D-1 at 23:59:59. The event's EndTime must match the
    ''' control's own EndTime.
    ''' </summary>
    <Fact>
    Public Sub DateTimePicker_ChoosingYesterday_GivesItsRange()
        Dim picker As New UserControlDateTimePicker
        Using f = Host(picker)
            Dim last As MyEventArgs = Nothing
            AddHandler picker.MyValueChange, Sub(s, e) last = e
            Find(Of ComboBox)(picker, "ComboBoxList").SelectedIndex = 1   ' 昨天
            ' Pumps pending messages before the times are read.
            Application.DoEvents()
            Dim y = Now.Date.AddDays(-1)
            Assert.Equal(y, picker.StartTime)
            Assert.Equal(y.AddHours(23).AddMinutes(59).AddSeconds(59), picker.EndTime)
            Assert.NotNull(last)
            Assert.Equal(picker.EndTime, last.EndTime)
            Assert.Contains("从" & y.ToString("yyyy年MM月dd日") & "00时00分开始", picker.ReportTotalString)
            ' An end before the start is moved to three days after the start.
            picker.EndTime = y.AddDays(-5)
            ' Worked case: an end of y minus 5 days is before the start y, so it becomes y plus 3
            ' days.
            Assert.Equal(y.AddDays(3), picker.EndTime)
            ' The last-week preset covers seven calendar days, today included.
            Find(Of ComboBox)(picker, "ComboBoxList").SelectedIndex = 4   ' 最近一周
            Application.DoEvents()
            ' A start six days back plus today makes the seven days.
            Assert.Equal(Now.Date.AddDays(-6), picker.StartTime)
        End Using
    End Sub

    <Fact>
    Public Sub DisplayMonitor_CheckBoxShowsTheColumn()
        Dim dm As New UserControlDisplayMonitor
        Using f = Host(dm)
            Dim before = dm.appcolLongtitudeShow
            ' Toggles against the current value, so the test holds whatever the checkbox starts
            ' at.
            Find(Of CheckBox)(dm, "CheckBoxcolLongtitude").Checked = Not before
            Assert.Equal(Not before, dm.appcolLongtitudeShow)
        End Using
    End Sub

    <Fact>
    Public Sub LongTimeControl_StandardModeParameterString()
        Dim lt As New UserControlLongTimeControl
        Using f = Host(lt)
            Find(Of CheckBox)(lt, "CheckBoxZhou1").Checked = True
            Find(Of CheckBox)(lt, "CheckBoxZhou3").Checked = True
            Find(Of MaskedTextBox)(lt, "MaskedTextBoxZhou1").Text = "0830"
            ' The string is a leading field, seven day flags (Zhou1 and Zhou3 set here), and then
            ' seven four-digit times joined without separators. Only day 1 has a time, so the
            ' string is 0830 followed by six 0000 groups, 28 digits in all.
            Assert.Equal("1,1,0,1,0,0,0,0,0830" & String.Concat(Enumerable.Repeat("0000", 6)), lt.GetParaSet())
            ' A partly filled box still gives four digits, so the days after it keep their place.
            Find(Of MaskedTextBox)(lt, "MaskedTextBoxZhou2").Text = "083"
            ' The day 2 flag stays 0, but its time still fills the second group.
            Assert.Equal("1,1,0,1,0,0,0,0,08300830" & String.Concat(Enumerable.Repeat("0000", 5)), lt.GetParaSet())
        End Using
    End Sub

    ''' <summary>
    ''' Same toggle pattern. A cleared TCP port box is confirmed as 0, and Dispose checks that no
    ''' message box was counted along the way.
    ''' </summary>
    <Fact>
    Public Sub Transmit_ModifyThenConfirm_RaisesValueChanged()
        Dim tr As New UserControlTransmit
        Using f = Host(tr)
            Dim got As CommCfgFuJian = Nothing
            AddHandler tr.valueChanged, Sub(s, cfg) got = cfg
            Dim modi = Find(Of Button)(tr, "ButtonModi")
            modi.PerformClick()
            tr.TransmitserverIP = "127.0.0.7"
            tr.TransmitServerTcp1 = 7101
            tr.ClientID = "c01"
            modi.PerformClick()
            Assert.NotNull(got)
            Assert.Equal("127.0.0.7", got.TransmitServerIP)
            Assert.Equal(7101, got.transmitServerTcp1)
            Assert.Equal("c01", got.ClientID)
            ' A port box cleared to type anew opens no error box.
            modi.PerformClick()
            Find(Of MaskedTextBox)(tr, "MaskedTextBoxTransmitServerTCP1").Text = ""
            modi.PerformClick()
            Assert.Equal(0, got.transmitServerTcp1)
        End Using
    End Sub

    ''' <summary>
    ''' Same toggle pattern as UserControlTransmit, with the remote port cleared on the second
    ''' confirm.
    ''' </summary>
    <Fact>
    Public Sub TransmitHeNan_ModifyThenConfirm_RaisesValueChanged()
        Dim tr As New UserControlTransmitHeNan
        Using f = Host(tr)
            Dim got As CommCfgHeNan = Nothing
            AddHandler tr.valueChanged, Sub(s, cfg) got = cfg
            Dim modi = Find(Of Button)(tr, "ButtonModi")
            modi.PerformClick()
            tr.RemoteserverIP = "127.0.0.10"
            tr.RemoteServerPort = 7201
            tr.ConnCode = 1234
            modi.PerformClick()
            Assert.NotNull(got)
            Assert.Equal("127.0.0.10", got.RemoteServerIP)
            Assert.Equal(7201, got.RemoteServerPort)
            Assert.Equal(1234, got.ConnCode)
            ' A port box cleared to type anew opens no error box.
            modi.PerformClick()
            Find(Of MaskedTextBox)(tr, "MaskedTextBoxRemoteServerTCP1").Text = ""
            modi.PerformClick()
            Assert.Equal(0, got.RemoteServerPort)
        End Using
    End Sub

    <Fact>
    Public Sub UserConfig_CheckBoxEnablesTheConfig()
        Dim uc As New UserControlUserConfig
        Using f = Host(uc)
            ' The header set through the property must appear in its text box, and the checkbox
            ' must drive UserConfigIsEnable.
            uc.UserConfigHeader = "ACC"
            Find(Of CheckBox)(uc, "CheckBoxIsEnable").Checked = True
            Assert.True(uc.UserConfigIsEnable)
            Assert.Equal("ACC", Find(Of TextBox)(uc, "TextBoxUserCfgHeader").Text)
        End Using
    End Sub

    <Fact>
    Public Sub WorkSheet_UpdateStoresThePoint_AndSyncRaisesItsEvent()
        Dim ws As New UserControlWorkSheet
        Using f = Host(ws)
            ' Day index 2 and point index 3 choose which stored entry the update writes.
            Find(Of ComboBox)(ws, "ComboBoxWorkDay").SelectedIndex = 2
            Find(Of ComboBox)(ws, "ComboBoxWorkDayPoint").SelectedIndex = 3
            Find(Of ComboBox)(ws, "ComboBoxStartTime").SelectedIndex = 24   ' 08:00
            Find(Of MaskedTextBox)(ws, "MaskedTextBoxWorkTime").Text = "45"
            Find(Of Button)(ws, "ButtonUpdateData").PerformClick()
            ' The start time is stored as four digits without a colon, and the grid row for the
            ' same point shows it as 08:00. SelectedWorkDay reads 3 after combo index 2 is chosen.
            Dim p = ws.GetWorkDayData()(2).workSheetPoint(3)
            Assert.Equal("0800", p.StartTime)
            Assert.Equal(CUShort(45), p.WorkTime)
            Assert.Equal(3, ws.SelectedWorkDay)
            Assert.Equal("08:00", Find(Of DataGridView)(ws, "DataGridViewWorkSheetList").Rows(3).Cells(2).Value)
            Dim synced = False
            ' The handler is attached only after the update, so only the sync button's click can
            ' set the flag.
            AddHandler ws.SyncWithServer, Sub(s) synced = True
            Find(Of Button)(ws, "ButtonSyncWithServer").PerformClick()
            Assert.True(synced)
        End Using
    End Sub

    ''' <summary>
    ''' OK parses the longitude and latitude text into Single values; 113.5 and 22.25 are exact in
    ''' binary, so direct equality holds. A later Cancel click leaves the raised input with BtnOk
    ''' False.
    ''' </summary>
    <Fact>
    Public Sub ManualInputPoint_OkRaisesTheTypedPoint()
        Dim dlg As New UserControlmanulInputPointDialog
        Using f = Host(dlg)
            Dim got As UserControlmanulInputPointDialog.ManulInput = Nothing
            AddHandler dlg.valueChanged, Sub(s, v) got = v
            Find(Of TextBox)(dlg, "TextBoxPtName").Text = "站点A"
            Find(Of TextBox)(dlg, "TextBoxLng").Text = "113.5"
            Find(Of TextBox)(dlg, "TextBoxLat").Text = "22.25"
            Find(Of Button)(dlg, "OK_Button").PerformClick()
            Assert.NotNull(got)
            Assert.True(got.BtnOk)
            Assert.Equal("站点A", got.ptname)
            Assert.Equal(113.5F, got.Lng)
            Assert.Equal(22.25F, got.Lat)
            Find(Of Button)(dlg, "Cancel_Button").PerformClick()
            Assert.False(got.BtnOk)
        End Using
    End Sub

    <Fact>
    Public Sub YNButton_ShowsTheResourceImages()
        Dim btn As New YNButton With {.Text = "确定", .Size = New Size(80, 30)}
        Using f = Host(btn)
            Dim normal = btn.BackgroundImage
            Assert.NotNull(normal)
            ' OnMouseEnter is protected and there is no real pointer, so it is called through
            ' reflection. NotSame then checks that a different image object replaced the normal
            ' one.
            GetType(Control).GetMethod("OnMouseEnter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(btn, New Object() {EventArgs.Empty})
            Assert.NotNull(btn.BackgroundImage)
            Assert.NotSame(normal, btn.BackgroundImage)
        End Using
    End Sub

    <Fact>
    Public Sub YDataGridView_PaintsItsHeaderWithTheGradient()
        ' A column and a row make the grid draw a column header and a body.
        Dim grid As New YDataGridView With {.Size = New Size(300, 120)}
        grid.Columns.Add("a", "A")
        grid.Rows.Add("1")
        Using f = Host(grid)
            Using bmp As New Bitmap(grid.Width, grid.Height)
                grid.DrawToBitmap(bmp, New Rectangle(0, 0, grid.Width, grid.Height))
                ' The column header cell is filled from white (left) to 241,242,244 (right).
                Dim px = bmp.GetPixel(grid.RowHeadersWidth + 2, 3)
                ' The lower bounds accept any shade along the gradient, from white down to
                ' 241,242,244, with one unit of slack on red.
                Assert.True(px.R >= 240 AndAlso px.G >= 241 AndAlso px.B >= 243, px.ToString())
            End Using
        End Using
    End Sub

End Class
