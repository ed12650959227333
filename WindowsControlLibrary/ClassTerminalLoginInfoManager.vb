''' <summary>
''' Keeps a thread-shared table of terminal login records keyed by terminal ID, plus the record type
''' it stores. The UpDateVehicle overloads insert or refresh records and raise
''' TerminalLoginInfo_newLogin only when a new ID is inserted. A timer started by either constructor
''' periodically removes records whose last event is too old, raising TerminalLoginInfo_LogOff and
''' disposing each one, then reports the remaining count. Readers lock SyncRoot while enumerating
''' and return new lists, but the records in them are the same live objects the table holds.
''' Disposing a record also disposes its TITCP connection.
''' </summary>
<Serializable()> _
Public Class ClassTerminalLoginInfoManager

    ''' <summary>
    ''' The synchronized wrapper makes single Add, Remove and indexer calls thread-safe, but
    ''' enumerating Values is not, so every loop over the table holds SyncRoot.
    ''' </summary>
    Private terminalList As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' The timer is left out of serialization. It is a System.Timers.Timer without a synchronizing
    ''' object, so Elapsed and the events it raises run on thread-pool threads.
    ''' </summary>
    <NonSerialized()> _
    Private WithEvents TimerVehicleIsOnline As New System.Timers.Timer

    Public Event TerminalLoginInfo_newLogin(ByVal o As Object, ByVal t As ClassTerminalLoginInfo)
    Public Event TerminalLoginInfo_LogOff(ByVal o As Object, ByVal t As ClassTerminalLoginInfo)
    Public Event TerminalLoginInfo_TotalReport(ByVal o As Object, ByVal t As Integer)

    ''' <summary>
    ''' Timer period in milliseconds; 60000 is one minute between sweeps.
    ''' </summary>
    Private checkInteral As Integer = 60000
    ''' <summary>
    ''' A record is swept once DateDiff in minutes since lastEventTime exceeds this value.
    ''' </summary>
    Private terminalOfflineMinute As Integer = 10

    ''' <summary>
    ''' Builds a fresh list under the lock, so callers can iterate it without holding SyncRoot.
    ''' </summary>
    Public Function GetTerminalListByAcc(ByVal accState As WindowsControlLibrary.EnumIsPowerOn) As List(Of ClassTerminalLoginInfo)
        Try
            SyncLock terminalList.SyncRoot

                Dim tlList As New List(Of ClassTerminalLoginInfo)
                For Each tl As ClassTerminalLoginInfo In terminalList.Values
                    If tl.IsPowerOn = accState Then
                        tlList.Add(tl)
                    End If
                Next
                Return tlList
            End SyncLock
        Catch ex As Exception

        End Try
        ' Reached only when an exception is swallowed, so callers get Nothing rather than an empty
        ' list.
        Return Nothing
    End Function

    Public Function GetTerminalList() As List(Of ClassTerminalLoginInfo)
        SyncLock terminalList.SyncRoot
            Dim tlList As New List(Of ClassTerminalLoginInfo)
            For Each tl As ClassTerminalLoginInfo In terminalList.Values
                tlList.Add(tl)
            Next
            ' Sorts by string comparison of IDs, so "10" comes before "9".
            tlList.Sort(Function(t1 As ClassTerminalLoginInfo, t2 As ClassTerminalLoginInfo) t1.terminalID.CompareTo(t2.terminalID))
            Return tlList
        End SyncLock
    End Function

    Public Function GetTerminalCount() As Integer
        ' Read without the lock, so the count may already be stale when the caller uses it.
        Return terminalList.Count
    End Function

    ''' <summary>
    ''' chkInteral must be positive; otherwise setting Interval throws, the catch swallows it, and
    ''' no sweep ever runs.
    ''' </summary>
    Public Sub New(ByVal chkInteral As Integer, ByVal offlineMinute As Integer)
        Me.checkInteral = chkInteral
        Me.terminalOfflineMinute = offlineMinute
        Try
            With TimerVehicleIsOnline
                .Interval = checkInteral
                .Start()
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the field defaults: a 60000 ms period and a 10-minute offline limit.
    ''' </summary>
    Public Sub New()
        Try
            With TimerVehicleIsOnline
                .Interval = checkInteral
                .Start()
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reverse lookup by a linear scan comparing socket handles, returning the first matching ID or
    ''' Nothing.
    ''' </summary>
    Public Function GetTid(ByVal itcp As TITCP) As String

        Try
            SyncLock terminalList.SyncRoot

                For Each tl As ClassTerminalLoginInfo In terminalList.Values
                    With tl
                        If tl.ITcp IsNot Nothing Then
                            If tl.ITcp.socketHandle = itcp.socketHandle Then
                                Return tl.terminalID
                            End If
                        End If
                    End With
                Next
                Return Nothing

            End SyncLock
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the stored record or Nothing. A Nothing tID makes ContainsKey throw, which is
    ''' swallowed and yields Nothing.
    ''' </summary>
    Public Function IsContainsTerminal(ByVal tID As String) As ClassTerminalLoginInfo

        Try
            If terminalList.ContainsKey(tID) Then
                Return terminalList(tID)
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Public Sub RemoveTerminal(ByVal tid As String)

        Try
            ' The Hashtable indexer returns Nothing for an unknown key, so an absent ID is a
            ' no-op. The connection is left open.
            Dim ti As ClassTerminalLoginInfo = terminalList(tid)
            If Not ti Is Nothing Then
                terminalList.Remove(tid)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "terminalLoginInfoManager_RemoveTerminal")
        End Try

    End Sub

    Public Sub RemoveAndDisconnectTerminal(ByVal tid As String)

        Try
            Dim ti As ClassTerminalLoginInfo = terminalList(tid)
            If ti IsNot Nothing Then
                ' Removed before closing, so the sweep cannot pick the record up again. A Nothing
                ' ITcp throws after removal, and the record is then logged but not disposed.
                terminalList.Remove(tid)
                ti.ITcp.Close()
                ti.Dispose()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "terminalLoginInfoManager_RemoveAndDisconnectTerminal")
        End Try

    End Sub
     

    ''' <summary>
    ''' Replaces the stored object wholesale and raises no newLogin event, even when the ID is new.
    ''' </summary>
    Public Sub UpDateVehicle(ByVal tid As String, ByVal t As ClassTerminalLoginInfo)

        Try
            If terminalList.ContainsKey(tid) Then
                terminalList(tid) = t
            Else
                terminalList.Add(tid, t)
            End If
        Catch ex As Exception
        End Try

    End Sub

    Public Sub UpdateLoginDate(ByVal tid As String)
        Try
            Dim t As ClassTerminalLoginInfo = IsContainsTerminal(tid)
            If t IsNot Nothing Then
                With t
                    .loginTime = Now
                    .loginTime = Now
                    ' Refreshing lastEventTime keeps the record out of the next sweep.
                    .lastEventTime = Now
                    .isOnline = True
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateLoginDate")
        End Try
    End Sub

    ''' <summary>
    ''' Returns IDs only, so callers hold no references to records.
    ''' </summary>
    Public Function GetTerminalListByInfoSeq(ByVal infoSeq As String) As List(Of String)
        SyncLock terminalList.SyncRoot
            Return (From tl In terminalList.Values.Cast(Of ClassTerminalLoginInfo)() Where tl.tInfoSeq = infoSeq).ToList.Select(Function(ti) ti.terminalID).ToList
        End SyncLock
    End Function

    ''' <summary>
    ''' Overload for callers that supply the remote address and coordinates explicitly; Lng and Lat
    ''' are overwritten with 0.0 when omitted.
    ''' </summary>
    Public Sub UpDateVehicle(ByVal tid As String, ByVal rip As String, ByVal rport As Integer, ByVal itcp As TITCP, ByVal isvalide As EnumIsValideGps, ByVal loginMode As WindowsControlLibrary.EnumTerminalLoginMode, Optional ByVal infoSeq As String = "", Optional ByVal lng As Double = 0.0, Optional ByVal lat As Double = 0.0)

        Try
            Dim t As ClassTerminalLoginInfo = IsContainsTerminal(tid)
            If t IsNot Nothing Then                
                '更新登入时间、最后时间
                With t
                    .terminalID = tid
                    .loginTime = Now
                    .lastEventTime = Now
                    .isOnline = True
                    ' The info source is only filled in while empty. A Nothing tInfoSeq makes
                    ' Length throw, and the swallowed exception skips every later assignment.
                    If .tInfoSeq.Length = 0 Then
                        .tInfoSeq = infoSeq
                    End If
                    .tIP = rip
                    .tPort = rport
                    .IsValide = isvalide
                    .LoginMode = loginMode
                    .Lng = lng
                    .Lat = lat
                End With               

                ' A Nothing itcp keeps the existing connection.
                If itcp IsNot Nothing Then
                    t.ITcp = itcp
                End If
                terminalList(tid) = t
            Else
                Dim ti As New ClassTerminalLoginInfo
                With ti
                    .terminalID = tid
                    .loginTime = Now
                    .lastEventTime = Now
                    .isOnline = True
                    .tInfoSeq = infoSeq
                    .tIP = rip
                    .tPort = rport
                    .IsValide = isvalide
                    .LoginMode = loginMode
                    .Lng = lng
                    .Lat = lat
                End With
                ti.ITcp = itcp
                ' If another thread adds the same ID between the lookup and this call, Add throws,
                ' the catch swallows it, and no newLogin event fires.
                terminalList.Add(ti.terminalID, ti)
                ' Raised on the caller's thread, with the new record as both sender and argument.
                RaiseEvent TerminalLoginInfo_newLogin(ti, ti)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Overload that takes address and port from the connection. Unlike the other overload, infoSeq
    ''' always overwrites tInfoSeq, defaulting to "0".
    ''' </summary>
    Public Sub UpDateVehicle(ByVal tid As String, ByVal itcp As TITCP, ByVal isvalide As EnumIsValideGps, ByVal loginMode As WindowsControlLibrary.EnumTerminalLoginMode, Optional ByVal infoSeq As String = "0")

        Try
            Dim t As ClassTerminalLoginInfo = IsContainsTerminal(tid)
            If t IsNot Nothing Then
                '更新登入时间、最后时间
                With t
                    .terminalID = tid
                    .loginTime = Now
                    .lastEventTime = Now
                    .isOnline = True
                    .tInfoSeq = infoSeq
                    ' A Nothing itcp keeps the address and port of the existing connection.
                    If itcp IsNot Nothing Then
                        .tIP = itcp.RemoteIp
                        .tPort = itcp.RemotePort
                    End If
                    .IsValide = isvalide
                    .LoginMode = loginMode
                End With
                If itcp IsNot Nothing Then
                    t.ITcp = itcp
                End If
                terminalList(tid) = t

            Else
                Dim ti As New ClassTerminalLoginInfo
                With ti
                    .terminalID = tid
                    .loginTime = Now
                    .lastEventTime = Now
                    .isOnline = True
                    .tInfoSeq = infoSeq
                    ' A new terminal needs a non-Nothing itcp; otherwise this throws, the
                    ' exception is swallowed and nothing is added.
                    .tIP = itcp.RemoteIp
                    .tPort = itcp.RemotePort
                    .IsValide = isvalide
                    .LoginMode = loginMode
                End With
                ti.ITcp = itcp
                terminalList.Add(ti.terminalID, ti)
                RaiseEvent TerminalLoginInfo_newLogin(ti, ti)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Runs in two phases: collect stale records under one lock, then remove each under its own
    ''' lock and raise events outside it, so handlers never hold SyncRoot.
    ''' </summary>
    Private Sub TimerVehicleIsOnline_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TimerVehicleIsOnline.Elapsed
        Try
            Dim tlList As New List(Of ClassTerminalLoginInfo)
            '操作账号 对象不为空 并且 （当前时间 - 上报最后时间） > 设置的离线时间
            SyncLock terminalList.SyncRoot
                For Each tl As ClassTerminalLoginInfo In terminalList.Values

                    With tl
                        ' DateDiff counts minute boundaries crossed, not elapsed time. With
                        ' lastEventTime 10:00:59 and Now 10:11:00 it returns 11, exceeding 10, so
                        ' the record is swept after about ten minutes and one second.
                        If (DateDiff(DateInterval.Minute, .lastEventTime, Now) > terminalOfflineMinute) Then
                            tlList.Add(tl)
                        End If
                    End With
                Next
            End SyncLock
            For Each tl As ClassTerminalLoginInfo In tlList
                SyncLock terminalList.SyncRoot
                    ' Recheck because, between phases, the ID may have been removed (the indexer
                    ' returns Nothing), replaced by another object, or refreshed by a new event.
                    If terminalList(tl.terminalID) IsNot tl OrElse DateDiff(DateInterval.Minute, tl.lastEventTime, Now) <= terminalOfflineMinute Then
                        Continue For
                    End If
                    terminalList.Remove(tl.terminalID)
                End SyncLock
                ' LogOff fires before Dispose, so handlers still see the populated fields.
                RaiseEvent TerminalLoginInfo_LogOff(tl, tl)
                ' Dispose also disposes the record's TITCP.
                tl.Dispose()
            Next
            tlList = Nothing
            ' Both arguments carry the post-sweep count, the first boxed as Object.
            RaiseEvent TerminalLoginInfo_TotalReport(terminalList.Count, terminalList.Count)
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Per-terminal login state and last reported position. Instances are shared live objects, so
''' changes through any reference are visible to the manager's table.
''' </summary>
<Serializable()> _
Public Class ClassTerminalLoginInfo
    Implements IDisposable

    Public Property terminalID As String

    ''' <summary>
    ''' 登入终端的TCP_socket
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ITcp As TITCP

    Public Property tIP As String

    Public Property tPort As Integer

    ''' <summary>
    ''' Both timestamps start at construction time, so a fresh record counts as recent for the
    ''' sweep.
    ''' </summary>
    Public Property loginTime() As DateTime = Now
    Public Property lastEventTime() As DateTime = Now
    Public Property isOnline As Boolean
    ''' <summary>
    ''' 上级信息源
    ''' </summary>
    ''' <remarks></remarks>
    Public Property tInfoSeq As String

    Public Property IsPowerOn As WindowsControlLibrary.EnumIsPowerOn

    Public Property IsValide As WindowsControlLibrary.EnumIsValideGps

    Public Property Angle As Short

    Public Property Speed As Short

    Public Property Lat As Double

    Public Property Lng As Double

    Public Property LoginMode As WindowsControlLibrary.EnumTerminalLoginMode

    Public Overrides Function ToString() As String
        With Me
            ' Comma-joined in a fixed field order; dates and doubles are formatted with the
            ' current culture.
            Return terminalID & "," & .loginTime & "," & .lastEventTime & "," & .tIP & "," & .tPort & "," & .Lng & "," & .Lat & "," & .Speed & "," & .Angle & "," & .LoginMode
        End With
    End Function

    Private disposedValue As Boolean ' 检测冗余的调用
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes repeated Dispose calls no-ops.
        If Not Me.disposedValue Then
            If disposing Then
                Try
                    ' Assigning Nothing to value-type properties sets their defaults (0, False,
                    ' DateTime.MinValue, the zero enum value). ITcp is disposed but its reference
                    ' is kept.
                    Me.Angle = Nothing
                    Me.isOnline = Nothing
                    Me.IsPowerOn = Nothing
                    Me.IsValide = Nothing
                    Me.lastEventTime = Nothing
                    Me.Lat = Nothing
                    Me.Lng = Nothing
                    Me.loginTime = Nothing
                    Me.Speed = Nothing
                    Me.terminalID = Nothing
                    Me.tInfoSeq = Nothing
                    Me.tIP = Nothing
                    Me.tPort = Nothing
                    If Me.ITcp IsNot Nothing Then
                        Me.ITcp.Dispose()
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
        ' Set on every call, including disposing = False.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。请将清理代码放入上面的 Dispose(bool disposing) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
