' Runs a TCP server that accepts clients asynchronously and keeps one TcpClientConnState per
' connection in a synchronized hashtable keyed by socket handle. It raises events for connects and
' disconnects, for received data, and for forwarded send completions. Listen or ListenBind starts
' the listener and queues ListenThread, which begins an accept; acceptCallback registers the
' client, starts the first read and re-arms the accept in its Finally. readCallbackHandler raises
' DataArrival for each chunk and re-issues the read until zero bytes or an error, when
' RemoveClient raises ConnectedState and drops the entry. A 30-second timer evicts clients idle
' more than 10 minutes, and Close disposes all clients and stops the listener.
Imports System.Threading


Public Class ClassTcpServer
    Public Event DataArrival(ByVal sender As Object, ByVal ar As TcpClientConnState, ByVal data As Byte())
    Public Event DataSend(ByVal sender As Object, ByVal ar As IAsyncResult, ByVal data As Byte(), ByVal itcp As TITCP)

    Public Event ConnectedState(ByVal sender As Object, ByVal connectState As TcpClientConnState)
    ''' <summary>
    ''' Last port passed to Listen or ListenBind, kept so ListenThread can call Listen again after a
    ''' failed accept.
    ''' </summary>
    Private settingPort As Integer

    ''' <summary>
    ''' Keys are Integer socket handles and values are TcpClientConnState; callers enumerating it
    ''' must lock SyncRoot, as the Synchronized wrapper does not cover enumeration.
    ''' </summary>
    Public TcpClientItems As Hashtable
    Private _TcpLisenter As ClassTcpListener
    ''' <summary>
    ''' WithEvents lets myTimer_Elapsed handle it; it is created here but started only by Listen or
    ''' ListenBind.
    ''' </summary>
    Private WithEvents myTimer As System.Timers.Timer

    Public Sub New()
        ' The Synchronized wrapper serializes single Add, Remove and lookup calls from the accept,
        ' read and timer threads; check-then-act sequences below still take SyncRoot.
        TcpClientItems = Hashtable.Synchronized(New Hashtable)
        myTimer = New System.Timers.Timer
    End Sub


    Public ReadOnly Property GetTcpListItems() As Hashtable
        Get
            Return TcpClientItems
        End Get
    End Property

    ''' <summary>
    ''' 根据socket 获取客户端
    ''' </summary>
    ''' <param name="socket"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClientBySocket(ByVal socket As Integer) As TcpClientConnState
        ' Holding the lock keeps ContainsKey and the indexer atomic, so RemoveTcpClient cannot
        ' drop the entry between them.
        SyncLock TcpClientItems.SyncRoot
            If TcpClientItems.ContainsKey(socket) Then
                Return TcpClientItems(socket)
            End If
        End SyncLock
        ' An unknown handle gives Nothing.
        Return Nothing
    End Function


    ''' <summary>
    ''' winxp不能用.失败
    ''' </summary>
    ''' <param name="port"></param>
    ''' <remarks></remarks>
    Public Sub ListenBind(ByVal port As Integer, Optional ByVal maxClient As Integer = 0)
        ' With maxClient above zero, Start(maxClient) is called whether or not the listener is
        ' active; with zero or less, Start runs only if inactive; an accept is queued in both
        ' cases.
        Dim bindIP As Net.IPAddress
        Try
            With myTimer
                ' 30 * 1000 ms, so idle clients are checked every 30 seconds.
                .Interval = 30 * 1000
                .Start()
            End With

            settingPort = port
            bindIP = System.Net.IPAddress.Any
            ' The port is only used when the listener is first created, so a later call with
            ' another port keeps the existing listener.
            If _TcpLisenter Is Nothing Then
                _TcpLisenter = New ClassTcpListener(bindIP, port)
            End If
            bindIP = Nothing
            With _TcpLisenter
                ' Set before Start, since the address-use option has to precede binding.
                .ExclusiveAddressUse = True
                If (maxClient <= 0) Then
                    If Not .IsActive Then .Start()
                Else
                    .Start(maxClient)
                End If
            End With
            My.Application.Log.WriteEntry("Listen at" & port)
            ' The first accept is begun on a thread-pool thread, with the listener as its state.
            Threading.ThreadPool.QueueUserWorkItem(AddressOf ListenThread, _TcpLisenter)
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Listen" & port)
        End Try
    End Sub

    ''' <summary>
    ''' Only an inactive listener is configured, started and given an accept chain; if it is already
    ''' active, this only logs, so repeated calls do not stack accept chains.
    ''' </summary>
    Public Sub Listen(ByVal port As Integer, Optional ByVal maxClient As Integer = 0, Optional ByVal exclusiveAddrReuse As Boolean = True)
        Try
            settingPort = port
            If _TcpLisenter Is Nothing Then
                _TcpLisenter = New ClassTcpListener(System.Net.IPAddress.Any, port)
            End If
            With _TcpLisenter
                If Not .IsActive Then
                    ' Must be set before Start, as in ListenBind.
                    .ExclusiveAddressUse = exclusiveAddrReuse
                    If maxClient <= 0 Then
                        .Start()
                    Else
                        .Start(maxClient)
                    End If
                    My.Application.Log.WriteEntry("Listen at" & port)
                    With myTimer
                        .Interval = 30 * 1000
                        .Start()
                    End With
                    Threading.ThreadPool.QueueUserWorkItem(AddressOf ListenThread, _TcpLisenter)
                Else
                    My.Application.Log.WriteEntry("now other Thread is listen..." & port)
                End If
            End With
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Listen" & port)
        End Try
    End Sub

    ''' <summary>
    ''' If BeginAcceptTcpClient throws, Listen(settingPort) restarts listening only if the listener
    ''' is no longer active.
    ''' </summary>
    Private Sub ListenThread(ByVal listener As ClassTcpListener)
        Try
            listener.BeginAcceptTcpClient(AddressOf acceptCallback, listener)
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ListenThreadEX")
            Me.Listen(settingPort)
        End Try
    End Sub
    ''' <summary>
    ''' 接受远程连接
    ''' 连接的各个数据 都在tcpclienthelper
    ''' </summary>
    ''' <param name="ar"></param>
    ''' <remarks></remarks>
    Private Sub acceptCallback(ByVal ar As IAsyncResult)
        Try
            Try
                ' AsyncState is the listener passed by ListenThread; on Nothing this exits, but
                ' the Finally still re-arms from the _TcpLisenter field.
                Dim lisenter As ClassTcpListener = TryCast(ar.AsyncState, ClassTcpListener)
                If lisenter Is Nothing Then
                    Exit Sub
                End If
                Dim socket As Net.Sockets.TcpClient = lisenter.EndAcceptTcpClient(ar)
                ' Disables Nagle buffering so small writes to this client go out immediately.
                socket.NoDelay = True
                Dim helper As TcpClientConnState = New TcpClientConnState
                Try
                    With helper
                        ' Counted before this client is added: with 3 entries the new client gets
                        ' 4.
                        .ConnectedCount = Me.TcpClientItems.Count + 1
                        .SocketConnState = EnumConnectState.已连接
                        .Itcp.SetConnected(True)
                        .Itcp.Client = socket.Client
                        .Itcp.SetProperty()
                        .lastEventTime = Now
                        ' Removing before adding keeps OnDataSend attached at most once to this
                        ' Itcp.
                        RemoveHandler .Itcp.DataSend, AddressOf Me.OnDataSend
                        AddHandler .Itcp.DataSend, AddressOf Me.OnDataSend
                    End With
                    SyncLock TcpClientItems.SyncRoot
                        ' If a handle is already present, the new state replaces the old one in
                        ' the table without disposing it.
                        If TcpClientItems.ContainsKey(helper.Itcp.socketHandle) Then
                            TcpClientItems(helper.Itcp.socketHandle) = helper
                        Else
                            TcpClientItems.Add(helper.Itcp.socketHandle, helper)
                        End If
                    End SyncLock

                    ' Raised before the first read, so handlers see the connect before any
                    ' DataArrival for this client.
                    RaiseEvent ConnectedState(Nothing, helper)
                    ' The state array holds helper at index 0 and the TcpClient at index 1;
                    ' readCallbackHandler reads them by position.
                    socket.GetStream().BeginRead(helper.RealBuffer, 0, helper.BufSizeReadOnly, AddressOf Me.readCallbackHandler, New Object() {helper, socket})
                Catch e As Net.Sockets.SocketException
                    My.Application.Log.WriteEntry(System.Enum.GetName(GetType(System.Net.Sockets.SocketError), e.SocketErrorCode) & "e.SocketErrorCode")

                    ' A failure after registration removes the entry and raises a disconnected
                    ' ConnectedState.
                    Me.RemoveClient(helper)
                Catch ex As System.Exception
                    Me.RemoveClient(helper)
                End Try
            Catch ex1 As ObjectDisposedException
                ' Failures from EndAcceptTcpClient land here; no client state exists yet, so they
                ' are only logged.
                My.Application.Log.WriteException(ex1, TraceEventType.Critical, "acceptCallback000222")
            Catch e1 As System.Net.Sockets.SocketException
                Try

                    My.Application.Log.WriteException(e1, TraceEventType.Critical, "acceptCallback000111" & String.Format("ErrorCode:{0}, Message:{1}, NativeErrorCode:{2}, SocketErrorCode:{3}", e1.ErrorCode, e1.Message, e1.NativeErrorCode, e1.SocketErrorCode))
                Catch ex3 As Exception
                    My.Application.Log.WriteException(e1, TraceEventType.Critical, "acceptCallback0002222222222222222")
                End Try
            Catch ex As System.Exception
                Try
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, String.Format("acceptCallback000:,ex.Source:{0}, ex.StackTrace:{1}, ex.Message:{2}", ex.Source, ex.StackTrace, ex.Message))

                Catch ex2 As Exception
                    My.Application.Log.WriteEntry("acceptCallback000 ShowStackTrace Error")
                End Try
            End Try
        Finally
            ' Re-arms the accept after every callback while the listener is still active, whether
            ' the client was accepted or failed, so exactly one accept is pending per chain.
            Dim current As ClassTcpListener = _TcpLisenter
            If current IsNot Nothing AndAlso current.IsActive Then ListenThread(current)
        End Try
    End Sub

    ''' <summary>
    ''' Republishes each client's DataSend as this server's DataSend with the same arguments.
    ''' </summary>
    Public Sub OnDataSend(ByVal sender As Object, ByVal ar As IAsyncResult, ByVal data As Byte(), ByVal itcp As TITCP)
        RaiseEvent DataSend(sender, ar, data, itcp)
    End Sub
    Private Sub readCallbackHandler(ByVal ar As System.IAsyncResult)
        Try
            ' Indices match the array built in acceptCallback and when re-issuing the read.
            Dim socket As Net.Sockets.TcpClient = ar.AsyncState(1)
            Dim helper As TcpClientConnState = ar.AsyncState(0)
            Try
                ' Returns without re-issuing a read once the state is being disposed, which ends
                ' this client's read chain.
                If helper.IsDisposing Then Exit Sub
                If helper.Itcp._disposing Then Exit Sub
                Dim myNetStream As Net.Sockets.NetworkStream = socket.GetStream()

                Dim bytesRead As Integer
                Try
                    ' A result of 0 means the remote side closed the connection.
                    bytesRead = myNetStream.EndRead(ar)
                    If bytesRead > 0 Then
                        Dim tempData(0) As Byte
                        With helper
                            .lastEventTime = Now
                            ' Resizes to exactly bytesRead, so 120 bytes gives indices 0 to 119;
                            ' handlers get their own copy while RealBuffer is reused by the next
                            ' read.
                            ReDim Preserve tempData(bytesRead - 1)
                            Array.Copy(.RealBuffer, 0, tempData, 0, bytesRead)
                            .BufferSize = bytesRead
                        End With
                        ' Raised synchronously before the next BeginRead, so a slow handler delays
                        ' further reads from this client.
                        RaiseEvent DataArrival(Nothing, helper, tempData)
                        bytesRead = 0
                        tempData = Nothing
                        myNetStream.BeginRead(helper.RealBuffer, 0, helper.BufSizeReadOnly, AddressOf Me.readCallbackHandler, New Object() {helper, socket})
                    Else
                        RemoveClient(helper)
                    End If
                Catch ex As Exception
                    ' On an EndRead failure the stream is disposed before the client is removed.
                    If Not myNetStream Is Nothing Then myNetStream.Dispose()
                    RemoveClient(helper)
                End Try
            Catch ex As System.Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadCallback2012")
                RemoveClient(helper)
            End Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadCallback")
        End Try
    End Sub

    Private Sub RemoveClient(ByVal state As TcpClientConnState)
        Try
            If state Is Nothing Then Exit Sub
            If Not state.Itcp Is Nothing Then
                With state
                    ' Computed before the entry is removed: with 4 entries this is 3.
                    .ConnectedCount = TcpClientItems.Count - 1
                    .SocketConnState = EnumConnectState.已断开
                    .Itcp.SetConnected(False)
                End With
                ' Raised while the entry is still in the table, so handlers can still look it up
                ' by handle.
                RaiseEvent ConnectedState(Nothing, state)
                RemoveTcpClient(state.Itcp.socketHandle)
            End If
            ' Disposed even when Itcp is Nothing and no event was raised.
            state.Dispose()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveClient11")
        End Try
    End Sub
    Private Sub RemoveTcpClient(ByVal handler As Integer)
        Try

            SyncLock TcpClientItems.SyncRoot
                If TcpClientItems.ContainsKey(handler) Then TcpClientItems.Remove(handler)
            End SyncLock

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveTcpClient")
        End Try
    End Sub
    ''' <summary>
    ''' Disposes every client under the lock without raising ConnectedState, then stops the
    ''' listener; setting the field to Nothing stops acceptCallback from re-arming, and a later
    ''' Listen creates a new listener.
    ''' </summary>
    Public Sub Close()
        Try
            SyncLock TcpClientItems.SyncRoot
                For Each item As TcpClientConnState In Me.TcpClientItems.Values
                    Try
                        If Not item Is Nothing Then item.Dispose()
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "Finalize1")
                    End Try
                Next
                Me.TcpClientItems.Clear()
            End SyncLock
            If Not _TcpLisenter Is Nothing Then
                _TcpLisenter.Stop()
                _TcpLisenter = Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "close ul")
        End Try
    End Sub

    Private Sub myTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimer.Elapsed
        Try
            ' Idle clients are collected under the lock and removed afterwards, because
            ' RemoveClient changes the table and would break the running For Each.
            Dim removeL As New List(Of TcpClientConnState)
            SyncLock TcpClientItems.SyncRoot
                For Each item As TcpClientConnState In Me.TcpClientItems.Values
                    Try
                        If Not item Is Nothing Then
                            With item
                                ' DateDiff by minutes counts minute boundaries crossed: 10:00:59
                                ' to 10:11:00 counts 11, which is over 10.
                                If (DateDiff(DateInterval.Minute, .lastEventTime, Now) > 10) Then removeL.Add(item)
                            End With
                        End If
                    Catch
                    End Try
                Next
            End SyncLock
            For Each item As TcpClientConnState In removeL
                RemoveClient(item)
            Next
            removeL = Nothing
        Catch
        End Try
    End Sub

    Private Sub OnTcpClientState()
    End Sub
End Class
