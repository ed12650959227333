''' <summary>
''' Keeps the list of connected LED servers that the timer thread and outside callers share, with
''' SyncLock on the list itself guarding each use inside this class. Lookups turn a socket handle, a
''' center serial number, or a user name and password into a server or its list index, and Update,
''' UpdateLastTime and the per-index terminal queries take that index. Vehicle add and remove find
''' the server by center serial number and keep one entry per terminal ID. A one-minute timer closes
''' and drops idle servers, and the send methods deliver bytes only to servers whose terminal list
''' holds the given terminal ID. GetSplit cuts incoming bytes at each adjacent pair of 0x7E bytes
''' and raises FoundSplit for each piece.
''' </summary>
Public Class ClassLedServerManager
    Dim ledServerList As New List(Of ClassLedServer)
    ''' <summary>
    ''' WithEvents lets the Handles clause on TimerForLedServerLogin_Tick attach to Elapsed.
    ''' </summary>
    Private WithEvents TimerForLedServerLogin As New Timers.Timer
    ''' <summary>
    ''' Returns the live list itself, so changes made through it affect this manager. The methods
    ''' here hold SyncLock on it; a caller that walks it, or keeps a position between calls, does too.
    ''' </summary>
    Public Function GetLEDServerList() As List(Of ClassLedServer)
        Return ledServerList
    End Function
    Sub New()
        ' 60000 ms is one minute; AutoReset keeps its default True, so Elapsed fires again every
        ' minute after Start.
        TimerForLedServerLogin.Interval = 60000
        TimerForLedServerLogin.Start()
    End Sub
#Region "建立一个LED用户实际上对应多个终端车辆"
    Public Sub RemoveVehicleByCentersn(ByVal csn As Integer, ByVal v As ClassVehicleInfo)
        Try
            SyncLock ledServerList
                ' SyncLock re-enters when the same thread already holds the lock, so the lookup's
                ' own SyncLock on the list does not deadlock here.
                Dim ledServerIndex As Integer = Me.GetLedServerByCenterSN(csn)
                ' An unknown center serial number leaves everything unchanged and logs nothing.
                If ledServerIndex = -1 Then Exit Sub
                Dim LedTerminalIndex As Integer = Me.IsContainsTerminal(ledServerList(ledServerIndex).TerminalList, v)
                If LedTerminalIndex <> -1 Then
                    ledServerList(ledServerIndex).TerminalList.Remove(ledServerList(ledServerIndex).TerminalList(LedTerminalIndex))
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveVehicleByCentersn")
        End Try
    End Sub
    Public Sub AddVehicleByCentersn(ByVal csn As Integer, ByVal v As ClassVehicleInfo)
        Try
            SyncLock ledServerList
                Dim ledServerIndex As Integer = Me.GetLedServerByCenterSN(csn)
                If ledServerIndex = -1 Then Exit Sub
                Dim LedTerminalIndex As Integer = Me.IsContainsTerminal(ledServerList(ledServerIndex).TerminalList, v)
                ' Works as an upsert keyed on TId: an existing entry is replaced at its position,
                ' so this method never adds a second entry for the same terminal.
                If LedTerminalIndex = -1 Then
                    ledServerList(ledServerIndex).TerminalList.Add(v)
                Else
                    ledServerList(ledServerIndex).TerminalList(LedTerminalIndex) = v
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddVehicleByCentersn")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the position of the first entry whose TId equals v.TId, or -1. If v is Nothing and
    ''' the list is not empty, the comparison throws, which is logged and gives -1.
    ''' </summary>
    Public Function IsContainsTerminal(ByVal tmList As List(Of ClassVehicleInfo), ByVal v As ClassVehicleInfo) As Integer
        Try
            Dim i As Integer = 0
            For Each view As ClassVehicleInfo In tmList
                If view.TId = v.TId Then
                    Return i
                Else
                    i += 1
                End If
            Next
            Return -1
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsTerminal")
        End Try
        Return -1
    End Function
#End Region
    ''' <summary>
    ''' Elapsed is raised on a thread-pool thread once a minute. It holds SyncLock on ledServerList,
    ''' so it waits for the other callers touching the list, and they for it.
    ''' </summary>
    Private Sub TimerForLedServerLogin_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerForLedServerLogin.Elapsed
        Try
            SyncLock ledServerList
                ' Entries are collected first and removed after the loop, because removing from a
                ' List during For Each makes the enumerator throw.
                Dim toRemove As New List(Of ClassLedServer)
                For Each v As ClassLedServer In ledServerList
                    Try
                        ' DateDiff counts minute boundaries crossed, not elapsed minutes: a last
                        ' event at 10:00:59 and Now at 10:06:00 gives 6, so the server is dropped
                        ' after only about five minutes and one second.
                        If DateDiff(DateInterval.Minute, v.LastEventTime, Now()) > 5 Then
                            ' Close runs before the server is queued, so if Close throws, the
                            ' server stays in the list and is tried again on the next tick.
                            v.ItcpLed.Close()
                            toRemove.Add(v)
                        End If
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "TimerForLedServerLogin_Tick")
                    End Try
                Next
                For Each v As ClassLedServer In toRemove
                    ledServerList.Remove(v)
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "TimerForLedServerLogin_Tick")
        End Try
    End Sub
    ''' <summary>
    ''' Adds without checking for an entry with the same socket or user. Add has no Try, so
    ''' exceptions reach the caller.
    ''' </summary>
    Public Sub Add(ByVal ls As ClassLedServer)
        SyncLock ledServerList
            ledServerList.Add(ls)
        End SyncLock
    End Sub
    Public Sub Update(ByVal lsIndex As Integer, ByVal ls As ClassLedServer)
        SyncLock ledServerList
            ' lsIndex is expected to come from one of the index lookups; an out-of-range value
            ' throws ArgumentOutOfRangeException to the caller, since there is no Try here.
            ledServerList(lsIndex) = ls
        End SyncLock
    End Sub
    Public Sub UpdateLastTime(ByVal lsIndex As Integer, ByVal lastTime As DateTime)
        SyncLock ledServerList
            ledServerList(lsIndex).LastEventTime = lastTime
        End SyncLock
    End Sub
#Region "GetLedserver"
    Public Function GetLedServer(ByVal itcp As TITCP) As ClassLedServer
        Try
            SyncLock ledServerList
                Dim index As Integer = 0
                While index < ledServerList.Count
                    Dim ls = ledServerList.Item(index)
                    ' Matches on socketHandle and returns the first hit. An entry whose ItcpLed is
                    ' Nothing throws here, and the exception is logged and gives Nothing without
                    ' checking the entries after it.
                    If ls.ItcpLed.socketHandle = itcp.socketHandle Then
                        Return ledServerList.Item(index)
                    End If
                    index += 1
                End While
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLedServer")
        End Try
        Return Nothing
    End Function
    Public Function GetLedServerIndex(ByVal itcp As TITCP) As Integer
        Try
            SyncLock ledServerList
                Dim index As Integer = 0
                While index < ledServerList.Count
                    Dim ls = ledServerList.Item(index)
                    If ls.ItcpLed.socketHandle = itcp.socketHandle Then
                        Return index
                    End If
                    index += 1
                End While
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLedServerIndex")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns the index of the first server whose UserInfo.CenterSN equals csn, or -1. The vehicle
    ''' add and remove methods use this to choose the server.
    ''' </summary>
    Public Function GetLedServerByCenterSN(ByVal csn As Integer) As Integer
        Try
            SyncLock ledServerList
                Dim index As Integer = 0
                While index < ledServerList.Count
                    Dim ls = ledServerList.Item(index)
                    If ls.UserInfo.CenterSN = csn Then
                        Return index
                    End If
                    index += 1
                End While
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLedServerByCenterSN")
        End Try
        Return -1
    End Function
    Public Function GetLedServerIndex(ByVal ls As ClassLedServer) As Integer '返回-1则未登录
        Try
            SyncLock ledServerList
                Dim index As Integer = 0
                While index < ledServerList.Count
                    Dim lsTmp = ledServerList.Item(index)
                    ' Name and password are both compared after ToLower, so a stored "Admin"/"Pw1"
                    ' matches a login of "admin"/"PW1". And, unlike AndAlso, always evaluates both
                    ' comparisons.
                    If lsTmp.UserInfo.UserName.ToLower = ls.UserInfo.UserName.ToLower And lsTmp.UserInfo.UserPwd.ToLower = ls.UserInfo.UserPwd.ToLower Then Return index
                    index += 1
                End While
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLedServerIndex")
        End Try
        Return -1
    End Function
    Public Function IsLedServerLogin(ByVal itcp As TITCP) As Integer '返回-1则未登录
        Try
            SyncLock ledServerList
                Dim index As Integer = 0
                While index < ledServerList.Count
                    Dim lsTmp = ledServerList.Item(index)
                    ' Uses the same socket-handle test as GetLedServerIndex(TITCP); a non-negative
                    ' result is an index usable with Update and UpdateLastTime.
                    If lsTmp.ItcpLed.socketHandle = itcp.socketHandle Then Return index
                    index += 1
                End While
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsLedServerLogin")
        End Try
        Return -1
    End Function
#End Region
    Public Function GetOnlineTerminalListByItcp(ByVal lsIndex As Integer, ByVal tList As List(Of ClassTerminalLoginInfo)) As List(Of ClassTerminalLoginInfo)
        Try
            SyncLock ledServerList
                Dim onLineList As New List(Of ClassTerminalLoginInfo)
                ' Keeps the entries of tList whose terminalID is in the server's TerminalList, in
                ' tList's order and with duplicates kept. For example, IDs {A,B,C} against a
                ' server holding A and C give {A,C}. The result is an empty list when nothing
                ' matches, but Nothing when an exception occurs, such as a bad lsIndex.
                For Each t As ClassTerminalLoginInfo In tList
                    Dim v = ledServerList(lsIndex).GetTerminalByTid(t.terminalID)
                    If v IsNot Nothing Then
                        onLineList.Add(t)
                    End If
                Next
                ' Returning from inside SyncLock releases the lock as the block exits.
                Return onLineList
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOnlineTerminalListByItcp")
        End Try
        Return Nothing
    End Function
    Public Function GetAccOnTerminalListByItcp(ByVal lsIndex As Integer, ByVal tList As List(Of ClassTerminalLoginInfo)) As List(Of ClassTerminalLoginInfo)
        Try
            SyncLock ledServerList
                Dim AccOnList As New List(Of ClassTerminalLoginInfo)
                ' Uses the same filter as GetOnlineTerminalListByItcp: an entry is kept when its
                ' terminal ID is in the server's TerminalList.
                For Each t As ClassTerminalLoginInfo In tList
                    Dim v = ledServerList(lsIndex).GetTerminalByTid(t.terminalID)
                    If v IsNot Nothing Then
                        AccOnList.Add(t)
                    End If
                Next
                Return AccOnList
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAccOnTerminalListByItcp")
        End Try
        Return Nothing
    End Function

#Region "处理各种状态"
    Public Sub SendVehicleChangeStateToLedServer(ByVal ledXmlManager As ClassLedXml, ByVal writeFile As Boolean, ByVal tid As String, ByVal isOnLine As Boolean)
        Try
            SyncLock ledServerList
                ' Each server that holds tid gets its own message, built from that server's
                ' vehicle entry. All sends run while the list lock is held, so the timer and other
                ' callers wait until the loop ends.
                For Each lsv As ClassLedServer In ledServerList
                    Dim tv As ClassVehicleInfo = lsv.GetTerminalByTid(tid)
                    If tv IsNot Nothing Then
                        ' The one-element list limits SendBytesToLedServer to this server.
                        SendBytesToLedServer(New List(Of ClassLedServer)(New ClassLedServer() {lsv}), ledXmlManager.CreateCHANGEOFSTATE_INFO(tv.TId, isOnLine), writeFile, tid)
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendVehicleChangeStateToLedServer")
        End Try
    End Sub
    Public Sub SendVehicleChangeStateExToLedServer(ByVal ledXmlManager As ClassLedXml, ByVal writeFile As Boolean, ByVal tid As String, ByVal isOnLine As Boolean)
        Try
            SyncLock ledServerList
                For Each lsv As ClassLedServer In ledServerList
                    Dim tv As ClassVehicleInfo = lsv.GetTerminalByTid(tid)
                    If tv IsNot Nothing Then
                        ' Differs from SendVehicleChangeStateToLedServer only in passing the whole
                        ' vehicle record to CreateCHANGEOFSTATE_INFOEx.
                        SendBytesToLedServer(New List(Of ClassLedServer)(New ClassLedServer() {lsv}), ledXmlManager.CreateCHANGEOFSTATE_INFOEx(tv, isOnLine), writeFile, tid)
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendVehicleChangeStateExToLedServer")
        End Try
    End Sub
    Public Sub SendDownLoadDataToLedServer(ByVal ledXmlManager As ClassLedXml, ByVal tid As String, ByVal writeFile As Boolean, ByVal b() As Byte)
        Try
            SyncLock ledServerList
                For Each lsv As ClassLedServer In ledServerList
                    Dim tv As ClassVehicleInfo = lsv.GetTerminalByTid(tid)
                    If tv IsNot Nothing Then
                        ' The raw bytes b go to the XML manager, and its result is what gets sent.
                        SendBytesToLedServer(New List(Of ClassLedServer)(New ClassLedServer() {lsv}), ledXmlManager.CreateLedDownLoadDataToLedServer(tv.TId, b), writeFile, tid)
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendDownLoadDataToLedServer")
        End Try
    End Sub
#End Region
#Region "send bytes to led server"
    Public Sub SendBytesToLedServer(ByVal lslist As List(Of ClassLedServer), ByVal b() As Byte, ByVal writeLog As Boolean, ByVal tid As String)
        Try
            ' This method does not lock ledServerList; it walks only lslist and each server's
            ' TerminalList. Every matching server is sent the same array.
            For Each ls As ClassLedServer In lslist
                If writeLog Then
                    ' With writeLog set, one hex dump is logged before the membership check for
                    ' each server, and another after each successful send.
                    My.Application.Log.WriteEntry("准备send data to LED发布:" & BitConverter.ToString(b))
                End If
                Dim tv As ClassVehicleInfo = ls.GetTerminalByTid(tid)
                ' Only servers that hold tid receive the bytes. A send failure is logged and the
                ' loop goes on with the remaining servers.
                If tv IsNot Nothing Then
                    Try
                        ls.ItcpLed.Send(b)
                        If writeLog Then
                            My.Application.Log.WriteEntry("send data to LED发布:" & BitConverter.ToString(b))
                        End If
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendBytesToLedServer4")
                    End Try
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendBytesToLedServer4")
        End Try
    End Sub
    Public Sub SendByteToLed(ByVal tid As String, ByVal sendInfoByte() As Byte, ByVal t As ClassTerminalLoginInfo, ByVal ledServer As ClassTcpServer, ByVal writeLog As Boolean)
        Try
            ' Handlers run synchronously on the calling thread, and an exception from a handler is
            ' caught and logged here. With no handler attached, RaiseEvent does nothing.
            RaiseEvent needSendDataToTerminal(tid, sendInfoByte, ledServer, writeLog, t)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendByteToLed")
        End Try
    End Sub
    Public Event needSendDataToTerminal(ByVal tid As String, ByVal sendInfoByte() As Byte, ByVal ledServer As ClassTcpServer, ByVal writeLog As Boolean, ByVal ti As ClassTerminalLoginInfo)
#End Region
#Region "发送司机呼叫"
    Public Function GetSendLedAlertToLed() As Array
        ' A new array is built on each call, so a caller may modify the result without affecting
        ' later calls.
        Return New Byte() {&H7E, &H43, 0, &HB, 0, 0, &H41, &H4C, &H41, &H52, 0, 5, &HF5, &H44, &H7E}
    End Function
    Public Function GetSendLedCancelAlertToLed() As Array
        Return New Byte() {&H7E, &H43, 0, 9, 0, 0, &H55, &H41, &H4C, &H4D, &H6B, &H7A, &H7E}
    End Function
#End Region
    Public Event FoundSplit(ByVal o As Object, ByVal b As Byte())
    Public Sub GetSplit(ByVal b As Byte(), ByVal tid As String)
        Try
            ' Each call raises the part up to the first adjacent 0x7E pair, then recurses on the
            ' rest. The recursion depth therefore grows with the number of pairs, and the final
            ' remainder is raised as the last piece.
            Dim splitIndex As Integer = FindSplit(b)
            If splitIndex <> -1 Then
                ' newb(splitIndex) declares splitIndex+1 elements, so the piece ends with the
                ' first 0x7E of the pair. For b={01,7E,7E,02}, FindSplit gives 1 and the piece is
                ' {01,7E}.
                Dim newb(splitIndex) As Byte
                Array.Copy(b, 0, newb, 0, newb.Length)
                RaiseEvent FoundSplit(tid, newb)
                ' Array.Resize assigns a new array to newb, so the piece already raised is not
                ' changed. The rest starts at the second 0x7E, which gives {7E,02} in the example;
                ' that has no pair and is raised whole.
                Array.Resize(newb, b.Length - newb.Length)
                Array.Copy(b, splitIndex + 1, newb, 0, newb.Length)
                GetSplit(newb, tid)
            Else
                RaiseEvent FoundSplit(tid, b)
            End If
        Catch ex As Exception
            ' The log entry carries the stack trace and the full input in hex.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSplit_ledserver" & ex.StackTrace & BitConverter.ToString(b))
        End Try
    End Sub
    Private Function FindSplit(ByVal b() As Byte) As Integer
        Try
            Dim i As Integer = 0
            ' The loop stops at Length-1 so b(i+1) stays in range, and empty or one-byte input
            ' returns -1. The result is the first byte of the first pair, so {7E,7E,7E} gives 0.
            While i < b.Length - 1
                If b(i) = &H7E And b(i + 1) = &H7E Then
                    Return i
                End If
                i += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FindSplit")
        End Try
        Return -1
    End Function
End Class
