' Wraps a TcpClient with its own connected flag, a once-only disposal guard and a caller-owned
' Tag, and sends text or bytes asynchronously. The string overloads encode the text and pass it to
' the byte overload. That overload starts BeginSend only when the socket exists, the flag set
' through SetConnected is true and disposal has not begun. SendCallback then completes the send
' and raises DataSend with the original bytes. Most failures dispose the instance, which raises
' clientDispose, clears the flag and Tag, and releases the base client. Callers must call
' SetConnected(True) before sending, otherwise Send disposes the client.
Imports System.Net.Sockets
<Serializable> _
Public Class TITCP
    Inherits TcpClient
    Implements IDisposable
    Public Event clientDispose(ByVal sender As Object, ByVal socketHandle As Integer)
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Raised before Dispose(True) so socketHandle still reads the open socket's handle.
            ' Exceptions from handlers are swallowed, so disposal always continues.
            RaiseEvent clientDispose(Nothing, socketHandle)
        Catch ex As Exception
        End Try
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Independent of the underlying socket's state: it changes only through SetConnected, and
    ''' Dispose sets it to False.
    ''' </summary>
    Private connectedValue As Boolean = False
    Public ReadOnly Property Connected() As Boolean
        Get
            Return connectedValue
        End Get
    End Property
    Public Sub SetConnected(ByVal isConnect As Boolean)
        connectedValue = isConnect
    End Sub
    ''' <summary>
    ''' The _disposing check makes cleanup run once, and a repeat call does nothing. When disposing
    ''' is False the guard is still set but nothing is released.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me._disposing Then
                Me._disposing = True
                If disposing Then
                    SetConnected(False)
                    Me.Tag = Nothing
                    MyBase.Dispose(disposing)
                    MyBase.Finalize()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 设置TCPClient属性
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetProperty()
        Try
            ' A missing socket makes the instance dispose itself instead of configuring it.
            If Not Me.Client Is Nothing Then
                ' 设置无延迟发送
                Me.Client.NoDelay = True
            Else
                Me.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub SendUtf8(ByVal data As String)
        Try
            If Not data Is Nothing Then
                Me.Send(Text.Encoding.UTF8.GetBytes(data))
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub [Send](ByVal data As String)
        Try
            If Not data Is Nothing Then
                ' Uses the platform default encoding, so non-ASCII text can produce different
                ' bytes than SendUtf8 does.
                Me.Send(Text.Encoding.Default.GetBytes(data))
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub [Send](ByVal data() As Byte)
        Try
            ' Null data, empty data or disposal already under way return quietly. A missing socket
            ' or a False flag disposes the instance instead.
            If data Is Nothing Then Exit Sub
            If data.Length = 0 Then Exit Sub
            If Me._disposing Then Exit Sub
            If Not (Me._disposing) Then
                If Not Me.Client Is Nothing Then
                    If Connected Then
                        Try
                            ' The state array is socket, data, this, and SendCallback reads it by
                            ' those indexes, so the order must not change.
                            Me.Client.BeginSend(data, 0, data.Length, SocketFlags.None, New AsyncCallback(AddressOf SendCallback), New Object() {Me.Client, data, Me})
                        Catch e As SocketException
                            Select Case e.ErrorCode
                                ' These codes leave the client open. The data is not queued or
                                ' resent, and any other socket error disposes the instance.
                                Case 10035, 10036, 10055, 997
                                Case Else
                                    Me.Dispose()
                            End Select
                        Catch ex As Exception
                        End Try
                    Else
                        Me.Dispose()
                    End If
                Else
                    Me.Dispose()
                End If
            Else
            End If
        Catch ex As Exception
            Me.Dispose()
        End Try
    End Sub
    Private Sub SendCallback(ByVal ar As IAsyncResult)
        Try
            ' If the flag was cleared before the callback runs, EndSend is skipped and DataSend is
            ' not raised.
            If Me.Connected Then
                Dim fsockinfo As Object = ar.AsyncState
                CType(fsockinfo(0), Socket).EndSend(ar)
                ' The IAsyncResult is passed both as sender and as ar.
                RaiseEvent DataSend(ar, ar, CType(fsockinfo(1), Byte()), CType(fsockinfo(2), TITCP))
            End If
        Catch ex As Exception
            Me.Dispose()
        Finally
        End Try
    End Sub
    Public Event DataSend(ByVal sender As Object, ByVal ar As IAsyncResult, ByVal data() As Byte, ByVal itcp As TITCP)
    ''' <summary>
    ''' src is kept in Tag, and the default stores an empty string.
    ''' </summary>
    Public Sub New(Optional ByVal src As String = "")
        MyBase.New()
        Try
            Client.NoDelay = True
            Me._disposing = False
            Tag = src
        Catch ex As Exception
        End Try
    End Sub
    Private _disposingValue As Boolean = False
    ''' <summary>
    ''' Public and settable, so outside code that sets it True makes Send a no-op and makes Dispose
    ''' skip its cleanup.
    ''' </summary>
    Public Property _disposing() As Boolean
        Get
            Return _disposingValue
        End Get
        Set(ByVal value As Boolean)
            _disposingValue = value
        End Set
    End Property
    ''' <summary>
    ''' TCP远程终端IP
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property RemoteIp() As String
        Get
            If Not Me.Client Is Nothing Then
                If Not Me.Client.RemoteEndPoint Is Nothing Then
                    Return CType(Me.Client.RemoteEndPoint, System.Net.IPEndPoint).Address.ToString
                Else
                    ' Converting -1 to String gives "-1", so an unconnected client reports "-1"
                    ' rather than an address.
                    Return CType(-1, String)
                End If
            Else
                Return CType(-1, String)
            End If
        End Get
    End Property
    ''' <summary>
    ''' TCP终端端口
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property RemotePort() As Integer
        Get
            If Not Me.Client Is Nothing Then
                If Not Me.Client.RemoteEndPoint Is Nothing Then
                    Return CType(Me.Client.RemoteEndPoint, System.Net.IPEndPoint).Port
                Else
                    Return -1
                End If
            Else
                Return -1
            End If
        End Get
    End Property
    ''' <summary>
    ''' 终端句柄
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property socketHandle() As Integer
        Get
            If Not Me.Client Is Nothing Then
                ' Gives -1 when there is no socket, which is also the value clientDispose carries
                ' in that case.
                Return Me.Client.Handle.ToInt32
            Else
                Return -1
            End If
        End Get
    End Property
    ''' <summary>
    ''' Holds arbitrary caller data and is set to Nothing when the instance is disposed.
    ''' </summary>
    Private tagValue As Object
    Public Property Tag() As Object
        Get
            Return tagValue
        End Get
        Set(ByVal value As Object)
            tagValue = value
        End Set
    End Property
End Class
