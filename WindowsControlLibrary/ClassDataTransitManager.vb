' Forwards messages for each tid (a key found in the comma-separated tidList column) to the TCP
' endpoint that the dataTransit table sets for it, and wraps that table's reads and writes. Init
' loads the enabled rows, opens one client per ip:port pair and records which tids are forwarded,
' and the syncTimer re-runs Init so rows added later are picked up. When a client reports that it
' has connected, the tids of its row are pointed at that socket in tidSocketHash and the send
' timer starts. SendData sends at once when the tid's socket is connected and otherwise puts the
' message on a capped queue; the send timer drains that queue one item per tick, and SaveSendQueue
' and ReadSendQueue keep it in a file. Most database operations come as a connection-string
' overload, which opens and disposes its own connection, and a SqlConnection overload, which does
' the work; both log exceptions and return -1 or Nothing.
Imports System.Data.SqlClient
Public Class ClassDataTransitManager
    Implements InterfaceSqlCommon(Of ClassDataTransit)

    ''' <summary>
    ''' Maps a KeyValuePair(ip, port) to the first enabled row for that endpoint. KeyValuePair
    ''' compares by value, so any pair with the same ip string and the same port finds the same
    ''' entry.
    ''' </summary>
    Dim ipPortHash As Hashtable = Hashtable.Synchronized(New Hashtable)  '连接池 
    ''' <summary>
    ''' Maps a tid to the TITCP socket that was last reported connected for its endpoint. An entry
    ''' is replaced on reconnect but never removed on disconnect, so SendData then sees a socket
    ''' whose Connected is False and queues the message.
    ''' </summary>
    Dim tidSocketHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Holds every tid from the enabled rows with a usable endpoint; SendData drops messages for
    ''' any other tid. Entries are only ever added.
    ''' </summary>
    Dim transitTidList As New SortedSet(Of String)
    Dim WithEvents syncTimer As New ClassExcuteOnTime(20, Nothing)
    ''' <summary>
    ''' Holds the connection string from the latest Init call, which the syncTimer handler reuses;
    ''' it is Nothing until Init has run.
    ''' </summary>
    Dim _DbStr As String

    '队列缓存文件
    Dim queueHashFile As String = My.Application.Info.DirectoryPath & "\sendQueue.mem"
    ''' <summary>
    ''' Init skips endpoints it already knows, so a repeat run only opens links for new ip:port
    ''' pairs and adds new tids.
    ''' </summary>
    Private Sub syncTimer_TimeArrial(o As Object, tag As Object) Handles syncTimer.TimeArrial
        Init(_DbStr)
    End Sub

    ''' <summary>
    ''' Opens a connection for this load alone and disposes it when the overload returns. If the
    ''' connection fails to open, the error is logged and the current state is left as it is.
    ''' </summary>
    Sub Init(ByVal dbStr As String)
        _DbStr = dbStr
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Init(conn, dbStr)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Init")
        End Try
    End Sub

    ''' <summary>
    ''' Safe to call repeatedly because state is only added to. A row that is later disabled, edited
    ''' or deleted keeps its link, its tid mapping and its tids, and tids added to a known
    ''' endpoint's row reach transitTidList but are never mapped to a socket.
    ''' </summary>
    Sub Init(ByVal sqlConn As SqlConnection, ByVal dbStr As String)
        _DbStr = dbStr
        Try
            ' An empty pattern becomes LIKE '%%', which returns every row whose userName is not
            ' NULL. Nothing here means the query failed.
            Dim dtList As List(Of ClassDataTransit) = GetListByUserNameLike(sqlConn, "")
            If dtList Is Nothing Then Return
            dtList = (From dt In dtList   Where dt.isEnable = True).ToList
            Dim split = New String() {","}
            For Each dt In dtList
                Try
                    ' Skips rows with an empty tidList or with a port equal to Nothing (0 for a
                    ' numeric port). Each row has its own Try, so one bad row is logged without
                    ' stopping the others.
                    If dt.tidList.Length > 0 And dt.port <> Nothing Then

                        With dt
                            ' Splits on commas and drops empty pieces, so "a,,b," gives a and b.
                            ' The pieces are not trimmed, so " b" stays a distinct tid.
                            Dim tidList As List(Of String) = (From s In .tidList.Split(split, StringSplitOptions.RemoveEmptyEntries) Select (s)).ToList
                            If tidList.Count > 0 Then
                                ' The state handler rebuilds this key from the connected socket's
                                ' RemoteIp and RemotePort. It finds this row only when those equal
                                ' the stored ip string and port exactly.
                                Dim CoupleIpPort As New KeyValuePair(Of String, Integer)(.ip, .port)
                                ' Only the first enabled row for an ip:port pair is stored, and
                                ' only that row gets tidListArr and opens a link. The tids of later
                                ' rows with the same endpoint still reach transitTidList below but
                                ' are never mapped to a socket, so their messages stay queued.
                                If ipPortHash.ContainsKey(CoupleIpPort) = False Then
                                    .tidListArr = tidList
                                    ipPortHash.Add(CoupleIpPort, dt)
                                    Dim conn As New ClassTcpClientAsync(5)
                                    ' Removing the handler before adding it keeps the subscription
                                    ' to exactly one.
                                    RemoveHandler conn.ConnectedState, AddressOf TcpClientConnectedState
                                    AddHandler conn.ConnectedState, AddressOf TcpClientConnectedState
                                    ' The state handler looks the endpoint up in ipPortHash, which
                                    ' already holds this row when the link starts.
                                    conn.Connect(.ip, .port, True)
                                End If

                                For Each tid In tidList
                                    If Not transitTidList.Contains(tid) Then
                                        transitTidList.Add(tid)
                                    End If
                                Next

                            End If
                            My.Application.Log.WriteEntry(String.Format("同步数据转发完成,userName:{0},ip:{1},port:{2},tidList:{3}", dt.userName, dt.ip, dt.port, dt.tidListArr.Count))
                        End With
                    End If
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Init1")
                End Try
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Init")
        End Try
    End Sub


    ''' <summary>
    ''' Handles every state change of the clients created in Init. Only the connected case changes
    ''' state; the disconnected and connecting cases only log, and they add the row's userName when
    ''' the endpoint is known.
    ''' </summary>
    Private Sub TcpClientConnectedState(sender As Object, cs As TcpClientConnState)
        Try
            Dim conn = CType(sender, ClassTcpClientAsync)
            Select Case cs.SocketConnState
                Case EnumConnectState.已连接
                    Dim remoteIP As String = cs.Itcp.RemoteIp
                    Dim romotePort = cs.Itcp.RemotePort
                    Dim CoupleIpPort As New KeyValuePair(Of String, Integer)(remoteIP, romotePort)
                    Dim dt = CType(ipPortHash.Item(CoupleIpPort), ClassDataTransit)
                    If dt IsNot Nothing Then
                        My.Application.Log.WriteEntry(String.Format("已连接,ip:{0},port:{1},userName:{2}", remoteIP, romotePort, dt.userName))
                        Dim tidList = dt.tidListArr
                        If tidList IsNot Nothing Then
                            If tidList.Count > 0 Then
                                For Each tid In tidList
                                    ' Item returns Nothing for an unknown tid, so the first
                                    ' connect adds the tid and later reconnects replace its old
                                    ' socket.
                                    Dim oldItcp = CType(tidSocketHash.Item(tid), TITCP)
                                    If oldItcp IsNot Nothing Then
                                        tidSocketHash.Item(tid) = cs.Itcp
                                    Else
                                        tidSocketHash.Add(tid, cs.Itcp)
                                    End If
                                Next
                            End If
                        End If

                    End If
                    ' Runs on every connect, even when the endpoint matched no row, so messages
                    ' queued while the link was down are retried.
                    sendTimer.Start()
                Case EnumConnectState.已断开
                    ' The socket entries in tidSocketHash are left in place here, so later sends
                    ' for these tids are queued until a reconnect replaces them.
                    If cs.Itcp IsNot Nothing Then
                        Dim remoteIP As String = cs.Itcp.RemoteIp
                        Dim romotePort = cs.Itcp.RemotePort
                        Dim CoupleIpPort As New KeyValuePair(Of String, Integer)(remoteIP, romotePort)
                        Dim dt = CType(ipPortHash.Item(CoupleIpPort), ClassDataTransit)
                        If dt IsNot Nothing Then
                            My.Application.Log.WriteEntry(String.Format("连接已断开,ip:{0},port:{1},userName:{2}", remoteIP, romotePort, dt.userName))
                        Else
                            My.Application.Log.WriteEntry(String.Format("连接已断开,ip:{0},port:{1}", remoteIP, romotePort))
                        End If
                    End If


                Case EnumConnectState.正在连接
                    If conn IsNot Nothing Then
                        ' No connected socket exists yet, so the endpoint comes from the client's
                        ' ConnectingIp and ConnectingPort.
                        Dim remoteIP As String = conn.ConnectingIp
                        Dim romotePort = conn.ConnectingPort
                        Dim CoupleIpPort As New KeyValuePair(Of String, Integer)(remoteIP, romotePort)
                        Dim dt = CType(ipPortHash.Item(CoupleIpPort), ClassDataTransit)
                        If dt IsNot Nothing Then
                            My.Application.Log.WriteEntry(String.Format("正在连接,ip:{0},port:{1},userName:{2}", remoteIP, romotePort, dt.userName))
                        Else
                            My.Application.Log.WriteEntry(String.Format("正在连接,ip:{0},port:{1}", remoteIP, romotePort))
                        End If
                    End If

            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ TcpClientConnectedState")
        End Try
    End Sub


    ''' <summary>
    ''' Overwrites the cache file with the current queue while holding the queue lock, so nothing is
    ''' added or removed during the write. The in-memory queue is left unchanged.
    ''' </summary>
    Sub SaveSendQueue()
        SyncLock sendQueueLock
            ModulePublicFunction.SaveMemFileFromQueue(queueHashFile, sendQueqe, "SaveSendQueue", IO.FileMode.Create)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Replaces the in-memory queue with the file's contents and discards anything queued before. A
    ''' Nothing result keeps the current queue. The send timer is not started here, so the loaded
    ''' items wait for the next connect unless the timer is already running.
    ''' </summary>
    Sub ReadSendQueue()
        Dim q = ReadMemFile2QueueKeyValueString(queueHashFile)
        If q IsNot Nothing Then
            SyncLock sendQueueLock
                sendQueqe = q
            End SyncLock
            My.Application.Log.WriteEntry("读取缓存成功")
        Else
            My.Application.Log.WriteEntry("读取缓存失败")

        End If
    End Sub

    ''' <summary>
    ''' Ticks every 1000 ms. Each connect starts it, and its own handler stops it when the queue is
    ''' empty.
    ''' </summary>
    Dim WithEvents sendTimer As New Timers.Timer(1000)
    ''' <summary>
    ''' Holds pending (tid, message) pairs in FIFO order; every read or write of it happens under
    ''' sendQueueLock.
    ''' </summary>
    Dim sendQueqe As New Queue(Of KeyValuePair(Of String, String))
    Private ReadOnly sendQueueLock As New Object

    ''' <summary>
    ''' Sends at most one item per tick, so a backlog of 300 items takes about 300 seconds. SendData
    ''' can lock again inside this lock because SyncLock is re-entrant on the same thread. An item
    ''' whose socket is still down goes back to the tail, so the timer keeps ticking while anything
    ''' is queued.
    ''' </summary>
    Private Sub sendTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles sendTimer.Elapsed
        Try
            SyncLock sendQueueLock
                If sendQueqe.Count > 0 Then
                    Dim q = sendQueqe.Dequeue
                    SendData(q.Key, q.Value)
                Else
                    sendTimer.Stop()
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ sendTimer_Elapsed")
        End Try

    End Sub

    ''' <summary>
    ''' A tid not in transitTidList is dropped without a log entry. If Send throws, the message is
    ''' logged and lost rather than queued.
    ''' </summary>
    Sub SendData(ByVal tid As String, ByVal smStr As String)
        Try
            If transitTidList.Contains(tid) Then
                Dim itcp = CType(tidSocketHash.Item(tid), TITCP)
                If itcp IsNot Nothing Then
                    If itcp.Connected Then
                        itcp.Send(smStr)
                    Else
                        My.Application.Log.WriteEntry(String.Format("{0}未发送1", tid))

                        SyncLock sendQueueLock
                            ' Caps the queue: at 100000 items the enqueue makes 100001; the next
                            ' call finds 101 thousand and one above the limit, dequeues the oldest
                            ' back to 100000, then adds, so the count stays at 100001.
                            If sendQueqe.Count > 100000 Then sendQueqe.Dequeue()
                            sendQueqe.Enqueue(New KeyValuePair(Of String, String)(tid, smStr))
                        End SyncLock
                    End If
                Else
                    ' This tid has no socket yet: either its endpoint has not connected, or its
                    ' row shared an endpoint with an earlier row in Init. The same cap applies,
                    ' and queuing here does not start the send timer.
                    SyncLock sendQueueLock
                        If sendQueqe.Count > 100000 Then sendQueqe.Dequeue()
                        sendQueqe.Enqueue(New KeyValuePair(Of String, String)(tid, smStr))
                    End SyncLock
                    My.Application.Log.WriteEntry(String.Format("{0}未发送", tid))
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ SendData" & ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Opens and disposes a connection for each call. It returns the overload's result, or -1 if
    ''' opening fails.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassDataTransit) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).Delete
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Delete(conn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassDataTransit) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).Delete
        Try
            ' Deletes by the row's sn only, and the other fields of t are ignored. It returns
            ' SqlExecuteNonQuery's result, or -1 on an exception.
            Dim sqlStr = "delete from dataTransit where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Implements DeleteByFlag by using the flag as sn. A connection that fails to open is logged
    ''' and gives -1.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).DeleteByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeleteBySn(conn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function DeleteBySn(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).DeleteByFlag
        Try
            Dim sqlStr = "delete from dataTransit where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns the row with this sn, or Nothing when no row matches or anything fails.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal sn As Integer) As ClassDataTransit Implements InterfaceSqlCommon(Of ClassDataTransit).GetClassByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetClassBySn(conn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByUserName(ByVal dbStr As String, ByVal userName As String) As ClassDataTransit Implements InterfaceSqlCommon(Of ClassDataTransit).GetClassByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetClassByUserName(conn, userName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetClassByUserName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The While loop returns on its first row, so it works like an If, and no row gives Nothing.
    ''' </summary>
    Public Function GetClassBySn(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As ClassDataTransit Implements InterfaceSqlCommon(Of ClassDataTransit).GetClassByFlag
        Try
            Dim sqlStr = "select * from dataTransit where sn=" & sn
            Using r = SqlGetReader(sqlConn, sqlStr, "ClassDataTransitManager_ GetClassBySn")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByUserName(ByVal sqlConn As SqlConnection, ByVal userName As String) As ClassDataTransit Implements InterfaceSqlCommon(Of ClassDataTransit).GetClassByFlag
        Try
            ' Matches the trimmed name exactly, with single quotes doubled, so ab'c becomes
            ' 'ab''c'. Trim turns Nothing into an empty string. When several rows share a
            ' userName, only the first row read is returned.
            Dim sqlStr = "select * from dataTransit where userName='" & Trim(userName).Replace("'", "''") & "'"
            Using r = SqlGetReader(sqlConn, sqlStr, "ClassDataTransitManager_ GetClassByUserName")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetClassByUserName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads columns by name and relies on implicit conversion to each property's type. A missing
    ''' column or a failed conversion is logged and gives Nothing, which GetListByUserNameLike
    ''' skips. tidListArr is not filled here; Init sets it.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassDataTransit Implements InterfaceSqlCommon(Of ClassDataTransit).GetClassFromReader
        Try
            Dim cls As New ClassDataTransit
            With cls
                .ip = r.Item("ip")
                .port = r.Item("port")
                .userName = r.Item("userName")
                .sn = r.Item("sn")
                .tidList = r.Item("tidList")
                .isEnable = r.Item("isEnable")
            End With
            Return cls
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassDataTransit) Implements InterfaceSqlCommon(Of ClassDataTransit).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByUserNameLike(ByVal dbStr As String, ByVal userName As String) As List(Of ClassDataTransit) Implements InterfaceSqlCommon(Of ClassDataTransit).GetListByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetListByUserNameLike(conn, userName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetListByUserNameLike")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As List(Of ClassDataTransit) Implements InterfaceSqlCommon(Of ClassDataTransit).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByUserNameLike(ByVal sqlConn As SqlConnection, ByVal userName As String) As List(Of ClassDataTransit) Implements InterfaceSqlCommon(Of ClassDataTransit).GetListByFlag
        Try
            ' Matches names that contain the text. The name is trimmed and its quotes are doubled,
            ' but % and _ in it still act as LIKE wildcards. No rows gives an empty list, and a
            ' failure gives Nothing.
            Dim sqlStr = "select * from dataTransit where userName like '%" & Trim(userName).Replace("'", "''") & "%'"

            Using r = SqlGetReader(sqlConn, sqlStr, "ClassDataTransitManager_ GetListByUserNameLike")
                Dim lst As New List(Of ClassDataTransit)
                While r.Read
                    Dim cls = GetClassFromReader(r)
                    If cls IsNot Nothing Then lst.Add(cls)
                End While
                Return lst
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ GetListByUserNameLike")
        End Try
        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassDataTransit) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).Insert
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Insert(conn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassDataTransit) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).Insert
        Try
            With t
                ' Text fields are trimmed and quote-escaped, port is added unquoted, and isEnable
                ' is added in quotes as its string form (a Boolean gives 'True' or 'False', which
                ' SQL Server converts to bit). sn is not written, and Trim turns a Nothing field
                ' into an empty string.
                Dim sqlStr = "INSERT INTO dataTransit  (userName, ip, port, tidList, isEnable) " _
               & " VALUES  " _
               & " ('" & Trim(.userName).Replace("'", "''") & "','" & Trim(.ip).Replace("'", "''") & "'," & .port & ",'" & Trim(.tidList).Replace("'", "''") & "','" & .isEnable & "')"
                Return SqlExecuteNonQuery(sqlConn, sqlStr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassDataTransit) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).Update
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Update(conn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassDataTransit) As Integer Implements InterfaceSqlCommon(Of ClassDataTransit).Update
        Try
            With t
                ' Rewrites every editable column of the row that t.sn identifies, with the same
                ' escaping as Insert. An sn that matches no row updates nothing.
                Dim sqlStr = "UPDATE  " _
                   & "  dataTransit  SET userName ='" & Trim(.userName).Replace("'", "''") & "', ip ='" & Trim(.ip).Replace("'", "''") & "', port =" & .port & ", tidList ='" & Trim(.tidList).Replace("'", "''") & "' ,isEnable='" & .isEnable & "' where sn=" & t.sn

                Return SqlExecuteNonQuery(sqlConn, sqlStr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Update")
        End Try
        Return -1
    End Function

End Class
