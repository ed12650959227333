' Wraps an asynchronous TCP client that connects, reads in a loop, sends, and reconnects on a
' timer, together with its shared receive-state object and a listener subclass. Connect stores the
' target and calls ConnectDo, which swaps in a fresh TITCP and begins the connect. ConnectCallBack
' then starts ReadCallBack, which re-arms itself after each chunk. SetConnectState is the single
' place that updates recState, the client's connected flag and the reconnect timer, and it raises
' ConnectedState. While the timer runs, each Elapsed tick calls Connect again, so retries repeat
' until 已连接 stops it.
Imports System
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports System.Timers


Public Class ClassTcpClientAsync
    Implements IDisposable

    Dim hashID As Integer '自动生成，用以唯一确定对象在内存中的地址

    Dim createDate As New DateTime '创建的日期

    Dim tryCount As Integer '重试次数
    ''' <summary>
    ''' Reconnect delay in seconds. The constructor always overwrites it, and zero means
    ''' SetConnectState never starts or stops the timer.
    ''' </summary>
    Dim myReconnnectTime As Integer = 10
    Dim WithEvents reConnectTimer As New Timers.Timer


    ''' <summary>
    ''' The interval is seconds times 1000; for example, 5 gives a 5000 ms timer. With zero the
    ''' interval keeps the Timers.Timer default, which is harmless because the timer is then never
    ''' started.
    ''' </summary>
    Sub New(ByVal reConnectTime As Integer)
        '任一参数为零则close无法把ref的值设置为nothing
        Try
            If reConnectTime = 0 Then
                myReconnnectTime = 0
                Me.reConnectTimer.Enabled = False
            Else
                myReconnnectTime = reConnectTime
                Me.reConnectTimer.Interval = reConnectTime * 1000

            End If
            createDate = DateAndTime.Now

            tryCount = 0

            ' hashID, createDate and tryCount are only written into the reconnect log entry.
            hashID = Me.GetHashCode

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTcpClientAsync_New")
        End Try
    End Sub

    Event TimerEscaped(ByVal sender As Object, ByVal tCount As Integer)

    Event DataArrival(ByVal sender As Object, ByVal ar As TcpClientConnState, ByVal data() As Byte)
    Event DataSend(ByVal sender As Object, ByVal ar As Byte())
    Event DataError(ByVal sender As Object, ByVal ex As System.Exception)
    Event ConnectedState(ByVal sender As Object, ByVal connectState As TcpClientConnState)


    ''' <summary>
    ''' One instance is reused across every connect attempt of this object. Its RealBuffer is the
    ''' target of every BeginRead, and it is the sender and argument of DataArrival and
    ''' ConnectedState.
    ''' </summary>
    Dim recState As New TcpClientConnState '用于连接过程中传递参数
    Dim settingIP As String
    Dim settingPort As Integer
    Public ReadOnly Property ConnectingIp As String
        Get
            Return settingIP
        End Get
    End Property
    Public ReadOnly Property ConnectingPort As Integer
        Get
            Return settingPort
        End Get
    End Property

    ''' <summary>
    ''' Because the field is WithEvents, assigning a new TITCP through Client moves the
    ''' clientDispose handler to the new object and detaches it from the old one.
    ''' </summary>
    Dim WithEvents clientValue As New TITCP("ClassTcpClientAsync")
    Public Property Client As TITCP
        Get
            Return Me.clientValue
        End Get
        Set(value As TITCP)
            Me.clientValue = value
        End Set
    End Property


    Dim isConnectValue As Boolean
    Public ReadOnly Property IsConnected As Boolean
        Get

            Return isConnectValue
        End Get

    End Property

    Dim _DnsHost As String = ""
    Public Sub SetDnsHost(ByVal dnsHost As String)
        _DnsHost = Trim(dnsHost)
    End Sub

    ''' <summary>
    ''' 已断开 matches no Case in SetConnectState, so this only records the state and raises
    ''' ConnectedState; a running reconnect timer is left as it was. With isReconnect True,
    ''' Disconnect(True) lets the socket be reused.
    ''' </summary>
    Public Sub CloseConnect(ByVal isReconnect As Boolean)
        Try
            isConnectValue = False

            '15-4-13 关闭socket后改为设置当前连接状态为已断开，否则会导致出错
            SetConnectState(EnumConnectState.已断开)
            If isReconnect = False Then Me.Dispose()
            'socket关闭后，EndSend会抛出异常
            If Not Client.Client Is Nothing Then Client.Client.Disconnect(True)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CloseConnect")
        End Try
    End Sub


    Public Sub Connect(ByVal ip As String, ByVal port As Integer, Optional ByVal timeOut As Boolean = True)

        Try
            ' When a DNS host has been set, the ip argument is ignored and replaced by
            ' GetHostIPaddr's result, and this happens on every timer retry too.
            If _DnsHost.Length > 0 Then ip = GetHostIPaddr(_DnsHost)

            settingIP = ip
            settingPort = port

            ' A FormatException from IPAddress.Parse is not caught in ConnectDo, so it is only
            ' logged here and no state change is raised.
            ConnectDo()

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Connect")
        End Try


    End Sub
    Public Sub Connect(ByVal ip As String, ByVal port As Integer, ByVal localIP As String, ByVal bindPort As Integer, Optional ByVal timeOut As Boolean = True)

        Try
            If _DnsHost.Length > 0 Then ip = GetHostIPaddr(_DnsHost)

            settingIP = ip
            settingPort = port

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConnectBind")
        End Try


    End Sub

    '过程中 socketstate ihashcode都不会变
    Private Sub ConnectDo()

        Try
            Dim ipaddr As IPAddress

            ipaddr = IPAddress.Parse(settingIP)
            ' The new client is assigned before the old one is disposed. A late ConnectCallBack
            ' from the old attempt then sees a mismatch and disposes its own client, and the old
            ' object's clientDispose no longer reaches the handler, so no spurious 已断开 is raised.
            Dim oldClient As TITCP = Me.Client
            Me.Client = New TITCP("ConnectDo")
            If oldClient IsNot Nothing Then oldClient.Dispose()
            With Me.Client
                .NoDelay = True
                ' 正在连接 starts the reconnect timer before BeginConnect. If the connect does not
                ' reach 已连接 within one interval, Elapsed starts another attempt.
                SetConnectState(EnumConnectState.正在连接)

                ' The client itself is the async state so ConnectCallBack can compare it by
                ' reference with Me.Client.
                .BeginConnect(ipaddr, settingPort, New AsyncCallback(AddressOf ConnectCallBack), Me.Client)

            End With

        Catch ex As Net.Sockets.SocketException
            RaiseEvent DataError("Connect Do2", ex)
            SetConnectState(EnumConnectState.无法连接)


        End Try


    End Sub

    Public Sub ConnectCallBack(ByVal ar As IAsyncResult)
        Try
            Dim client As TITCP
            client = CType(ar.AsyncState, TITCP)
            ' Stale attempts are dropped here, so only the latest ConnectDo can set 已连接 or start a
            ' read loop.
            If client IsNot Me.Client Then
                client.Dispose()
                Return
            End If

            '未开始连接且close后 netstream对象销毁
            Dim ns As NetworkStream = client.GetStream

            ' Recover resizes the shared buffer back to 8192 bytes before the first read of this
            ' connection.
            recState.Recover()

            ' A failed connect throws here and lands in the general Catch as 已断开. That does not
            ' stop the timer started by 正在连接, so retries continue.
            client.EndConnect(ar)
            ' The stream is the async state, so ReadCallBack works on this connection's stream
            ' even if Client is later replaced.
            ns.BeginRead(recState.RealBuffer, 0, recState.BufSizeReadOnly, New AsyncCallback(AddressOf ReadCallBack), ns)

            isConnectValue = True

            SetConnectState(EnumConnectState.已连接)


        Catch exP As InvalidOperationException
            'closeconnect中对client调用dispose之后，BeginConnect调用endconnect会返回invalidopearation
            isConnectValue = False
            ' 无法连接 (re)starts the reconnect timer when a delay is configured.
            SetConnectState(EnumConnectState.无法连接)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConnectCallBack")
            isConnectValue = False
            SetConnectState(EnumConnectState.已断开)

        End Try


    End Sub

    Public Sub ReadCallBack(ByVal ar As IAsyncResult)
        '各个阶段均通过判断stream是否仍有效，断开连接则调用close后stream对象hi失效，所以需要检测

        Try
            Dim ns As NetworkStream
            ns = CType(ar.AsyncState, NetworkStream)

            If ns.CanRead Then
                'BeginRead 与EndRead 之间会锁死，close或失去连接返回0
                Dim intReadLen As Integer = ns.EndRead(ar)

                ' Example: a 300-byte read yields bytes with indices 0 to 299 and sets BufferSize
                ' to 300. The next BeginRead still asks for BufSizeReadOnly bytes because the
                ' buffer length is unchanged.
                If intReadLen > 0 Then

                    Dim bytes(0) As Byte
                    '必须把realbuffer也改变大小才能获取到真实长度
                    With recState
                        ReDim Preserve bytes(intReadLen - 1)
                        ' Handlers get their own copy because RealBuffer is overwritten by the
                        ' next BeginRead.
                        Array.Copy(.RealBuffer, 0, bytes, 0, intReadLen)

                        .BufferSize = intReadLen
                    End With

                    RaiseEvent DataArrival(recState, recState, bytes)
                    bytes = Nothing

                    ' The next read is issued only after DataArrival handlers return, so a slow
                    ' handler delays reading from the socket.
                    ns.BeginRead(recState.RealBuffer, 0, recState.BufSizeReadOnly, New AsyncCallback(AddressOf ReadCallBack), ns)
                Else
                    '接收到0字节数据流则判断为断开连接 

                    '服务器close连接时 如果isOpen=false将导致close执行但close连接事件未触发 所以此处也要触发断开事件

                    isConnectValue = False
                    '15-4-13 关闭socket后改为设置当前连接状态为已断开，否则会导致出错
                    SetConnectState(EnumConnectState.已断开)

                End If

            Else
                isConnectValue = False
                '15-4-13 关闭socket后改为设置当前连接状态为已断开，否则会导致出错
                SetConnectState(EnumConnectState.已断开)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadCallBack")
            isConnectValue = False
            SetConnectState(EnumConnectState.已断开)
        End Try
    End Sub

    Private Sub SetConnectState(ByVal conState As EnumConnectState)
        Try
            With recState
                ' recState is pointed at the current client on every state change, so
                ' ConnectedState handlers see the TITCP in use now.
                .Itcp = Me.Client
                Select Case conState
                    Case EnumConnectState.无法连接
                        '服务器端close远程连接时会将存储连接的对象移除

                        .Itcp.SetConnected(False)
                        If myReconnnectTime > 0 Then
                            reConnectTimer.Start()
                        End If

                    Case EnumConnectState.已连接
                        .Itcp.SetConnected(True)
                        If myReconnnectTime > 0 Then
                            reConnectTimer.Stop()
                        End If
                        .Itcp.SetProperty()

                    Case EnumConnectState.正在连接
                        .Itcp.SetConnected(False)
                        If myReconnnectTime > 0 Then
                            reConnectTimer.Start()
                        End If

                End Select
                .SocketConnState = conState

            End With

            RaiseEvent ConnectedState(Me, recState)


        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetConnectState")
            RaiseEvent DataError("SetConnectState", ex)

        End Try

    End Sub


    ''' <summary>
    ''' A Nothing string is ignored. Errors from encoding are swallowed, and send errors are already
    ''' handled inside Send(Byte()).
    ''' </summary>
    Sub SendUtf8(ByVal data As String)
        Try
            If Not data Is Nothing Then
                Send(Encoding.UTF8.GetBytes(data))
            End If

        Catch ex As Exception

        End Try
    End Sub
    '方法内不查询连接状态
    '连接状态由另外的事件判断 2015/3/28 沟通结果
    Public Sub Send(ByVal data As String)
        Try
            ' Encoding.Default is the system's ANSI code page, unlike SendUtf8. A Nothing string
            ' makes GetBytes throw, which ends in 已断开 and DataError.
            Send(Encoding.Default.GetBytes(data))

        Catch ex As Exception
            SetConnectState(EnumConnectState.已断开)
            RaiseEvent DataError("send", ex)
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SENDSTR")


        End Try

    End Sub
    Public Sub Send(ByVal byteData() As Byte)

        ' The socket and byteData are the async state so SendCallBack can end the send on the same
        ' socket and report the exact array sent. A null array throws here and is reported as
        ' 已断开 plus DataError.
        Try
            '不一定是每一次操作socket对象都与底层CLR直接进行通信，需要频繁创建多个socket时影响性能
            'close后重连需新创建多个socket，至少需要进行一次对clr的访问，需要多个socket进行连接时对于Connected
            'https://msdn.microsoft.com/en-us/library/system.net.sockets.socket.connected(v=vs.110).aspx
            Dim sock As Socket = Me.Client.Client
            ' Several sends may be outstanding at once, and each callback carries its own socket
            ' and array.
            sock.BeginSend(byteData, 0, byteData.Length, System.Net.Sockets.SocketFlags.None, New AsyncCallback(AddressOf SendCallBack), New Tuple(Of Socket, Byte())(sock, byteData))
        Catch ex As Exception
            'connected的值更新不及时，调用send时发现未连接，动态调整各个参数且抛出错误
            SetConnectState(EnumConnectState.已断开)
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendByteItcpAsync")
            RaiseEvent DataError("send1", ex)
        Finally

        End Try

    End Sub
    Public Sub SendCallBack(ByVal ar As IAsyncResult)

        Try
            Dim sendState As Tuple(Of Socket, Byte()) = CType(ar.AsyncState, Tuple(Of Socket, Byte()))
            ' An EndSend failure is only logged; it does not change the connection state.
            Dim bytesSend As Integer = sendState.Item1.EndSend(ar)

            If bytesSend > 0 Then
                ' The sent array is passed as both sender and argument, and the event is raised
                ' only when at least one byte was accepted.
                RaiseEvent DataSend(sendState.Item2, sendState.Item2)
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCallBack")

        End Try
    End Sub

#Region "断开与重连"

    ''' <summary>
    ''' Without a SynchronizingObject, Timers.Timer raises Elapsed on a thread-pool thread, so
    ''' reconnects and the events they raise run off the UI thread. tryCount is incremented on every
    ''' tick and is never reset in this class.
    ''' </summary>
    Private Sub reConnectTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles reConnectTimer.Elapsed
        Try
            My.Application.Log.WriteEntry(String.Format("{2}:{3}连接断开或无法连接，{0}秒后重新连接...{1},createDate:{4},tryCount:{5},hashID:{6}", reConnectTimer.Interval / 1000, DateAndTime.Now, settingIP, settingPort, createDate.ToFileTimeUtc, tryCount, hashID))
            tryCount += 1

            Me.Connect(settingIP, settingPort)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "reConnectTimer_Elapsed")
        End Try
    End Sub


#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        Try
            If Not disposedValue Then
                If disposing Then

                    Me.Client.Dispose()

                    Me.reConnectTimer.Enabled = False
                    recState.Dispose()


                End If

            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClientAsyncDispose")
        End Try


        ' disposedValue is set even when cleanup threw, so a second Dispose never retries the
        ' cleanup.
        disposedValue = True
    End Sub


    ' 添加此代码以正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。将清理代码放入上面的 Dispose(disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


#End Region

    ''' <summary>
    ''' Keeps the reported state in step when the current TITCP raises clientDispose, for example
    ''' after the server side closes first.
    ''' </summary>
    Private Sub clientValue_clientDispose(sender As Object, socketHandle As Integer) Handles clientValue.clientDispose
        '服务器端有可能先close 用于同步断开连接状态
        Try
            Me.SetConnectState(EnumConnectState.已断开)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "clientValue_clientDispose")
        End Try

    End Sub
End Class
''' <remarks>在close中无法从lists中移除</remarks>
<Serializable()> _
Public Class TcpClientConnState
    Implements IDisposable

    Dim isDisposingValue As Boolean = False


    Public Sub Dispose() Implements IDisposable.Dispose


        Try
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Every cleanup step sits inside an inner Try, so IsDisposing is set even if releasing the
    ''' buffer or Itcp.Dispose fails.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        Try
            If disposing Then
                Try
                    Array.Resize(Me.RealBuffer, 0)
                    Me.lastEventTimeValue = Nothing
                    Me.BufferSize = 0
                    Me.RealBuffer = Nothing

                    Me.ConnectedCount = 0
                    Me.SocketConnState = 0
                    Me.Itcp.Dispose()

                Catch ex As Exception
                End Try
                Me.IsDisposing = True

            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Property IsDisposing() As Boolean
        Get
            Return isDisposingValue
        End Get
        Set(ByVal Value As Boolean)
            isDisposingValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Also restores an 8192-byte buffer after Dispose has set RealBuffer to Nothing, so one
    ''' instance can serve a new connection.
    ''' </summary>
    Public Sub Recover()
        '如果未进行过初始化 redim会自动分配内存
        If RealBuffer Is Nothing Then
            Dim bytes(0) As Byte
            RealBuffer = bytes

        End If

        Array.Resize(RealBuffer, Me.BufSizeReadOnly)
        Me.BufferSize = Me.BufSizeReadOnly
    End Sub
    Dim SocketConnStateValue As EnumConnectState '连接后建立 ->未连接
    Public Property SocketConnState() As EnumConnectState
        Get
            Return SocketConnStateValue
        End Get
        Set(ByVal Value As EnumConnectState)
            SocketConnStateValue = Value
        End Set
    End Property


    Dim ConnectedCountValue As Integer
    ''' <summary>
    ''' 已连接过的次数
    ''' </summary>
    Public Property ConnectedCount() As Integer
        Get
            Return ConnectedCountValue
        End Get
        Set(ByVal Value As Integer)
            ConnectedCountValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Each new instance owns a placeholder TITCP until SetConnectState replaces it with the
    ''' client's current one.
    ''' </summary>
    Dim itcpValue As New TITCP("SocketConnStateValue")
    Public Property Itcp() As TITCP
        Get
            Return itcpValue
        End Get
        Set(ByVal Value As TITCP)
            itcpValue = Value
        End Set
    End Property

    ''' <summary>
    ''' 保存实时操作的buffer
    ''' </summary>
    Dim realBufferValue As Byte()
    Public Property RealBuffer As Byte()
        Get
            Return realBufferValue
        End Get
        Set(ByVal Value As Byte())
            realBufferValue = Value
        End Set
    End Property

    Dim BufferSizeValue As Integer
    Public Property BufferSize() As Integer
        Get
            Return BufferSizeValue
        End Get
        Set(ByVal Value As Integer)
            BufferSizeValue = Value
        End Set
    End Property
    ''' <summary>
    ''' 传输缓冲大小
    ''' </summary>
    Public ReadOnly Property BufSizeReadOnly As Integer
        Get
            ' Fixed read size used both to allocate RealBuffer and as the count for every
            ' BeginRead.
            Return 8192
        End Get
    End Property

    Dim lastEventTimeValue As New DateTime
    Public Property lastEventTime() As DateTime
        Get
            Return lastEventTimeValue
        End Get
        Set(ByVal Value As DateTime)
            lastEventTimeValue = Value
        End Set
    End Property

    Sub New()
        Me.Recover()
        Me.IsDisposing = False
    End Sub

End Class
Public Class ClassTcpListener
    Inherits TcpListener
    Sub New(ByVal ipaddr As IPAddress, ByVal port As Integer)
        MyBase.New(ipaddr, port)
    End Sub
    Sub New(ByVal localIpE As IPEndPoint)
        MyBase.New(localIpE)
    End Sub

    ''' <summary>
    ''' Exposes TcpListener's protected Active flag, which is True between Start and Stop.
    ''' </summary>
    Function IsActive() As Boolean
        Return MyBase.Active
    End Function

End Class
