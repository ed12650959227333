' An asynchronous TCP echo server built on SocketAsyncEventArgs. Listen binds the port and starts
' an accept loop. Each accepted socket is attached to a pooled read/write event-arg and its
' TcpClientConnState, and ConnectedState is raised. Every successful receive is copied out through
' DataArrival and then sent back on the same arg; ProcessSend raises DataSend and re-arms the
' receive, so receive and send alternate on one buffer slice. A semaphore with one slot per
' connection gates accepts, and CloseClientSocket returns both the slot and the arg, so the two
' counts stay paired. SocketAsyncEventArgsPool is a locked stack of the pre-built args.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class ClassTcpServerAr
    Private m_numConnections As Integer
    Private m_receiveBufferSize As Integer
    Private m_bufferManager As BufferManager

    ''' <summary>
    ''' Buffer space is reserved for two operations per connection: with 100 connections and
    ''' 4096-byte receive buffers, the BufferManager is created with 100 × 4096 × 2 = 819,200 bytes
    ''' and a slice size of 4096.
    ''' </summary>
    Private Const opsToPreAlloc As Integer = 2
    Private listenSocket As Socket
    Private m_readWritePool As SocketAsyncEventArgsPool
    ''' <summary>
    ''' Accumulated with Interlocked because receives complete on different I/O threads; nothing in
    ''' this class reads it.
    ''' </summary>
    Private m_totalBytesRead As Integer = 0
    ''' <summary>
    ''' Changed only through Interlocked; its current value is copied into ConnectedCount before
    ''' each event so handlers see a snapshot.
    ''' </summary>
    Private m_numConnectedSockets As Integer = 0
    ''' <summary>
    ''' Starts with all numConnections slots free. StartAccept takes a slot before each accept, and
    ''' it is given back on a failed accept or in CloseClientSocket.
    ''' </summary>
    Private m_maxNumberAcceptedClients As System.Threading.Semaphore
    ''' <summary>
    ''' Init runs here, so the pool is already filled before Listen can pop from it.
    ''' </summary>
    Public Sub New(ByVal numConnections As Integer, ByVal receiveBufferSize As Integer)
        m_numConnections = numConnections
        m_receiveBufferSize = receiveBufferSize
        m_bufferManager = New BufferManager(receiveBufferSize * numConnections * opsToPreAlloc, receiveBufferSize)
        m_readWritePool = New SocketAsyncEventArgsPool(numConnections)
        m_maxNumberAcceptedClients = New System.Threading.Semaphore(numConnections, numConnections)
        Init()
    End Sub
    ''' <summary>
    ''' Fills the pool once. Each arg gets the IO_Completed handler, its own TcpClientConnState as
    ''' UserToken and a buffer slice from the BufferManager; exceptions are only logged.
    ''' </summary>
    Public Sub Init()
        Try
            m_bufferManager.InitBuffer()
            For i As Integer = 0 To m_numConnections
                Dim readWriteEventArg As SocketAsyncEventArgs = New SocketAsyncEventArgs()
                ' Removing before adding keeps at most one IO_Completed subscription on the arg.
                RemoveHandler readWriteEventArg.Completed, AddressOf IO_Completed
                AddHandler readWriteEventArg.Completed, AddressOf IO_Completed
                ' The token stays with this arg for its whole life; ProcessAccept later puts each
                ' new client socket into it.
                readWriteEventArg.UserToken = New TcpClientConnState()
                m_bufferManager.SetBuffer(readWriteEventArg)
                m_readWritePool.Push(readWriteEventArg)
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "tcpServerAr_new")
        End Try
    End Sub

    Public Sub Listen(ByVal port As Integer)
        Try
            Dim localEndPoint As IPEndPoint = New IPEndPoint(IPAddress.Any, port)
            listenSocket = New Socket(localEndPoint.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
            listenSocket.Bind(localEndPoint)
            ' The backlog of pending connections equals the connection limit.
            listenSocket.Listen(m_numConnections)
            StartAccept(Nothing)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "TcpServerAr_Start")
        End Try
    End Sub

    ''' <summary>
    ''' Passing Nothing builds a fresh accept arg; ProcessAccept passes its finished arg back in so
    ''' a single arg serves every accept.
    ''' </summary>
    Public Sub StartAccept(ByVal acceptEventArg As SocketAsyncEventArgs)
        Try
            If acceptEventArg Is Nothing Then
                acceptEventArg = New SocketAsyncEventArgs()
                RemoveHandler acceptEventArg.Completed, AddressOf AcceptEventArg_Completed
                AddHandler acceptEventArg.Completed, AddressOf AcceptEventArg_Completed
            Else
                ' AcceptAsync needs AcceptSocket to be empty, so the socket from the previous
                ' accept is cleared after it has been handed to a read/write arg.
                acceptEventArg.AcceptSocket = Nothing
            End If
            ' Blocks the calling thread, which may be an I/O completion thread, until a client
            ' closes and frees a slot.
            m_maxNumberAcceptedClients.WaitOne()
            Dim willRaiseEvent As Boolean = listenSocket.AcceptAsync(acceptEventArg)
            ' A False result means the accept finished synchronously and Completed will not fire,
            ' so it is processed inline.
            If Not willRaiseEvent Then
                ProcessAccept(acceptEventArg)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "StartAccept")
        End Try
    End Sub
    ''' <summary>
    ''' Raised both on connect and on disconnect; the connected flag set on Itcp just before raising
    ''' tells handlers which case it is.
    ''' </summary>
    Public Delegate Sub ConnectedStateEventHandler(ByVal sender As Object, ByVal itcp As TcpClientConnState)
    Public Event ConnectedState As ConnectedStateEventHandler

    Sub AcceptEventArg_Completed(ByVal sender As Object, ByVal e As SocketAsyncEventArgs)
        ProcessAccept(e)
    End Sub

    Private Sub ProcessAccept(ByVal e As SocketAsyncEventArgs)
        Dim readEventArgs As SocketAsyncEventArgs = Nothing
        Try
            If e.SocketError <> SocketError.Success Then
                If e.AcceptSocket IsNot Nothing Then
                    e.AcceptSocket.Close()
                End If
                ' Gives back the slot taken in StartAccept, because no client now holds it.
                m_maxNumberAcceptedClients.Release()
                StartAccept(e)
                Return
            End If
            Interlocked.Increment(m_numConnectedSockets)
            ' Stack.Pop throws on an empty pool. The exception is logged here, and the accept loop
            ' is re-armed.
            readEventArgs = m_readWritePool.Pop()
            Dim clientConnState As TcpClientConnState = CType(readEventArgs.UserToken, TcpClientConnState)
            clientConnState.Itcp.Client = e.AcceptSocket
            clientConnState.Itcp.SetConnected(True)
            ' The counter was incremented above, so the snapshot includes this new client.
            clientConnState.ConnectedCount = m_numConnectedSockets
            RaiseEvent ConnectedState(e, CType(readEventArgs.UserToken, TcpClientConnState))
            ' Receive starts on the pooled arg, not on e; e is kept for accepting the next client.
            Dim willRaiseEvent1 As Boolean = e.AcceptSocket.ReceiveAsync(readEventArgs)
            If Not willRaiseEvent1 Then
                Me.ProcessReceive(readEventArgs)
            End If
            StartAccept(e)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ProcessAccept")
            ' Once a read/write arg was popped, CloseClientSocket undoes everything (counter,
            ' slot, pool). Otherwise only the increment and the slot need undoing here.
            If readEventArgs IsNot Nothing Then
                Me.CloseClientSocket(readEventArgs)
            Else
                If e.AcceptSocket IsNot Nothing Then
                    e.AcceptSocket.Close()
                End If
                Interlocked.Decrement(m_numConnectedSockets)
                m_maxNumberAcceptedClients.Release()
            End If
            StartAccept(e)
        End Try
    End Sub

    ''' <summary>
    ''' DataArrival gets its own copy of the received bytes, so handlers can keep it after the
    ''' shared buffer is reused.
    ''' </summary>
    Public Delegate Sub DataArrivalEventHandler(ByVal sender As Object, ByVal e As TcpClientConnState, ByVal data As Byte())
    Public Event DataArrival As DataArrivalEventHandler
    Public Delegate Sub DataSendEventHandler(ByVal sender As Object, ByVal e As SocketAsyncEventArgs)
    Public Event DataSend As DataSendEventHandler

    ''' <summary>
    ''' Completed handler for every pooled arg. LastOperation picks the next step, and any exception
    ''' thrown here ends in the log.
    ''' </summary>
    Public Sub IO_Completed(ByVal sender As Object, ByVal e As SocketAsyncEventArgs)
        Try
            Select Case e.LastOperation
                Case SocketAsyncOperation.Receive
                    Me.ProcessReceive(e)
                Case SocketAsyncOperation.Send
                    Me.ProcessSend(e)
                Case Else
                    Throw New ArgumentException("The last operation completed on the socket was not a receive or send")
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IO_Completed")
        End Try
    End Sub

    Private Sub ProcessReceive(ByVal e As SocketAsyncEventArgs)
        Try
            Dim clientConnState = CType(e.UserToken, TcpClientConnState)
            ' Zero bytes transferred means the peer closed its side, so that case closes the
            ' connection just like a socket error.
            If e.BytesTransferred > 0 And e.SocketError = SocketError.Success Then
                Interlocked.Add(m_totalBytesRead, e.BytesTransferred)
                Dim dataArray As Byte() = New Byte(e.BytesTransferred - 1) {}

                Array.Copy(e.Buffer, e.Offset, dataArray, 0, e.BytesTransferred)
                clientConnState.ConnectedCount = m_numConnectedSockets
                RaiseEvent DataArrival(e, clientConnState, dataArray)
                dataArray = Nothing
                ' The count is narrowed to the bytes just received, so the send echoes exactly
                ' them: 5 bytes read at offset 8192 are sent back from offset 8192, length 5.
                e.SetBuffer(e.Offset, e.BytesTransferred)
                ' A False result from SendAsync means the send completed synchronously, and
                ' ProcessSend is called directly.
                Dim willRaiseEvent As Boolean = clientConnState.Itcp.Client.SendAsync(e)
                If Not willRaiseEvent Then
                    Me.ProcessSend(e)
                End If
            Else
                Me.CloseClientSocket(e)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ProcessReceive")
            Me.CloseClientSocket(e)
        End Try
    End Sub

    Private Sub ProcessSend(ByVal e As SocketAsyncEventArgs)
        Try
            If e.SocketError = SocketError.Success Then
                RaiseEvent DataSend(e, e)
                Dim clientConnState = CType(e.UserToken, TcpClientConnState)
                ' The count is widened back to the full slice; otherwise the next receive could
                ' read no more than the size of the last echo.
                e.SetBuffer(e.Offset, m_receiveBufferSize)
                Dim willRaiseEvent As Boolean = clientConnState.Itcp.Client.ReceiveAsync(e)
                If Not willRaiseEvent Then
                    Me.ProcessReceive(e)
                End If
            Else
                Me.CloseClientSocket(e)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ProcessSend")
        End Try
    End Sub

    ''' <summary>
    ''' Only the listening socket is closed here; connected clients are closed through their own
    ''' receive or send paths.
    ''' </summary>
    Public Sub Close()
        Try
            If Not listenSocket Is Nothing Then
                listenSocket.Close()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "TcpServerClose")
        End Try
    End Sub

    Private Sub CloseClientSocket(ByVal e As SocketAsyncEventArgs)
        Try
            Dim clientConnState = CType(e.UserToken, TcpClientConnState)
            ' Shutdown fails on a socket already broken by the peer; this inner Try stops that
            ' from skipping the close, counter, slot and pool steps below.
            Try
                clientConnState.Itcp.SetConnected(False)
                ' Set before the decrement below, so the count reported on disconnect still
                ' includes this client.
                clientConnState.ConnectedCount = m_numConnectedSockets
                RaiseEvent ConnectedState(e, clientConnState)
                clientConnState.Itcp.Client.Shutdown(SocketShutdown.Send)
            Catch
            End Try
            clientConnState.Itcp.Client.Close()
            clientConnState.Dispose()
            Interlocked.Decrement(m_numConnectedSockets)
            m_maxNumberAcceptedClients.Release()
            ' The full slice size is restored before the arg goes back, so the next client starts
            ' with a full-size receive.
            e.SetBuffer(e.Offset, m_receiveBufferSize)
            m_readWritePool.Push(e)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CloseClientSocket")
        End Try
    End Sub

End Class

''' <summary>
''' LIFO store of the pre-built read/write args, shared between accept and close paths on different
''' threads.
''' </summary>
Public Class SocketAsyncEventArgsPool

    Private m_pool As Stack(Of SocketAsyncEventArgs)
    Public Sub New(ByVal capacity As Integer)
        m_pool = New Stack(Of SocketAsyncEventArgs)(capacity)
    End Sub

    ''' <summary>
    ''' Returns a copy of the current contents in pop order, top of the stack first.
    ''' </summary>
    Public Function GetListPool() As System.Net.Sockets.SocketAsyncEventArgs()
        Return m_pool.ToArray()
    End Function

    Public Sub Push(ByVal item As SocketAsyncEventArgs)
        If item Is Nothing Then
            Throw New ArgumentNullException("Items added to a SocketAsyncEventArgsPool cannot be null")
        End If
        ' Push and Pop lock the stack itself because accepts and closes can run at the same time
        ' on different threads.
        SyncLock m_pool
            m_pool.Push(item)
        End SyncLock
    End Sub

    Public Function Pop() As SocketAsyncEventArgs
        SyncLock m_pool
            Return m_pool.Pop()
        End SyncLock
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return (m_pool.Count)
        End Get
    End Property
End Class
