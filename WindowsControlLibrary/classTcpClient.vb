''' <summary>
'''  TCPClient类
''' </summary>
Public Class ClassTcpClient
    Implements IDisposable
    Public Event TimerEscaped(ByVal sender As Object, ByVal tCount As Integer)
    ''' <summary>
    '''  ''' 数据到达事件
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="ar">本次发生数据到达事件的TCP客户端连接状态数据类实例</param>
    ''' <param name="data">发生数据到达的字节数组</param>
    ''' <remarks></remarks>
    Public Event DataArrival(ByVal sender As Object, ByVal ar As TcpClientConnState, ByVal data() As Byte)
    ''' <summary>
    '''  ''' 数据发送完毕事件
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="ar">本次发生数据已发送事件的TCP客户端连接状态数据类实例</param>
    ''' <remarks></remarks>
    Public Event DataSend(ByVal sender As Object, ByVal ar As IAsyncResult)
    ''' <summary>
    '''  TCP客户端连接状态变动事件
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="connectState">连接状态</param>
    ''' <remarks></remarks>
    Public Event ConnectedState(ByVal sender As Object, ByVal connectState As TcpClientConnState)
    ''' <summary>
    ''' Set True once a connect succeeds and False in CloseConnect.
    ''' </summary>
    Public ReadOnly Property IsConnected As Boolean
        Get
            Return isConnectValue
        End Get
    End Property
    ''' <summary>
    ''' Drives reconnect attempts. SetConnectState arms it on a disconnect and stops it on a
    ''' connect, and its Elapsed handler runs on a thread-pool thread.
    ''' </summary>
    Private WithEvents reConnectTimer As New Timers.Timer
    ''' <summary>
    ''' Number of reconnect attempts so far; it multiplies initInterval to lengthen the wait after
    ''' each failure.
    ''' </summary>
    Private reConnectCount As Integer = 1
    ''' <summary>
    ''' Base reconnect delay in milliseconds.
    ''' </summary>
    Private initInterval As Integer = 10000

    ''' <summary>
    '''  重连Timer
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub reConnectTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _
    reConnectTimer.Elapsed
        Try
            ' After more than ten attempts the backoff restarts: the interval goes back to 10 s,
            ' the count to 0 and the timer stops. This attempt still runs below, so the next
            ' failure re-arms the timer at the base delay.
            If reConnectCount > 10 Then
                My.Application.Log.WriteEntry("重新开始重试..." + CStr(Now))
                With Me.reConnectTimer
                    .Interval = Me.initInterval
                    Me.reConnectCount = 0
                    .Enabled = False
                End With
            Else
                My.Application.Log.WriteEntry(String.Format("{3}:{4}连接断开或无法连接，已连接{0}次，{1}秒后重新连接...{2}", reConnectCount, reConnectTimer.Interval / 1000, Now, settingIP, settingPort))
            End If

            ' Reconnects the same way the last Connect call did. That is either a plain connect
            ' with timeouts forced on, or a close followed by a connect bound to the stored local
            ' port.
            If Not Me.isBind Then
                Me.Connect(Me.settingIP, Me.settingPort, True)
            Else
                Me.CloseConnect(True)
                Me.Connect(Me.settingIP, Me.settingPort, Me.myLocalIP, Me.myBindPort)
            End If
            ' Counted after queuing the attempt, so the next failure waits one step longer; a
            ' count of 3 gives a 30 s interval.
            Me.reConnectCount += 1
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    '''  当前TCP客户端连接状态数据类
    ''' </summary>
    ''' <remarks></remarks>
    Private recState As New TcpClientConnState
    ''' <summary>
    ''' Updates recState from the current Client, adjusts the reconnect timer and raises
    ''' ConnectedState. With no Client it returns before any of this, so callers must invoke it
    ''' before the client is released.
    ''' </summary>
    Private Sub SetConnectState(ByVal conState As EnumConnectState)
        Try
            With Me.recState
                .Itcp = Me.Client
                If .Itcp Is Nothing Then Exit Sub '如果没有客户端socket则不作任何处理
                Select Case conState
                    '如果客户端成功与服务器连接完成，设置其为不需要重新连接，并则开始启动接收操作
                    Case EnumConnectState.已连接
                        .Itcp.SetConnected(True)
                        With Me.reConnectTimer
                            .Interval = Me.initInterval
                            Me.reConnectCount = 0
                            .Enabled = False
                        End With
                        .Itcp.SetProperty()
                    Case EnumConnectState.已断开, EnumConnectState.无法连接
                        .Itcp.SetConnected(False)
                        With Me.reConnectTimer
                            ' The delay grows linearly with attempts: a count of 0 or 1 gives 10
                            ' s, and a count of 4 gives 40 s.
                            If Me.reConnectCount = 0 Then
                                .Interval = Me.initInterval
                            Else
                                .Interval = Me.reConnectCount * Me.initInterval
                            End If
                            .Enabled = True
                        End With
                End Select
                .SocketConnState = conState
                My.Application.Log.WriteEntry(String.Format("与服务器ip:{1},port:{2}的连接{0}", [Enum].GetName(GetType(EnumConnectState), conState), settingIP, settingPort))

            End With
            ' Raised with a Nothing sender on whichever thread changed the state, often a
            ' thread-pool thread.
            RaiseEvent ConnectedState(Nothing, recState)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Marks the connection down, arms the reconnect timer, tells the read loops to stop and then
    ''' disposes the client. The state change must come before Dispose, because SetConnectState
    ''' needs Client set.
    ''' </summary>
    Public Sub CloseConnect(ByVal isReconnect As Boolean)

        '如果是已断开状态，则设置socket为不再需要连接，并且阻止接收线程的回环
        Try
            isConnectValue = False
            SetConnectState(EnumConnectState.已断开)

            threadStop = True
            If Client IsNot Nothing Then Client.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    Private settingIP As String
    Private settingPort As Integer
    Private threadStop As Boolean
    ''' <summary>
    ''' Stores the target and connects on a thread-pool thread, returning at once. The outcome
    ''' arrives through ConnectedState and incoming bytes through DataArrival. Timeouts default to
    ''' on here.
    ''' </summary>
    Public Sub Connect(ByVal ip As String, ByVal port As Integer, Optional ByVal timeOut As Boolean = True)
        Try
            threadStop = False
            settingIP = ip
            settingPort = port
            isBind = False
            isTimeOut = timeOut
            Threading.ThreadPool.QueueUserWorkItem(AddressOf ConnectDo)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Works like Connect, but the socket is first bound to bindPort so the local port stays fixed
    ''' across reconnects. Timeouts default to off here.
    ''' </summary>
    Public Sub Connect(ByVal ip As String, ByVal port As Integer, ByVal localIP As String, ByVal bindPort As Integer, Optional ByVal timeOut As Boolean = False)
        Try
            isBind = True
            threadStop = False
            settingIP = ip
            settingPort = port
            Me.myLocalIP = localIP
            Me.myBindPort = bindPort
            isTimeOut = timeOut
            Threading.ThreadPool.QueueUserWorkItem(AddressOf ConnectBind)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' When True the read loop uses two-minute send and receive timeouts. A silent peer then makes
    ''' Read throw, and the connection closes and reconnects.
    ''' </summary>
    Private isTimeOut As Boolean = False
    Private isBind As Boolean
    ''' <summary>
    ''' Connects the already bound Client, then reads until the peer closes, a read fails or
    ''' threadStop is set. Every exit goes through CloseConnect, which schedules a reconnect. It
    ''' expects ConnectBind to have created the socket.
    ''' </summary>
    Public Sub ReConnectBind()
        Try
            Me.Client.Connect(Net.IPAddress.Parse(Me.settingIP), Me.settingPort)
            isConnectValue = True
            Me.SetConnectState(EnumConnectState.已连接)
            Me.Client.NoDelay = True
            With Me.recState
                Dim count As Integer
                Dim data() As Byte
                If Me.isTimeOut Then
                    Client.SendTimeout = 120000 '两分钟超时自动断开连接
                    Client.ReceiveTimeout = 120000
                End If
                While True
                    Try
                        Try
                            ' The middle Try swallows exceptions from DataArrival handlers, so the
                            ' loop keeps reading. In ConnectDo the same exception closes the
                            ' connection.
                            Try
                                count = Client.GetStream.Read(.RealBuffer, 0, .BufSizeReadOnly)
                            Catch ex As Exception
                                CloseConnect(True)
                                Exit Sub
                            End Try
                            If count > 0 Then
                                ' Handlers get a new array of exactly count bytes, because the
                                ' next Read reuses RealBuffer.
                                ReDim data(0)
                                Array.Resize(data, count)
                                Array.Copy(.RealBuffer, 0, data, 0, count)

                                .BufferSize = count
                                RaiseEvent DataArrival(Nothing, Me.recState, data)
                                count = 0
                                data = Nothing
                            Else
                                CloseConnect(True)
                                Exit While
                            End If
                        Catch ex As Exception
                        End Try
                        ' threadStop is checked only after a read returns, so a stop request takes
                        ' effect after the next data or error.
                        If threadStop Then
                            CloseConnect(True)
                            Exit While
                        End If
                    Catch ex As Exception
                        CloseConnect(True)
                        Exit While
                    End Try
                End While
            End With
            Exit Sub
        Catch ex As Exception
            CloseConnect(True)
            Exit Sub
        End Try
    End Sub
    Private myLocalIPValue As String
    Public Property myLocalIP As String
        Get
            Return myLocalIPValue
        End Get
        Set(value As String)
            myLocalIPValue = value
        End Set
    End Property
    Private myBindPortValue As Integer
    Public Property myBindPort As Integer
        Get
            Return myBindPortValue
        End Get
        Set(value As Integer)
            myBindPortValue = value
        End Set

    End Property

    ''' <summary>
    ''' Creates a fresh socket with ExclusiveAddressUse off and binds it to every local address at
    ''' myBindPort. It then runs the blocking connect-and-read loop of ReConnectBind on this pool
    ''' thread.
    ''' </summary>
    Private Sub ConnectBind()
        Try
            Me.Client = New TITCP("ConnectBind")
            With Me.Client
                .Client = New Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
                .NoDelay = True
                .Client.ExclusiveAddressUse = False
                .Client.Bind(New Net.IPEndPoint(Net.IPAddress.Any, Me.myBindPort))

                ReConnectBind()
            End With
            Exit Sub
        Catch ex As Net.Sockets.SocketException
            CloseConnect(True)
            Me.SetConnectState(EnumConnectState.无法连接)
            Exit Sub
        End Try
    End Sub

    Private Sub ConnectDo()
        Try
            Try
                Me.Client = New TITCP("ConnectDo")
                With Me.Client
                    .NoDelay = True
                    .Connect(Net.IPAddress.Parse(Me.settingIP), Me.settingPort)

                End With
            Catch ex As Net.Sockets.SocketException
                ' The state is set before disposing, so SetConnectState still sees the Client and
                ' arms the reconnect timer.
                Me.SetConnectState(EnumConnectState.无法连接)
                If Me.Client IsNot Nothing Then Me.Client.Dispose()
                Exit Sub
            End Try
            isConnectValue = True
            Me.SetConnectState(EnumConnectState.已连接)
            Me.Client.NoDelay = True
            With Me.recState
                Dim count As Integer
                Dim data() As Byte
                If Me.isTimeOut Then
                    Client.SendTimeout = 120000 '两分钟超时自动断开连接
                    Client.ReceiveTimeout = 120000
                End If
                While True
                    Try
                        ' Any read error ends the loop through CloseConnect. That includes a
                        ' receive timeout or an exception from a DataArrival handler.
                        count = Client.GetStream.Read(.RealBuffer, 0, .BufSizeReadOnly)
                        If count > 0 Then
                            ReDim data(0)
                            Array.Resize(data, count)
                            Array.Copy(.RealBuffer, 0, data, 0, count)
                            .BufferSize = count
                            RaiseEvent DataArrival(Nothing, Me.recState, data)

                            data = Nothing
                        Else
                            CloseConnect(True)
                            Exit While
                        End If
                        If threadStop Then
                            CloseConnect(True)
                            Exit While
                        End If
                    Catch ex As Exception
                        CloseConnect(True)
                        Exit While
                    End Try

                End While
            End With
        Catch ex As Exception
            Me.SetConnectState(EnumConnectState.无法连接)
            If Me.Client IsNot Nothing Then Me.Client.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Created anew by each connect attempt; SetConnectState copies it into recState.Itcp.
    ''' </summary>
    Public Property Client As TITCP
    Private isConnectValue As Boolean
    ''' <summary>
    ''' Nothing is ignored. Encoding errors are swallowed here, and Send(Byte()) already reports a
    ''' failed send.
    ''' </summary>
    Public Sub SendUtf8(ByVal data As String)
        Try
            If data Is Nothing Then
                Exit Sub
            End If
            Me.Send(System.Text.Encoding.UTF8.GetBytes(data))
        Catch ex As Exception

        End Try
    End Sub
    ' 发送字符串
    Public Sub Send(ByVal data As String)
        Try
            ' Encodes with Encoding.Default, unlike SendUtf8, so both ends must agree on that
            ' encoding.
            Send(System.Text.Encoding.Default.GetBytes(data))
        Catch ex As Exception
            Me.SetConnectState(EnumConnectState.已断开)
        End Try
    End Sub
    ' 发送字节数组
    Public Sub Send(ByVal byteData() As Byte)
        ' A failed send reports 已断开, which arms the reconnect timer.
        Try
            Me.Client.Send(byteData)
        Catch ex As Exception
            Me.SetConnectState(EnumConnectState.已断开)
        Finally
        End Try
    End Sub

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes repeated calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If Client IsNot Nothing Then Client.Dispose()
                reConnectTimer.Enabled = False
                reConnectTimer = Nothing
                recState.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    '为 Visual Basic 添加此代码是为了支持对可处置模式的正确实现。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        ' 不要更改此代码。请将清理代码放入上面的 Dispose(disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
