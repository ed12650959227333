' Runs a desktop console that logs a user in, loads that user's vehicle group tree, downloads call
' records and speaker voice records from a web service, and plays them either locally or through a
' device on a serial port. Local playback decodes a call record to a temporary .wav file, opens
' it, and sends the same bytes to a speech-conversion service whose text goes to the on-screen
' log. Serial playback is driven by the device: bytes accumulate in recBytes, are cut into
' 0x7E-delimited frames, and each frame is passed to gbPacketManager, whose RecEntireData handler
' answers every play request with the next packet from playVoice. Sequential ("circle") play
' shares isCirclePlay and circlePlayCount across the click handlers and the packet handler,
' advancing the index only when the device acknowledges data. Handlers reached from the serial
' worker thread reach the UI only through the dispatcher helpers WriteLog and SelectNextItem.
Imports System.IO
Imports System.IO.Ports
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports WindowsControlLibrary
Imports WindowsControlLibrary.GBPlatform


''' <summary>
''' MainWindow.xaml 的交互逻辑
''' </summary>
Partial Public Class MainWindow
    ''' <summary>
    ''' Shared deserializer for every JsonDeserializerUzip call on GResult payloads returned by the
    ''' web service.
    ''' </summary>
    Dim jsonHelper As New ClassJSONHelper

    '播放语音相关
    Dim msClient As New cn.drarerex.www.MainService

    ''' <summary>
    ''' Holds the serial playback state queried through IsPlayingNow and IsPlayEnd; its InitOk,
    ''' InitError and UserCancelPlay events are handled below.
    ''' </summary>
    Private WithEvents playVoice As New ClassPlayVoice

    ''' <summary>
    ''' Receives each complete frame from BatchRecEntirePacket and raises RecEntireData, where
    ''' device commands are acted on.
    ''' </summary>
    Private WithEvents gbPacketManager As New ClassGBTerminalPacketManager

    ''' <summary>
    ''' Used here only for its Escap call in SendDataToSerial.
    ''' </summary>
    Dim gbTerminalManager As New ClassGBTerminalMsgManager(False)
    ''' <summary>
    ''' Frame delimiter byte; Find7EIndex and SendDataToSerial use the same value as the literals
    ''' &amp;H7E and 126.
    ''' </summary>
    Dim headFlag As Byte = &H7E
    ''' <summary>
    ''' Passed to Escap together with headFlag on every outgoing frame.
    ''' </summary>
    Dim replaceFlag As Byte = &H7D
    ''' <summary>
    ''' Speech-conversion manager; InitConnect runs at the end of loading, and BatchVoiceConvert is
    ''' called after each local playback.
    ''' </summary>
    Dim voiceManager As New BaiduApi.ClassBaiduVoiceInterfaceManager("YOUR_BAIDU_API_KEY", "YOUR_BAIDU_SECRET_KEY")

    ''' <summary>
    ''' Replaced by each successful tree load; the current list is also handed to
    ''' JsonDeserializerUzip as its second argument.
    ''' </summary>
    Dim groupList As New List(Of ClassGroup)
    Private Sub MainWindow_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
    End Sub
    ''' <summary>
    ''' The main window is hidden while the owned login dialog runs modally; only a confirmed login
    ''' shows the window, stores Userinfo and loads the tree, otherwise the window closes.
    ''' </summary>
    Private Sub MainWindow_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            With My.Log.DefaultFileLogWriter
                .Location = Logging.LogFileLocation.ExecutableDirectory
                .BaseFileName = "solnetroGBlog"
                .LogFileCreationSchedule = Logging.LogFileCreationScheduleOption.Daily
                ' Caps a log file at 500 * 1024 * 1024 bytes, that is 500 MB.
                .MaxFileSize = 500 * 1024 * 1024
                .Append = True
                .AutoFlush = True
                .Delimiter = "---"
                .TraceOutputOptions = TraceOptions.DateTime
            End With
            My.Log.WriteEntry("load")
            ' Ends the application when this window closes, which is how a cancelled login exits
            ' the program.
            Application.Current.ShutdownMode = Windows.ShutdownMode.OnMainWindowClose
            With My.Computer.Ports
                ComboBoxComList.ItemsSource = .SerialPortNames
                ' With no serial ports present, nothing is selected and opening a port is refused
                ' later.
                If .SerialPortNames.Count > 0 Then
                    ComboBoxComList.SelectedIndex = 0
                End If
            End With
            ' Default call-record range is the last 24 hours, ending now.
            dateStart.SelectedDate = DateAdd(DateInterval.Day, -1, Now)
            dateEnd.SelectedDate = Now
            Me.Hide()
            With My.Windows.login
                .ShowInTaskbar = False
                .Owner = Me
                Dim blnok As Boolean = .ShowDialog
                If blnok Then
                    Me.Show()
                    ' Userinfo must be set before LoadTreeViewFromJs, because its CenterSN is the
                    ' query key.
                    Me.Userinfo = .Userinfo
                    LoadTreeViewFromJs()
                Else
                    Me.Close()
                End If
            End With
            voiceManager.InitConnect()
        Catch ex As Exception
            My.Log.WriteException(ex, TraceEventType.Critical, "MainWindow_Loaded")
        End Try

    End Sub
    ''' <summary>
    ''' Fetches the tree for the user's CenterSN, unwraps it with GetWSPacket, and on success
    ''' deserializes it into groupList and binds it through GetBindTree. A Nothing packet, a
    ''' non-success ErrorCode, or an exception are each reported in a message box.
    ''' </summary>
    Public Sub LoadTreeViewFromJs()
        Try
            Dim treejs As String = msClient.GetGroupInfoListTreeByCentersn(Me.Userinfo.CenterSN, False)
            Dim pack As WSPacket = GetWSPacket(treejs)
            If pack IsNot Nothing Then
                If pack.ErrorCode = EnumWsResult.成功 Then
                    groupList = jsonHelper.JsonDeserializerUzip(Of List(Of ClassGroup))(pack.GResult, groupList)
                    With Me.treeViewVehicleList
                        .ItemsSource = GetBindTree(groupList)
                    End With

                Else
                    MsgBox(pack.GResult, MsgBoxStyle.Critical)
                End If
            Else
                MsgBox("解析失败", MsgBoxStyle.Critical)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            My.Log.WriteException(ex, TraceEventType.Critical, "LoadTreeViewFromJs" + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Copied from the login dialog; every web-service query in this window reads its CenterSN.
    ''' </summary>
    Public Property Userinfo As ClassUserInfo

    Private Sub ButtonRefresh_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles ButtonRefresh.Click
        LoadTreeViewFromJs()
    End Sub

    ''' <summary>
    ''' Loads the call records for the selected tree node between the two dates and binds them to
    ''' dgVoiceList. The node's Name is sent as the vehicle identifier.
    ''' </summary>
    Private Sub ButtonDownload_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles ButtonDownload.Click

        Try
            If treeViewVehicleList.SelectedItem Is Nothing Then
                MsgBox("必须选择一个车", MsgBoxStyle.Critical)
                Exit Sub
            End If
            Dim selectclb As ClassTreeBind = treeViewVehicleList.SelectedItem
            ' A node with currentType 0 is rejected with the same message as having no selection,
            ' so only nodes of another type count as vehicles.
            If selectclb.currentType = 0 Then
                MsgBox("必须选择一个车", MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' CDate of an empty date picker throws, and that error is shown and written to the log.
            Dim pack As WSPacket = GetWSPacket(msClient.GetTaxiVoiceCallRecordByDateTid(Me.Userinfo.CenterSN, ModulePacket.ConvertDateToUtcMs(CDate(dateStart.SelectedDate)), ModulePacket.ConvertDateToUtcMs(CDate(dateEnd.SelectedDate)), selectclb.Name))
            ' Unlike the tree load, pack is not checked for Nothing here; a Nothing result ends in
            ' the catch block as an exception message.
            If pack.ErrorCode = EnumWsResult.成功 Then
                Dim list As New List(Of ClassTaxiVoiceCallRecord)
                list = jsonHelper.JsonDeserializerUzip(Of List(Of ClassTaxiVoiceCallRecord))(pack.GResult, list)
                dgVoiceList.ItemsSource = list
            Else
                MsgBox(pack.GResult, MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            My.Log.WriteException(ex, TraceEventType.Critical, "ButtonDownload_Click" + ex.StackTrace)
        End Try
    End Sub

    Private Sub buttonPlayRecord_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Try
            If dgVoiceList.SelectedItem Is Nothing Then
                MsgBox("必须选择一行", MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' The row must be a ClassTaxiVoiceCallRecord; its callData is what gets decoded and
            ' played.
            If TypeOf dgVoiceList.SelectedItem Is ClassTaxiVoiceCallRecord Then
                Dim callRecord As ClassTaxiVoiceCallRecord = dgVoiceList.SelectedItem
                PlaySelectedVOice(callRecord.callData, callRecord.ackVno.Replace("\", "").Replace("/", "") & callRecord.callDate.ToString("yyyyMMddHHmmss"))
            Else
                MsgBox("类型不对", MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            My.Log.WriteException(ex, TraceEventType.Critical, "buttonPlayRecord_Click" + ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Decodes the call data with BatchDecodeAMBE2Wav, writes it to a uniquely named .wav file in
    ''' the temp folder, and opens that file with the shell's default program. It then sends the
    ''' same bytes for speech conversion and writes each returned text line, or the error, to the
    ''' log.
    ''' </summary>
    Public Sub PlaySelectedVOice(ByVal data As Byte(), ByVal fileName As String)
        Try
            Dim wavBytes() As Byte = BatchDecodeAMBE2Wav(data)
            With My.Computer.FileSystem
                Dim tempfile As String = .GetTempFileName
                ' Splits the temp path around its last backslash and last dot. For
                ' "C:\T\tmp1A.tmp", iTemp is 4 and iend is 10, so Mid from position 6 for 5
                ' characters gives "tmp1A".
                Dim iTemp As Integer = tempfile.LastIndexOf("\")
                Dim iend As Integer = tempfile.LastIndexOf(".")
                Dim tempName As String = Mid(tempfile, iTemp + 2, iend - iTemp - 1)
                ' RenameFile takes only the new name, so the zero-byte file created by
                ' GetTempFileName becomes "tmp1A.wav" in the same folder, keeping the name unique.
                .RenameFile(tempfile, tempName & ".wav")
                ' Rebuilds the full path from the first iTemp characters, giving "C:\T\tmp1A.wav"
                ' in the example.
                tempfile = Mid(tempfile, 1, iTemp) & "\" & tempName & ".wav"
                ' Append is False, so the renamed empty file is overwritten with the decoded
                ' audio.
                My.Computer.FileSystem.WriteAllBytes(tempfile, wavBytes, False)
                WriteLog(tempfile, Nothing)
                System.Diagnostics.Process.Start(tempfile)
                Dim startTime As DateTime = Now
                ' The decoded bytes are submitted declared as pcm at a rate of 8000.
                Dim result As BaiduApi.ClassBaiduVoiceConvertResult = voiceManager.BatchVoiceConvert(BaiduApi.EnumBaiduVoiceFormat.pcm, 8000, wavBytes)
                With result
                    If .success Then
                        Dim endTime As DateTime = Now
                        Dim spanTime As Long = (endTime.ToFileTimeUtc - startTime.ToFileTimeUtc) / 10
                        For Each item As String In .result
                            WriteLog(item & vbCrLf, Nothing)
                        Next
                    Else
                        ' Known error numbers are logged by their EnumVoiceErrMsg name; any other
                        ' number falls back to the service's own err_msg text.
                        If [Enum].IsDefined(GetType(BaiduApi.EnumVoiceErrMsg), .err_no) Then
                            WriteLog([Enum].GetName(GetType(BaiduApi.EnumVoiceErrMsg), .err_no) & vbCrLf, Nothing)
                        Else
                            WriteLog(.err_msg & vbCrLf, Nothing)
                        End If
                    End If
                End With
            End With

        Catch ex As Exception
            My.Log.WriteException(ex, TraceEventType.Critical, "PlaySelectedVOice" + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The button caption holds the state: the "open" caption opens the selected port and turns the
    ''' indicator green, and the other caption closes the port if open and turns it red.
    ''' </summary>
    Private Sub buttonOpenCom_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles buttonOpenCom.Click
        Try
            If buttonOpenCom.Content = "打开串口" Then
                If ComboBoxComList.SelectedItem Is Nothing Then
                    MsgBox("必须选择一个串口", MsgBoxStyle.Critical)
                    Exit Sub
                End If
                ellipseOpen.Fill = (New SolidColorBrush(Colors.Green))
                With My.Computer.Ports
                    Try
                        ' Assigning the opened port to the WithEvents field is what attaches the
                        ' DataReceived, ErrorReceived and PinChanged handlers; the line rate is
                        ' fixed at 115200.
                        serialPort = .OpenSerialPort(ComboBoxComList.SelectedItem, 115200)

                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical)
                    End Try
                End With
                buttonOpenCom.Content = "关闭串口"
            Else
                If Not serialPort Is Nothing Then
                    If serialPort.IsOpen Then
                        serialPort.Close()
                    End If
                End If
                buttonOpenCom.Content = "打开串口"
                ellipseOpen.Fill = (New SolidColorBrush(Colors.Red))
            End If
        Catch ex As Exception
            My.Log.WriteException(ex, TraceEventType.Critical, "buttonOpenCom_Click:" + ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Set only in buttonOpenCom_Click; SendDataToSerial checks it for Nothing and IsOpen before
    ''' writing.
    ''' </summary>
    Private WithEvents serialPort As SerialPort
    ''' <summary>
    ''' isCirclePlay makes the end-of-data reply start the next row; circlePlayCount is that row's
    ''' index in dgSpkVoiceList, reset to 0 by Stop.
    ''' </summary>
    Dim isCirclePlay As Boolean = False, circlePlayCount As Integer = 0
    ''' <summary>
    ''' Loads speaker voice records for the user's CenterSN in the chosen range and binds them to
    ''' dgSpkVoiceList.
    ''' </summary>
    Private Sub ButtonSpkVoiceDownload_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles ButtonSpkVoiceDownload.Click
        Try
            Dim span As Double = DateDiff(DateInterval.Hour, dateSpkVoiceStart.SelectedDateTime, dateSpkVoiceEnd.SelectedDateTime)
            ' A span of 90 minutes gives DateDiff 1 and is accepted; 3 hours gives 3 and is
            ' refused.
            If span > 1 Then
                MsgBox("只能下载不大于一小时的数据", MsgBoxStyle.Critical)
                Exit Sub
            End If
            Dim pack As WSPacket = GetWSPacket(msClient.DownloadVoiceDataByUserChannelid(Me.Userinfo.CenterSN, ModulePacket.ConvertDateToUtcMs(dateSpkVoiceStart.SelectedDateTime), ModulePacket.ConvertDateToUtcMs(dateSpkVoiceEnd.SelectedDateTime), False))
            If pack.ErrorCode = EnumWsResult.成功 Then
                Dim list As New List(Of Voice.ClassTaxiVoice)
                list = jsonHelper.JsonDeserializerUzip(Of List(Of Voice.ClassTaxiVoice))(pack.GResult, list)
                dgSpkVoiceList.ItemsSource = list
            Else
                MsgBox(pack.GResult, MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            My.Log.WriteException(ex, TraceEventType.Critical, "ButtonSpkVoiceDownload_Click" + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Plays one selected row through the device. Clearing isCirclePlay first stops the end-of-data
    ''' reply from moving on to another row.
    ''' </summary>
    Private Sub buttonPlayVoiceRecord_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Try
            isCirclePlay = False
            If dgSpkVoiceList.SelectedItem Is Nothing Then
                MsgBox("必须选择一行", MsgBoxStyle.Critical)
                Exit Sub
            End If
            If TypeOf dgSpkVoiceList.SelectedItem Is Voice.ClassTaxiVoice Then
                ' Only one serial playback runs at a time; a second request is refused rather than
                ' queued.
                If playVoice.IsPlayingNow Then
                    MsgBox("正在播放中", MsgBoxStyle.Critical)
                    Exit Sub
                End If
                Dim taxiVoice As Voice.ClassTaxiVoice = dgSpkVoiceList.SelectedItem
                ' InitPlayVoice raises InitOk or InitError, and InitOk sends the play request that
                ' starts the device's packet requests.
                playVoice.InitPlayVoice(taxiVoice.Data)
            Else
                MsgBox("类型不对", MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            My.Log.WriteException(ex, TraceEventType.Critical, "buttonPlayVoiceRecord_Click" + ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Starts sequential play from the selected row, whose index becomes circlePlayCount, or, with
    ''' nothing selected, from the stored index (0 after Stop or at start-up).
    ''' </summary>
    Private Sub ButtonSpkVoiceCirclePlay_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles ButtonSpkVoiceCirclePlay.Click
        Try
            If dgSpkVoiceList.Items.Count = 0 Then
                MsgBox("请先下载语音数据", MsgBoxStyle.Critical)
                Exit Sub
            End If
            If playVoice.IsPlayingNow = True Then
                MsgBox("已在播放，请先停止", MsgBoxStyle.Critical)
                Exit Sub
            End If
            isCirclePlay = True
            If dgSpkVoiceList.SelectedItem IsNot Nothing Then
                circlePlayCount = dgSpkVoiceList.SelectedIndex
                Dim taxiVoice As Voice.ClassTaxiVoice = dgSpkVoiceList.SelectedItem

                playVoice.InitPlayVoice(taxiVoice.Data)
            Else
                Dim taxiVoice As Voice.ClassTaxiVoice = dgSpkVoiceList.Items(circlePlayCount)
                playVoice.InitPlayVoice(taxiVoice.Data)
            End If

        Catch ex As Exception
            My.Log.WriteException(ex, TraceEventType.Critical, "ButtonSpkVoiceCirclePlay_Click" + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Resets sequential play to the first row and cancels playVoice; the device is told to cancel
    ''' in the UserCancelPlay handler when playVoice raises it.
    ''' </summary>
    Private Sub ButtonSpkVoiceCircleStop_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles ButtonSpkVoiceCircleStop.Click
        Try
            isCirclePlay = False
            circlePlayCount = 0
            playVoice.CancelPlayVoice()
        Catch ex As Exception
            My.Log.WriteException(ex, TraceEventType.Critical, "ButtonSpkVoiceCircleStop_Click" + ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Single-argument signature that lets BeginInvoke carry the packed text and bytes to
    ''' WriteLogInvoke.
    ''' </summary>
    Public Delegate Sub WriteLogStr(ByVal o As Object)
    ''' <summary>
    ''' DataReceived runs on a worker thread, so log text is marshalled to the UI dispatcher, and
    ''' BeginInvoke queues it without waiting, as closing the port waits for this thread. The
    ''' string and bytes travel as one Object array because the delegate takes a single argument.
    ''' </summary>
    Public Sub WriteLog(ByVal t As String, ByVal b As Byte())
        Dim o As Object = New Object() {t, b}
        ' Already on the UI thread the entry is written at once, so the log keeps the order of the
        ' calls.
        If rtLog.Dispatcher.Thread Is System.Threading.Thread.CurrentThread Then
            WriteLogInvoke(o)
        Else
            rtLog.Dispatcher.BeginInvoke(New WriteLogStr(AddressOf WriteLogInvoke), o)
        End If
    End Sub
    ''' <summary>
    ''' Must run on the log control's thread. Writes a timestamp, "---" and the text, then any bytes
    ''' as dash-separated hex (for {&amp;H7E, &amp;H01}, "7E-01"), then a line break.
    ''' </summary>
    Public Sub WriteLogInvoke(ByVal o As Object)
        Dim t As String = o(0)
        Dim b As Byte() = o(1)
        With rtLog
            .AppendText(String.Format("{0}---{1}", Now.ToString("yyyy-MM-dd HH:mm:ss"), t))
            If Not b Is Nothing Then
                .AppendText(BitConverter.ToString(b))
            End If
            .AppendText(vbCrLf)
        End With
    End Sub

    ''' <summary>
    ''' Signature used to marshal SelectNextItemInvoke to the grid's dispatcher.
    ''' </summary>
    Public Delegate Sub DelSelectNextItem()
    ''' <summary>
    ''' Moves the grid selection to circlePlayCount from any thread, so the highlighted row follows
    ''' the row being played.
    ''' </summary>
    Public Sub SelectNextItem()
        Try
            If dgSpkVoiceList.Dispatcher.Thread Is System.Threading.Thread.CurrentThread Then
                SelectNextItemInvoke()
            Else
                dgSpkVoiceList.Dispatcher.BeginInvoke(New DelSelectNextItem(AddressOf SelectNextItemInvoke))
            End If
        Catch ex As Exception
            My.Log.WriteException(ex, TraceEventType.Critical, "SelectNextItem" + ex.StackTrace)
        End Try
    End Sub
    Public Sub SelectNextItemInvoke()
        With dgSpkVoiceList
            .SelectedIndex = circlePlayCount
        End With
    End Sub

    ''' <summary>
    ''' Serial bytes not yet cut into frames; appended in serialPort_DataReceived and consumed from
    ''' the front by BatchRecBytes.
    ''' </summary>
    Dim recBytes As Byte() = New Byte() {}
    ''' <summary>
    ''' Raised once per complete frame, delimiters included; BatchRecEntirePacket handles it.
    ''' </summary>
    Private Event RecEntirePacket(ByVal sender As Object, ByVal entirePacket As Byte())
    Private Sub BatchRecEntirePacket(ByVal o As Object, ByVal entirePacket As Byte()) Handles Me.RecEntirePacket
        ' Hands the raw frame to gbPacketManager, which reports a complete packet back through
        ' RecEntireData.
        gbPacketManager.BatchRecDataPara(entirePacket, Nothing, "", Nothing)
    End Sub
    ''' <summary>
    ''' 返回7E的索引，找不到返回-1
    ''' </summary>
    Function Find7EIndex(ByVal b As Byte(), ByVal startIndex As Integer) As Integer
        For i = startIndex + 1 To b.Length - 1
            If b(i) = &H7E Then
                Return i
            End If
        Next
        Return -1
    End Function
    '分割并处理字节
    Public Sub BatchRecBytes()
        Try
            Dim fist7Eindex As Integer = Find7EIndex(recBytes, -1)
            If fist7Eindex = -1 Then
                Exit Sub
            End If
            Dim end7Eindex As Integer = Find7EIndex(recBytes, fist7Eindex)
            If end7Eindex = -1 Then
                Exit Sub
            End If
            ' The VB bound end - first makes the length end - first + 1, so both delimiters are
            ' included.
            Dim entireBytes(end7Eindex - fist7Eindex) As Byte
            Array.Copy(recBytes, fist7Eindex, entireBytes, 0, entireBytes.Length)
            RaiseEvent RecEntirePacket(Me, entireBytes)
            If recBytes.Length > end7Eindex + 1 Then
                ' An upper bound of Length - end - 2 gives exactly the Length - end - 1 bytes that
                ' follow the closing delimiter.
                Dim remainBytes(recBytes.Length - end7Eindex - 1 - 1) As Byte
                Array.Copy(recBytes, end7Eindex + 1, remainBytes, 0, remainBytes.Length)
                recBytes = remainBytes
                My.Log.WriteEntry("recBytes:" & BitConverter.ToString(recBytes) & "--remainBytes:" & BitConverter.ToString(remainBytes))
                ' Recursion handles several frames arriving in one read.
                BatchRecBytes()
            Else
                ' The frame ended on the last byte, so nothing remains to keep.
                recBytes = New Byte() {}
            End If
        Catch ex As Exception
            WriteLog(ex.Message, Nothing)
            My.Log.WriteException(ex, TraceEventType.Critical, "BatchRecBytes" + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the serial port's worker thread, so UI output from here goes through WriteLog.
    ''' </summary>
    Private Sub serialPort_DataReceived(sender As System.Object, e As System.IO.Ports.SerialDataReceivedEventArgs) Handles serialPort.DataReceived
        Try
            Select Case e.EventType
                Case SerialData.Chars
                    ' Sized from BytesToRead at this moment; bytes arriving later raise another
                    ' event.
                    Dim newBytes(serialPort.BytesToRead - 1) As Byte
                    ' Read may return fewer bytes than BytesToRead reported; keep only those read.
                    ReDim Preserve newBytes(serialPort.Read(newBytes, 0, newBytes.Length) - 1)
                    Dim reclenth As Integer = recBytes.Length
                    ' Grows recBytes in place and copies the new bytes after the old ones.
                    ReDim Preserve recBytes(recBytes.Length + newBytes.Length - 1)
                    Array.Copy(newBytes, 0, recBytes, reclenth, newBytes.Length)
                    If newBytes.Length > 1 Then
                        ' Index 1 is the byte after the opening delimiter, so the logged command
                        ' name only matches when the read begins at a frame start.
                        WriteLog("收到串口原始包:" & [Enum].GetName(GetType(EnumCmd), newBytes(1)), newBytes)
                    End If

                    ' Frame extraction runs on this same worker thread.
                    BatchRecBytes()
                Case SerialData.Eof
            End Select

        Catch ex As Exception
            My.Log.WriteException(ex, TraceEventType.Critical, "serialPort_DataReceived" + ex.StackTrace)
        End Try

    End Sub
    Private Sub serialPort_ErrorReceived(sender As System.Object, e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles serialPort.ErrorReceived

    End Sub

    Private Sub serialPort_PinChanged(sender As System.Object, e As System.IO.Ports.SerialPinChangedEventArgs) Handles serialPort.PinChanged

    End Sub
    Dim serialProtocol As New ClassSerialProtocol
    ''' <summary>
    ''' Logs the failure together with the rejected voice data as hex.
    ''' </summary>
    Private Sub playVoice_InitError(sender As Object, voiceData As Byte(), errMsg As String, errStack As String) Handles playVoice.InitError
        WriteLog(String.Format("播放初始化错误,errMsg:{0}, errStack:{1}", errMsg, errStack), voiceData)
    End Sub

    ''' <summary>
    ''' Tells the device to start playback: 下行播放请求, empty content, sn 0. The device then pulls data
    ''' through 上行播放请求 commands.
    ''' </summary>
    Private Sub playVoice_InitOk(sender As Object, spList As List(Of ClassSerialProtocol)) Handles playVoice.InitOk
        Dim sp As New ClassSerialProtocol
        With sp
            .cmd = EnumCmd.下行播放请求
            .content = New Byte() {}
            .sn = 0
        End With
        SendDataToSerial(sp)
    End Sub
    ''' <summary>
    ''' Sends 下行播放取消 and ends sequential play, so a late end-of-data reply starts no further row.
    ''' </summary>
    Private Sub playVoice_UserCancelPlay(sender As Object) Handles playVoice.UserCancelPlay
        Dim sp As New ClassSerialProtocol
        With sp
            .cmd = EnumCmd.下行播放取消
            .content = New Byte() {}
            .sn = 0
        End With
        SendDataToSerial(sp)
        isCirclePlay = False
    End Sub
    ''' <summary>
    ''' Serialises the command, passes it to Escap with the two flag bytes, and writes it framed by
    ''' 0x7E (126) at both ends; a 2-byte body {01, 02} goes out as {7E, 01, 02, 7E}. A closed or
    ''' absent port is reported in a message box and nothing is sent.
    ''' </summary>
    Public Sub SendDataToSerial(ByVal sp As ClassSerialProtocol)
        Try
            If Not serialPort Is Nothing Then
                With serialPort
                    If .IsOpen Then
                        Dim b As Byte() = sp.ToBytes
                        gbTerminalManager.Escap(b, 0, headFlag, replaceFlag)
                        Dim data(b.Length + 2 - 1) As Byte
                        Dim i As Integer = 0
                        data(i) = 126
                        i += 1
                        Array.Copy(b, 0, data, i, b.Length)
                        i += b.Length
                        data(i) = 126
                        ' data(1) is the first body byte, logged by its EnumCmd name.
                        WriteLog("向串口发送数据:" & [Enum].GetName(GetType(EnumCmd), data(1)), data)
                        .Write(data, 0, data.Length)

                    Else
                        MsgBox("串口没有打开，请先打开", MsgBoxStyle.Critical)
                    End If
                End With
            Else
                MsgBox("串口没有打开，请先打开", MsgBoxStyle.Critical)
            End If

        Catch ex As Exception
            My.Log.WriteException(ex, TraceEventType.Critical, "SendDataToSerial" & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Acts on each parsed packet from the device. The recBytes parameter shadows the
    ''' receive-buffer field, so inside this handler it is the packet, not the buffer.
    ''' </summary>
    Private Sub gbPacketManager_RecEntireData(sender As Object, recBytes As Byte(), itcp As TITCP, trackManager As ClassTrackTidManager, oriData() As Byte) Handles gbPacketManager.RecEntireData
        Try
            Dim sp As New ClassSerialProtocol
            Dim result As EnumErrorCode = sp.FromBytesNoHead(recBytes)
            ' recBytes(0) is logged as the command byte, so the packet here carries no leading
            ' delimiter.
            WriteLog("处理完整包：" & [Enum].GetName(GetType(EnumCmd), recBytes(0)), recBytes)
            ' CRC, exception and short-length results are dropped without a reply.
            Select Case result
                Case EnumErrorCode.CRC校验错误
                Case EnumErrorCode.异常错误
                Case EnumErrorCode.长度不够
                Case EnumErrorCode.正确
                    ' Device replies are matched after subtracting 0x80, so a reply is recognised
                    ' when its code is the EnumCmd value plus 0x80.
                    Select Case sp.cmd - &H80
                        ' The device finished a clip. In sequential mode, circlePlayCount has
                        ' already been advanced by the data acknowledgement, so this starts that
                        ' row and selects it; started at row 2 and acknowledged, it plays and
                        ' highlights row 3.
                        Case EnumCmd.下行播放数据结束
                            playVoice.EndPlayVoice()
                            If isCirclePlay Then
                                With dgSpkVoiceList
                                    ' Past the last row, nothing more is started and the end of
                                    ' the list is reported.
                                    If circlePlayCount <= .Items.Count - 1 Then
                                        Dim taxiVoice As Voice.ClassTaxiVoice = dgSpkVoiceList.Items(circlePlayCount)
                                        playVoice.InitPlayVoice(taxiVoice.Data)
                                        SelectNextItem()
                                    Else
                                        MsgBox("循环播放已到达最后", MsgBoxStyle.Critical)
                                    End If
                                End With


                            End If

                        Case EnumCmd.上行播放数据包
                        ' The device asks for data. If playing and all data is sent, it gets the
                        ' end command; if not yet playing, BeginPlay supplies the first packet; if
                        ' playing, GetNextPlaySerialProtocol supplies the next one. A Nothing
                        ' packet in either case also ends playback.
                        Case EnumCmd.上行播放请求
                            Dim ret As Boolean = playVoice.IsPlayingNow AndAlso playVoice.IsPlayEnd
                            If ret Then
                                SendEndPlay()
                            Else
                                If playVoice.IsPlayingNow = False Then
                                    Dim sp2 As ClassSerialProtocol = playVoice.BeginPlay
                                    If Not sp2 Is Nothing Then
                                        SendDataToSerial(sp2)
                                    Else
                                        SendEndPlay()
                                    End If
                                Else
                                    My.Log.WriteEntry("查找下一包")
                                    Dim nextSp As ClassSerialProtocol = playVoice.GetNextPlaySerialProtocol
                                    If Not nextSp Is Nothing Then
                                        My.Log.WriteEntry("发送下一包")
                                        SendDataToSerial(nextSp)
                                    Else
                                        My.Log.WriteEntry("发送结束")
                                        SendEndPlay()
                                    End If

                                End If

                            End If

                        ' content(0) holds the acceptance status; an empty content throws and is
                        ' logged by the catch block.
                        Case EnumCmd.下行数据回应
                            Select Case sp.content(0)
                                Case EnumAcceptStatus.成功接收到下行数据
                                    If isCirclePlay Then
                                        ' Only an acknowledged delivery advances sequential play,
                                        ' so a clip the device did not accept is not counted.
                                        circlePlayCount += 1
                                    End If
                                Case EnumAcceptStatus.未成功接收到下行数据
                            End Select
                        Case Else
                            WriteLog("收到未知命令", recBytes)
                    End Select
            End Select

        Catch ex As Exception
            WriteLog(ex.Message, recBytes)
            My.Log.WriteException(ex, TraceEventType.Critical, "BatchRecrecBytes" + ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Tells the device no more data follows: 下行播放数据结束, empty content, sn 0, the same shape as the
    ''' request and cancel commands.
    ''' </summary>
    Sub SendEndPlay()
        Dim sp As New ClassSerialProtocol
        With sp
            .cmd = EnumCmd.下行播放数据结束
            .content = New Byte() {}
            .sn = 0
        End With
        SendDataToSerial(sp)
    End Sub
    ''' <summary>
    ''' Saves the selected call record's raw callData to c:\voice, creating the folder if needed.
    ''' The file is named from ackVno with slashes removed plus AckDate as yyyyMMddHHmmss and
    ''' ".pcm", and an existing file of that name is overwritten.
    ''' </summary>
    Private Sub buttonSaveRecord_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Try
            If dgVoiceList.SelectedItem Is Nothing Then
                MsgBox("必须选择一行", MsgBoxStyle.Critical)
                Exit Sub
            End If
            If TypeOf dgVoiceList.SelectedItem Is ClassTaxiVoiceCallRecord Then
                Dim callRecord As ClassTaxiVoiceCallRecord = dgVoiceList.SelectedItem
                With My.Computer.FileSystem
                    If Not .DirectoryExists("c:\voice") Then
                        .CreateDirectory("c:\voice")
                    End If
                    .WriteAllBytes("c:\voice\" & callRecord.ackVno.Replace("/", "").Replace("\", "") & callRecord.AckDate.ToString("yyyyMMddHHmmss") & ".pcm", callRecord.callData, False)
                End With

            Else
                MsgBox("类型不对", MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            My.Log.WriteException(ex, TraceEventType.Critical, "buttonSaveRecord_Click" + ex.StackTrace)
        End Try
    End Sub

End Class
