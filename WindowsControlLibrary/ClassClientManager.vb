' Tracks connected clients and which of them follow each terminal id, so incoming terminal data
' can be fanned out. Add registers a client under its center serial number and under its socket
' handle; Remove drops both entries. AddVInfo and RemoveVInfo update the client's own vehicle
' table and the tid index together. SendDataToClient uses that tid index to push bytes to each
' connected follower. Almost every member catches exceptions, logs them, and returns Nothing,
' String.Empty or a default instead of throwing.
Imports System.Text

Public Class ClassClientManager
    Private clientList As Hashtable       '客户端连接表
    ''' <summary>
    ''' Same clients keyed by Itcp.socketHandle, as read when Add ran.
    ''' </summary>
    Private socketClientList As Hashtable
    ''' <summary>
    ''' Maps a tid to a Dictionary keyed by centerSN. Each value pairs that centerSN with the
    ''' client's TITCP as stored by AddVInfo.
    ''' </summary>
    Private tidClientList As Hashtable

    Public Sub New()
        clientList = Hashtable.Synchronized(New Hashtable)
        socketClientList = Hashtable.Synchronized(New Hashtable)
        tidClientList = Hashtable.Synchronized(New Hashtable)
    End Sub

    Public Function GetClientCount() As String
        Try
            Dim str As New StringBuilder
            ' For two clients, "a" with 3 vehicles and "b" with none, the result is
            ' "totalCount:2,uname:a,vCount:3,uname:b,vCount:0,". If GetClientOnLine fails, the
            ' loop throws and String.Empty is returned.
            str.Append(String.Format("totalCount:{0},", clientList.Count))
            For Each c As ClassClient In GetClientOnLine()
                str.Append(String.Format("uname:{0},vCount:{1},", c.Username, c.GetVinfoCount))
            Next
            Return str.ToString
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClientBySocket")
        End Try
        Return String.Empty
    End Function


    Public Function GetClientBySocket(ByVal socket As Integer) As ClassClient
        Try
            SyncLock socketClientList.SyncRoot
                If socketClientList.ContainsKey(socket) Then
                    Return DirectCast(socketClientList.Item(socket), ClassClient)
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClientBySocket")
        End Try
        Return Nothing
    End Function

    Public Function GetClient(ByVal csn As Integer) As ClassClient
        Try
            If clientList.ContainsKey(csn) Then
                Return DirectCast(clientList.Item(csn), ClassClient)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClient")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Each table is locked separately, so for a moment the client is in clientList but not yet in
    ''' socketClientList. If c or c.Itcp is Nothing, the first table may already be updated when the
    ''' exception is logged.
    ''' </summary>
    Public Sub Add(ByVal centerSn As Integer, ByVal c As ClassClient)
        Try
            With clientList
                SyncLock .SyncRoot
                    If Not .ContainsKey(centerSn) Then
                        .Add(centerSn, c)
                    Else
                        .Item(centerSn) = c
                    End If
                End SyncLock
            End With

            With socketClientList
                SyncLock .SyncRoot
                    ' Uses the handle current at this call; if Itcp is replaced later, this entry
                    ' keeps the old handle.
                    If Not .ContainsKey(c.Itcp.socketHandle) Then
                        .Add(c.Itcp.socketHandle, c)
                    Else
                        .Item(c.Itcp.socketHandle) = c
                    End If
                End SyncLock
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassClientManager_Add")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the socket entry using the client's current handle, then the csn entry. The tid
    ''' index and the client's vehicle table are left as they are; RemoveVInfo handles those.
    ''' </summary>
    Public Sub Remove(ByVal csn As Integer)
        Try
            Dim client As ClassClient
            SyncLock clientList.SyncRoot
                If clientList.ContainsKey(csn) Then
                    client = DirectCast(clientList.Item(csn), ClassClient)
                    If socketClientList.ContainsKey(client.Itcp.socketHandle) Then
                        socketClientList.Remove(client.Itcp.socketHandle)
                    End If
                    clientList.Remove(csn)
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClientManger_Remove")
        End Try
    End Sub

    Public Function IsContainsTid(ByVal tid As String, ByVal c As ClassClient) As ClassVehicleInfo
        Try
            Return c.IsContainsTid(tid)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Answers True as long as the tid key exists, even if RemoveVInfo has emptied its dictionary,
    ''' because the key is never removed. On an exception it also returns True, so the default is to
    ''' send.
    ''' </summary>
    Public Function IsNeedSendTid(ByVal tid As String) As Boolean
        Try
            SyncLock tidClientList.SyncRoot
                If tidClientList.ContainsKey(tid) Then
                    Return True
                Else
                    Return False
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsNeedSendTid")
        End Try
        Return True
    End Function


    Public Sub SendDataToClient(ByVal sendBytes() As Byte, ByVal tid As String)
        Try
            ' Sends happen while tidClientList.SyncRoot is held, so AddVInfo and RemoveVInfo wait
            ' until every send in the loop finishes.
            SyncLock tidClientList.SyncRoot
                If Me.tidClientList.ContainsKey(tid) Then
                    ' Each d.Key is a centerSN and d.Value.Value is that client's TITCP; clients
                    ' that are not connected are skipped.
                    For Each d As KeyValuePair(Of Integer, KeyValuePair(Of Integer, TITCP)) In Me.tidClientList.Item(tid)
                        If d.Value.Value.Connected Then
                            d.Value.Value.Send(sendBytes)
                        End If
                    Next
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendDataToClient")
        End Try
    End Sub

    Public Function GetClientOnlineString() As String
        Try
            Dim list As List(Of ClassClient) = GetClientOnLine()
            Dim strBuidler As New StringBuilder
            If list IsNot Nothing Then
                For Each client As ClassClient In list
                    Try
                        If Not client Is Nothing AndAlso Not client.Itcp Is Nothing Then
                            ' Entries are joined with no separator. An exception for one client is
                            ' swallowed so the other clients are still listed.
                            strBuidler.Append(String.Format("用户名:{0},ip:{1},port:{2}", _
                                                            client.Username, client.Itcp.RemoteIp, _
                                                            client.Itcp.RemotePort))
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
            Return "客户端数量:" & list.Count & "列表为:" & strBuidler.ToString
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClientOnlineString")
        End Try
        Return String.Empty
    End Function

    Public Function GetClientOnLine() As List(Of ClassClient)
        Try
            Dim l As New List(Of ClassClient)
            ' The synchronized wrapper does not guard enumeration, so the loop holds SyncRoot to
            ' keep Add and Remove from changing the table mid-scan. The result is a snapshot list.
            SyncLock clientList.SyncRoot
                '----------加入客户端表队列
                Dim myEnumerator As IEnumerator = clientList.GetEnumerator()
                While (myEnumerator.MoveNext())
                    If (Not myEnumerator.Current Is Nothing) Then
                        Dim de As DictionaryEntry = DirectCast(myEnumerator.Current, DictionaryEntry)
                        If Not de.Value Is Nothing Then
                            l.Add(DirectCast(de.Value, ClassClient))
                        End If
                    End If
                End While
            End SyncLock
            Return l
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClientOnLine")
        End Try
        Return Nothing
    End Function

    Public Sub RemoveVInfo(ByVal tid As String, ByVal client As ClassClient)
        Try
            With client
                ' The client's own table is updated first, then its centerSN is taken out of the
                ' tid's dictionary. The tid key itself stays, even when its dictionary becomes
                ' empty.
                .RemoveVInfo(tid)
            End With
            SyncLock tidClientList.SyncRoot
                If tidClientList.ContainsKey(tid) Then
                    Dim list As Dictionary(Of Integer, KeyValuePair(Of Integer, TITCP)) = _
                        DirectCast(tidClientList(tid), Dictionary(Of Integer, KeyValuePair(Of Integer, TITCP)))
                    If list.ContainsKey(client.centerSN) Then
                        list.Remove(client.centerSN)
                    End If
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveVInfo")
        End Try
    End Sub

    Public Sub AddVInfo(ByVal tid As String, ByVal vi As ClassVehicleInfo, ByVal client As ClassClient)
        Try
            ' Stores client.Itcp as it is now. If Itcp is replaced later, the tid index keeps the
            ' old TITCP until AddVInfo runs again for that tid.
            client.AddVInfo(tid, vi)
            With tidClientList
                SyncLock .SyncRoot
                If .ContainsKey(tid) Then
                    Dim clientDict As Dictionary(Of Integer, KeyValuePair(Of Integer, TITCP)) = _
                        DirectCast(tidClientList(tid), Dictionary(Of Integer, KeyValuePair(Of Integer, TITCP)))
                    Dim clientKp As New KeyValuePair(Of Integer, TITCP)(client.centerSN, client.Itcp)
                    '说明已经客户端连接了
                    If Not clientDict.ContainsKey(client.centerSN) Then
                        clientDict.Add(client.centerSN, clientKp)
                    Else
                        clientDict(client.centerSN) = clientKp
                    End If
                Else
                    ' The first client to follow this tid creates its dictionary.
                    Dim list As New Dictionary(Of Integer, KeyValuePair(Of Integer, TITCP))
                    Dim clientKp As New KeyValuePair(Of Integer, TITCP)(client.centerSN, client.Itcp)
                    list.Add(client.centerSN, clientKp)
                    .Add(tid, list)
                End If
                End SyncLock
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddVInfo")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the live inner dictionary without taking a lock. AddVInfo and RemoveVInfo change it
    ''' only while they hold tidClientList.SyncRoot.
    ''' </summary>
    Public Function GetClientListByTid(ByVal tid As String) As Dictionary(Of Integer, KeyValuePair(Of Integer, TITCP))
        Try
            If tidClientList.ContainsKey(tid) Then
                Return DirectCast(tidClientList(tid), Dictionary(Of Integer, KeyValuePair(Of Integer, TITCP)))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClientListByTid")
        End Try
        Return Nothing
    End Function
End Class
