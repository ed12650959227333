''' <summary>
''' Frames outgoing messages as "##serial,flag,payload\r\n" text and sends them through the injected
''' async TCP client, and parses incoming frames of the same shape in BatchRec. When the client
''' reports a connection, a login request goes out and is resent every 60 seconds until a reply
''' carrying "1" arrives. That reply allows sending, starts a 50-second heartbeat and enables the
''' queue timer. Until then, and always for batch uploads, frames go into a synchronized queue that
''' a 1-second timer drains one frame per tick. SaveQueue and ReadQueue persist the pending frames
''' to a file beside the application and load them back.
''' </summary>
Public Class ClassClientToVeltaRen
    ''' <summary>
    ''' Codes are sent as decimal text. Each server reply is the request code plus 1000: heartbeat 1
    ''' gets 1001, and login 2 gets 1002.
    ''' </summary>
    Enum EnumDataFlag As UInt32
        客户端心跳包 = 1
        服务端对客户端心跳包应答 = 1001
        客户端登录请求 = 2
        服务端对客户端登录请求应答 = 1002
        上传终端原始数据 = 1003

    End Enum
    ''' <summary>
    ''' SaveQueue overwrites this file, and ReadQueue loads it back.
    ''' </summary>
    Private fn As String = My.Application.Info.DirectoryPath & "\queueData.mem"
    Public Const pHeadFlag As String = "##"
    Public Const pEndFlag As String = vbCrLf
    Private tcpClient As ClassTcpClientAsync
    ''' <summary>
    ''' Only an accepted login reply sets this flag. Any non-connected state or a rejected login
    ''' clears it. It gates every frame except login requests.
    ''' </summary>
    Private isCanSendData As Boolean
    Private WithEvents sendHeartTimer As New Timers.Timer
    Private WithEvents sendQueueTimer As New Timers.Timer
    Private isWriteLog As Boolean
    Private servUserName As String
    Private servPwd As String
    ''' <summary>
    ''' Synchronized because Timers.Timer events run on thread-pool threads while other callers
    ''' enqueue. ReadQueue replaces the whole instance.
    ''' </summary>
    Private sendQueue As Queue = Queue.Synchronized(New Queue)
    Private ReadOnly serialLock As New Object

    Private WithEvents sendLoginRequestTimer As New Timers.Timer
    ''' <summary>
    ''' Shared by all frames, including ones that are queued rather than sent, so a queued frame
    ''' keeps the serial it was built with.
    ''' </summary>
    Private serialNo As Integer = 0
    Public Sub New(ByVal tc As ClassTcpClientAsync, ByVal isWriteLog As Boolean, ByVal srvUserName As String, ByVal srvPwd As String)
        tcpClient = tc

        RemoveHandler tc.ConnectedState, AddressOf ClientConnectedState
        AddHandler tc.ConnectedState, AddressOf ClientConnectedState
        With sendHeartTimer
            ' Not started here; the heartbeat runs only after the server accepts a login.
            .Interval = 50000
        End With
        Me.isWriteLog = isWriteLog
        servUserName = srvUserName
        servPwd = srvPwd
        With sendQueueTimer
            .Interval = 1000
        End With
        With sendLoginRequestTimer
            .Interval = 60000
        End With
    End Sub
    '客户端连接状态改变
    Public Sub ClientConnectedState(ByVal o As Object, ByVal cs As TcpClientConnState)
        Try

            With cs
                ' Only the connected state triggers a login. Every other state stops the heartbeat
                ' and blocks sending, so the queue timer switches itself off on its next tick.
                Select Case .SocketConnState
                    Case EnumConnectState.已断开
                        sendHeartTimer.Stop()
                        isCanSendData = False
                    Case EnumConnectState.正在断开
                        sendHeartTimer.Stop()
                        isCanSendData = False
                    Case EnumConnectState.已连接
                        LoginRequest(servUserName, servPwd)
                    Case EnumConnectState.正在连接
                        sendHeartTimer.Stop()
                        isCanSendData = False
                    Case EnumConnectState.正在监听
                        sendHeartTimer.Stop()
                        isCanSendData = False

                End Select
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassClientToVeltaRen_ClientConnectedState")
        End Try
    End Sub
    Private Sub WriteLog(ByVal s As String)
        If isWriteLog Then
            My.Application.Log.WriteEntry(s)

        End If
    End Sub
    '接收到客户端发回的数据，一次接收一个流，将流中的包完整提取
    Public Sub BatchRec(ByVal recData() As Byte)
        Try

            WriteLog("recData:" & BitConverter.ToString(recData))
            ' The shortest possible frame is "##" plus CR LF, which is 4 bytes.
            If recData.Length < 4 Then
                '说明包不完整
                WriteLog("数据太短:" & BitConverter.ToString(recData))
                Exit Sub

            End If
            Dim aLen As Integer = recData.Length
            '检查结尾是否是0D0A
            If recData(aLen - 2) <> 13 Then

                WriteLog("结束标识不对:" & BitConverter.ToString(recData))
                Exit Sub
            End If
            If recData(aLen - 1) <> 10 Then

                WriteLog("结束标识不对:" & BitConverter.ToString(recData))
                Exit Sub
            End If
            ' 35 is the byte for '#'.
            If recData(0) <> 35 Or recData(1) <> 35 Then
                '开头不是##
                Exit Sub
            End If
            ' Drops the two head bytes and the two tail bytes. For example, "##5,1002,1\r\n" is 12
            ' bytes, so 8 bytes from offset 2 give "5,1002,1": serial 5, flag 1002, login result
            ' "1".
            Dim retStr As String = Text.Encoding.UTF8.GetString(recData, 2, recData.Length - 4)
            Dim arr() As String = retStr.Split(","c)
            Dim x As Integer = 0
            ' Fields convert implicitly from text. A non-numeric field, or fewer than three
            ' fields, throws, and the Catch below logs it.
            Dim mySerial As UInt16 = arr(x)
            x += 1
            Dim myFlag As EnumDataFlag = arr(x)
            x += 1
            Dim loginStr As String = arr(x)
            ' Any flag other than the two replies is ignored.
            Select Case myFlag
                Case EnumDataFlag.服务端对客户端登录请求应答
                    WriteLog(String.Format("收到服务端对客户端登录请求应答，{0}发送数据，recdata:{1}", IIf(loginStr = "1", "可以", "不能"), BitConverter.ToString(recData)))
                    ' On acceptance, login retries stop, the heartbeat starts and queued frames
                    ' begin draining. A rejection leaves the retry timer running, so the login is
                    ' sent again after 60 seconds.
                    If loginStr = "1" Then
                        isCanSendData = True
                        sendLoginRequestTimer.Stop()
                        sendHeartTimer.Start()
                        sendQueueTimer.Enabled = True
                    Else
                        isCanSendData = False
                    End If
                Case EnumDataFlag.服务端对客户端心跳包应答

                    WriteLog("收到心跳：" & BitConverter.ToString(recData))
            End Select

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassClientToVeltaRen_BatchRec")
        End Try
    End Sub
    '客户端登录请求
    Public Sub LoginRequest(ByVal userName As String, ByVal pwd As String)
        ' Login frames skip the isCanSendData gate in EscapeBasic. If the socket is not connected,
        ' the frame is dropped rather than queued, and only the retry timer tries again.
        EscapeBasic(EnumDataFlag.客户端登录请求, String.Format("{0},{1}", userName, pwd), False)
        '发送完信息后若60秒钟未收到服务器对自己发送登录请求的返回，再次发送
        sendLoginRequestTimer.Start()

    End Sub
    Public Sub SendHeart()
        EscapeBasic(EnumDataFlag.客户端心跳包, "NOOP", False)
    End Sub
    ''' <summary>
    ''' 发送终端数据，客户端的原始十六进制数据 采用base64算法进行转换
    ''' </summary>
    ''' <param name="oriData808"></param>
    ''' <param name="tid"></param>
    ''' <remarks></remarks>
    Public Sub SendData(ByVal oriData808() As Byte, ByVal tid As String, ByVal isBatchUpload As Boolean)
        Try

            'tid 补充至11位
            If tid.Length > 11 Then
                ' Keeps the last 11 characters; for example, "ABCDEFGHIJKLM" becomes
                ' "CDEFGHIJKLM".
                tid = Right(tid, 11)
            Else
                tid = ModulePacket.StrDup(tid, 11)
            End If
            ' The payload is the id and the Base64 of the raw bytes, separated by a comma.
            EscapeBasic(EnumDataFlag.上传终端原始数据, String.Format("{0},{1}", tid, Convert.ToBase64String(oriData808)), isBatchUpload)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassClientToVeltaRen_SendData")
        End Try
    End Sub
    Private Function GetSerialNo() As UInt16
        SyncLock serialLock
            ' Wraps only after the value passes 65530, so serials run from 1 to 65531. From 65530
            ' the next serial is 65531; from 65531 it resets to 0 and returns 1. This keeps the
            ' value within UInt16.
            If serialNo > 65530 Then
                serialNo = 0
            End If
            Threading.Interlocked.Add(serialNo, 1)
            Return CUShort(serialNo)
        End SyncLock
    End Function

    '基础添加##头 \r\n结尾 并发送
    Private Sub EscapeBasic(ByVal df As EnumDataFlag, ByVal data As String, ByVal isBatchUpload As Boolean)
        Try
            ' The code is formatted to a width of 4 by ModulePacket.StrDup before framing.
            Dim dflag As String = ModulePacket.StrDup(CUInt(df).ToString, 4)

            ' A heartbeat, for example, gives "##<serial>,<flag>,NOOP" followed by CR LF.
            Dim theStr As String = String.Format("{0}{1},{2},{3}{4}", pHeadFlag, GetSerialNo(), dflag, data, pEndFlag)

            ' Login requests cannot wait for isCanSendData, because only their reply sets it.
            If df = EnumDataFlag.客户端登录请求 Then
                If tcpClient.IsConnected Then
                    '客户端登陆请求 可以自动发送
                    tcpClient.Send(theStr)
                    If isWriteLog Then
                        My.Application.Log.WriteEntry(String.Format("发送命令:{0},内容:{1}", [Enum].GetName(GetType(EnumDataFlag), df), theStr))

                    End If

                End If

            Else
                ' Batch uploads are always queued, even when sending is allowed, so they go out at
                ' the queue timer's rate of one per second. Other frames are queued only while
                ' login is pending or the socket is down.
                If isCanSendData And (Not isBatchUpload) And tcpClient.IsConnected Then
                    '发送操作
                    tcpClient.Send(theStr)

                    If isWriteLog Then
                        My.Application.Log.WriteEntry(String.Format("发送命令:{0},内容:{1}", [Enum].GetName(GetType(EnumDataFlag), df), theStr))

                    End If

                Else
                    If isWriteLog Then
                        My.Application.Log.WriteEntry(String.Format("缓存数据，命令:{0},内容:{1}", [Enum].GetName(GetType(EnumDataFlag), df), theStr))

                    End If

                    '数据发送缓存队列
                    sendQueue.Enqueue(theStr)
                    ' Turning the timer on is enough. Its next tick either sends a frame or
                    ' switches it off again.
                    sendQueueTimer.Enabled = True

                End If
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassClientToVeltaRen_EscapeBasic")
        End Try
    End Sub
    '保存缓存中的数据
    Public Sub SaveQueue()
        ' The queue is not cleared, so frames saved here can still be sent later by this instance.
        SaveMemFileFromQueue(fn, sendQueue, "ClassClientToVeltaRen_SaveQueue", IO.FileMode.Create)
        My.Application.Log.WriteEntry(String.Format("保存缓存中数据，共计:{0}条", sendQueue.Count))

    End Sub
    '读取缓存文件至列表
    Public Sub ReadQueue()
        Dim dq As Queue = ReadMemFile2Queue(fn)
        If dq IsNot Nothing Then
            ' Replaces the current queue, so frames enqueued before this call are lost. The timer
            ' is not enabled here; draining starts on the next enqueue or an accepted login.
            sendQueue = Queue.Synchronized(dq)

            My.Application.Log.WriteEntry(String.Format("读取缓存中数据成功，共计:{0}条", sendQueue.Count))
        End If

    End Sub
    Private Sub sendHeartTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles sendHeartTimer.Elapsed
        SendHeart()
    End Sub
    Private Sub sendQueueTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles sendQueueTimer.Elapsed
        Try

            ' Sends one frame per tick, about one per second. The timer switches itself off when
            ' the queue is empty or sending is not allowed. The next queued frame or an accepted
            ' login enables it again.
            If sendQueue.Count > 0 And isCanSendData And tcpClient.IsConnected Then
                '从缓存中取数据，再次发送
                Dim mys As String = CStr(sendQueue.Dequeue)
                tcpClient.Send(mys)
                If isWriteLog Then
                    My.Application.Log.WriteEntry(String.Format("补发数据或批量上传内容:{0}", mys))

                End If

            Else
                sendQueueTimer.Enabled = False
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "sendQueueTimer_Elapsed")
        End Try

    End Sub

    Private Sub sendLoginRequestTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles sendLoginRequestTimer.Elapsed
        ' Keeps firing every 60 seconds until an accepted reply stops it, even while disconnected.
        ' In that case EscapeBasic drops the frame, but the log entry is still written.
        LoginRequest(servUserName, servPwd)
        My.Application.Log.WriteEntry("没有收到登陆确认，再次发送请求")

    End Sub


End Class
