' Buffers outgoing strings for one TCP client while it is not connected, and drains them once it
' connects. SendData writes straight to the client when it is connected, and otherwise appends a
' tid/string pair to the queue. A one-second timer, started by the client's connected event,
' dequeues one pair per tick and passes it back through SendData. Until Init is called, every
' message is queued.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Runtime.Serialization.Formatters.Binary
Public Class ClassDataTransitManagerSingleServer

    Dim queueHashFile As String = My.Application.Info.DirectoryPath & "\sendQueue.mem"

    Private sendQueqe As Queue(Of KeyValuePair(Of String, String)) = New Queue(Of KeyValuePair(Of String, String)) '发送队列
    Private _tcpClient As ClassTcpClientAsync '发送server

    Public Sub New()
        sendTimer = New Timers.Timer(1000)
    End Sub

    Public Sub SaveSendQueue()
        SaveMemFileFromQueue(queueHashFile, sendQueqe, "SaveSendQueue", IO.FileMode.Create)
    End Sub

    Public Sub ReadSendQueue()
        ' When reading yields Nothing, the in-memory queue is left as it was.
        Dim re = ReadMemFile2QueueKeyValueString(queueHashFile)
        If re IsNot Nothing Then
            sendQueqe = re
            My.Application.Log.WriteEntry("读取缓存成功")

        Else
            My.Application.Log.WriteEntry("读取缓存失败")
        End If
    End Sub

    Public Sub Init(itcpClient As ClassTcpClientAsync)
        Try
            _tcpClient = itcpClient
            ' Removing the handler before adding it keeps a repeated Init with the same client
            ' from attaching it twice.
            RemoveHandler itcpClient.ConnectedState, AddressOf TcpClientConnectedState
            AddHandler itcpClient.ConnectedState, AddressOf TcpClientConnectedState
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Init")
        End Try
    End Sub

#Region "连接状态跟踪"
    Private Sub TcpClientConnectedState(sender As Object, cs As TcpClientConnState)
        Try
            Dim itcp = CType(sender, ClassTcpClientAsync)
            ' Any state other than connected stops the timer, so queued items wait for the next
            ' connect.
            Select Case cs.SocketConnState
                Case EnumConnectState.已连接
                    Dim ip = cs.Itcp.RemoteIp
                    Dim port = cs.Itcp.RemotePort
                    sendTimer.Start()
                Case Else
                    sendTimer.Stop()
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ TcpClientConnectedState")
        End Try
    End Sub
#End Region

#Region "从发送队列读取数据发送,超时"
    Private WithEvents sendTimer As Timers.Timer
    ''' <summary>
    ''' At one item per tick, a backlog of 60 items takes about a minute to drain; the timer stops
    ''' itself once the queue is empty.
    ''' </summary>
    Private Sub sendTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles sendTimer.Elapsed
        Try
            If sendQueqe.Count > 0 Then
                Dim needSend As KeyValuePair(Of String, String) = sendQueqe.Dequeue
                ' If the client dropped after the dequeue, SendData puts this pair back at the
                ' tail, so the order can change.
                SendData(needSend.Key, needSend.Value)
            Else
                sendTimer.Stop()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ sendTimer_Elapsed")
        End Try

    End Sub


#End Region

    Public Sub SendData(tid As String, smStr As String)
        Try
            Dim needToQueue As Boolean = (_tcpClient Is Nothing OrElse _tcpClient.IsConnected = False)
            If needToQueue = False Then
                ' If Send throws, the exception is logged and the string is not queued.
                _tcpClient.Send(smStr)
            Else
                '队列数据
                If sendQueqe.Count > 100000 Then sendQueqe.Dequeue()
                ' Queuing does not start the timer; only a connected event does.
                sendQueqe.Enqueue(New KeyValuePair(Of String, String)(tid, smStr))
                My.Application.Log.WriteEntry(String.Format("{0}未发送,smStr:{1}", tid, smStr))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ SendData" & ex.StackTrace)
        End Try


    End Sub
End Class
