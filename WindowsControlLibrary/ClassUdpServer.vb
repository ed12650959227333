''' <summary>
''' Wraps a UdpClient so one object can both receive and send datagrams. Bind opens the socket,
''' stores it in the shared UdpClientStateObject, and queues ConnectDo on the thread pool to start
''' an asynchronous receive. Each completed receive in ReceiveCallback fills that state, raises
''' DataArrival with the same state object as both arguments, and then begins the next receive, so
''' receiving runs as a chain of callbacks on one state instance. Send hands bytes or encoded text
''' to BeginSend for a given address and port. Nothing is received or sent until Bind has created
''' the client.
''' </summary>
Public Class ClassUdpServer

    Public Delegate Sub DataArrivalEventHandler(ByVal sender As Object, ByVal ar As UdpClientStateObject)
    Public Event DataArrival As DataArrivalEventHandler

    ''' <summary>
    ''' One instance is reused for every datagram, so handlers get the same object each time and its
    ''' buffer and remote address are overwritten by the next receive.
    ''' </summary>
    Private state As New UdpClientStateObject
    Private settingPort As Integer
    Private client As System.Net.Sockets.UdpClient

    Public Sub Close()
        Try
            If client IsNot Nothing Then client.Close()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Bind(port As Integer, Optional ipAddr As String = Nothing)
        Try
            ' Closing the previous socket first frees the port, so binding the same port again
            ' does not fail with an address-in-use SocketException.
            Me.Close()
            settingPort = port
            If ipAddr IsNot Nothing Then
                ' A malformed ipAddr makes Parse throw FormatException, which the SocketException
                ' handler below does not catch, so it reaches the caller.
                Dim localPt As New System.Net.IPEndPoint(System.Net.IPAddress.Parse(ipAddr), settingPort)
                client = New System.Net.Sockets.UdpClient(localPt)
            Else
                ' With only a port, the socket listens on all local interfaces.
                client = New System.Net.Sockets.UdpClient(settingPort)
            End If
            client.Client.Blocking = False
            My.Application.Log.WriteEntry("bind at " & settingPort & Now())
            ' IPAddress.Any with port 0 is a placeholder; EndReceive overwrites it with the
            ' sender's address and port.
            Dim RemoteIpEndPoint As New System.Net.IPEndPoint(Net.IPAddress.Any, 0)
            ' The state object's constructor creates its own UdpClient, so on the first Bind that
            ' socket is closed here before the new client replaces it.
            If state.Client IsNot Nothing AndAlso state.Client IsNot client Then state.Client.Close()
            state.Client = client
            state.REP = RemoteIpEndPoint
            '异步的接收udp信息
            System.Threading.ThreadPool.QueueUserWorkItem(Sub() ConnectDo())

        Catch ex As Net.Sockets.SocketException
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UDP_Bind")
        End Try
    End Sub

    ''' <summary>
    ''' Starts one receive on the current client. It resets the state's client and endpoint so it
    ''' can also restart the chain from ReceiveCallback after an error.
    ''' </summary>
    Private Sub ConnectDo()
        Try

            Try
                Dim remoteIpEndPoint As New System.Net.IPEndPoint(Net.IPAddress.Any, 0)
                state.Client = client
                state.REP = remoteIpEndPoint
                If (client IsNot Nothing) Then
                    client.BeginReceive(AddressOf Me.ReceiveCallback, state)
                Else
                    My.Application.Log.WriteEntry("udp client is nothing")
                End If
            Catch ex As Net.Sockets.SocketException
                ' Retries on a pool thread, so the retry does not grow this call stack.
                System.Threading.ThreadPool.QueueUserWorkItem(Sub() ConnectDo())
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "socket except1")
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConnectDo12" & ex.HelpLink & ex.Source & ex.Message)
            End Try

            My.Application.Log.WriteEntry("exit bind  at " & Now())
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConnectDo122")
        End Try
    End Sub
    Private Sub ReceiveCallback(ByVal ar As IAsyncResult)

        Try
            With state
                ' When the state has no client or socket, the callback does nothing, so no further
                ' receive is posted and the chain ends.
                If (.Client Is Nothing OrElse .Client.Client Is Nothing) Then
                Else
                    With state
                        ' EndReceive returns exactly the bytes of one datagram and writes the
                        ' sender's endpoint into REP through its ByRef argument.
                        .buffer = .Client.EndReceive(ar, .REP)
                        ' BufferSize becomes the length of this datagram. For example, a 12-byte
                        ' datagram sets it to 12, replacing the default of 8192.
                        .BufferSize = .buffer.Length
                        ' Copies the sender's address and port into RemoteIp and RemotePort, so a
                        ' handler can reply with state.Send.
                        .SetProperty()
                        ' Handlers run synchronously on this callback thread. The next receive is
                        ' not posted until they return, so a handler that keeps the data must copy
                        ' the buffer.
                        RaiseEvent DataArrival(state, state)
                        ' Uses the field client, which Bind and ConnectDo have also stored as
                        ' state.Client.
                        client.BeginReceive(AddressOf Me.ReceiveCallback, state)
                    End With
                End If
            End With

        Catch ex As Net.Sockets.SocketException
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "socket except")
            ' A socket error on one receive restarts the chain through ConnectDo, so the server
            ' keeps listening.
            ConnectDo()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReceiveCallbackUS" & ex.HelpLink & ex.Source & ex.Message)
        End Try
    End Sub

    Public Sub Send(data As String, raddr As String, rport As Integer)
        Try
            ' Encoding.Default depends on the machine's code page, so the receiving side must
            ' decode with the same encoding.
            Me.Send(System.Text.Encoding.Default.GetBytes(data), raddr, rport)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Send(byteData As Byte(), raddr As String, rport As Integer)
        Try
            ' Datagrams to addresses rejected by IsValideAddr are silently dropped.
            If IsValideAddr(raddr) = False Then
                Exit Sub
            End If
            ' The send is asynchronous and its completion goes to SendCallback. Before Bind,
            ' client is Nothing and nothing is sent.
            If client IsNot Nothing Then client.BeginSend(byteData, byteData.Length, raddr, rport, AddressOf Me.SendCallback, "")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SendCallback(ByVal ar As IAsyncResult)

        Try
            ' EndSend completes the asynchronous send. The byte count is not used, and send errors
            ' end here without being reported.
            Dim bytesSent As Integer = client.EndSend(ar)
        Catch ex As Exception
        Finally
        End Try

    End Sub
End Class

''' <summary>
''' Holds the socket, the last datagram and its sender for ClassUdpServer, and lets event handlers
''' reply to that sender.
''' </summary>
Public Class UdpClientStateObject
    Implements IDisposable
    ' Track whether Dispose has been called.
    Protected Friend disposed As Boolean = False

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ' Dispose(disposing As Boolean) executes in two distinct scenarios.
    ' If disposing equals true, the method has been called directly
    ' or indirectly by a user's code. Managed and unmanaged resources
    ' can be disposed.
    ' If disposing equals false, the method has been called by the 
    ' runtime from inside the finalizer and you should not reference 
    ' other objects. Only unmanaged resources can be disposed.
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Check to see if Dispose has already been called.
        Try
            ' The disposed flag makes repeated Dispose calls do nothing after the first.
            If Not Me.disposed Then
                ' If disposing equals true, dispose all managed 
                ' and unmanaged resources.
                If (disposing) Then
                    ' Dispose managed resources.
                    RemoteIp = Nothing
                    REP = Nothing
                    ' When this is the server's state object, Client is the server's own socket,
                    ' so disposing the state also stops the server's receiving and sending.
                    If Me.Client IsNot Nothing Then
                        Me.Client.Close()
                        Me.Client = Nothing
                    End If

                    buffer = Nothing
                End If
            End If
            disposed = True
        Catch ex As Exception
        End Try
    End Sub 'Dispose

    ''' <summary>
    ''' The field initializer runs before New, so the constructor can set buffer sizes on this
    ''' socket.
    ''' </summary>
    Private clientValue As New System.Net.Sockets.UdpClient
    Public Property Client() As System.Net.Sockets.UdpClient
        Get
            Return clientValue
        End Get
        Set(value As System.Net.Sockets.UdpClient)
            clientValue = value
        End Set
    End Property
    ''' <summary>
    ''' The 8192 default sizes the socket buffers in New; ReceiveCallback later replaces it with
    ''' each datagram's length without resizing the socket.
    ''' </summary>
    Private bufferSizeValue As Integer = 8192
    Public Property BufferSize() As Integer
        Get
            Return bufferSizeValue
        End Get
        Set(value As Integer)
            bufferSizeValue = value
        End Set
    End Property
    Public buffer As Byte()
    Public Sub SetProperty()
        Try
            ' Without an endpoint, the previous RemoteIp and RemotePort stay unchanged.
            If REP Is Nothing Then
                Exit Sub
            End If
            Me.RemoteIp = REP.Address.ToString
            Me.RemotePort = REP.Port
            ' If the handle conversion throws, the exception is logged after RemoteIp and
            ' RemotePort have already been updated.
            Me.socketHandle = Me.Client.Client.Handle.ToInt32()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Control_send3")
        End Try
    End Sub
    Public Sub New()
        With Me
            .RemoteIp = String.Empty
            ' These buffer sizes apply only to the client created by the field initializer, not to
            ' a client later assigned by Bind.
            .Client.Client.ReceiveBufferSize = BufferSize
            .Client.Client.SendBufferSize = BufferSize
        End With
    End Sub

    Private socketHandleValue As Integer
    Public Property socketHandle() As Integer
        Get
            Return socketHandleValue
        End Get
        Set(value As Integer)
            socketHandleValue = value
        End Set
    End Property
    Dim remoteIpValue As String
    Public Property RemoteIp() As String
        Get
            Return remoteIpValue
        End Get
        Set(value As String)
            remoteIpValue = value
        End Set
    End Property

    Dim remotePortValue As Integer
    Public Property RemotePort() As Integer
        Get
            Return remotePortValue
        End Get
        Set(value As Integer)
            remotePortValue = value
        End Set
    End Property
    Dim SocketConnStateValue As EnumConnectState
    Public Property SocketConnState() As EnumConnectState
        Get
            Return SocketConnStateValue
        End Get
        Set(value As EnumConnectState)
            SocketConnStateValue = value
        End Set
    End Property
    Dim repValue As Net.IPEndPoint
    Public Property REP() As Net.IPEndPoint
        Get
            Return repValue
        End Get
        Set(value As Net.IPEndPoint)
            repValue = value
        End Set
    End Property
    ''' <summary>
    ''' Sends synchronously to the last sender recorded by SetProperty, which is the way a
    ''' DataArrival handler replies.
    ''' </summary>
    Public Sub Send(ByVal b() As Byte)

        Try
            If b Is Nothing Then
                Exit Sub
            Else
                Me.Client.Send(b, b.Length, Me.RemoteIp, Me.RemotePort)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "udp_Send")
        End Try
    End Sub
    Public Sub Send(ByVal s As String)
        Try
            ' Uses the same Encoding.Default as ClassUdpServer.Send, so text round-trips between
            ' the two on one machine.
            Dim b As Byte() = System.Text.Encoding.Default.GetBytes(s)
            Send(b)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "udp_Send")
        End Try
    End Sub

End Class
