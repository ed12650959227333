' Tracks vehicles travelling between configured start and end points. Point-pair configs are read
' per terminal from SQL Server stored procedures into gpsPointTcList. They are then grouped by
' terminal id into gpsPointTcListForBatch entries, each holding the chosen config, a status and
' the start and end messages. BatchTc passes each high-precision position to JudgeForCurrentTc,
' which moves an entry from the start radius into the corridor and then into the end radius,
' writing a log row and raising leaveGpsPoint or arrivalGpsPoint at those steps. InitGpsPointTc
' must run before BatchTc or ReadCurrentStatus can find an entry, and tcLock serialises message
' handling, status saving and timer reloads.
Imports WindowsControlLibrary.Mapx

Public Class ClassGpsPointTcManager
    ''' <summary>
    ''' O receives the triggering ClassSendMsg, cTime its MyRecDate, and totalTime the seconds
    ''' between the trip's start message and end message.
    ''' </summary>
    Public Delegate Sub arrivalGpsPointEventHandler(ByVal O As Object, ByVal vno As String, ByVal cTime As Date, ByVal pointName As String, ByVal totalTime As Integer, ByVal isTimeOut As Boolean, ByVal tid As String)
    Public Event arrivalGpsPoint As arrivalGpsPointEventHandler
    ''' <summary>
    ''' Raised once per trip, when a terminal whose status is the start-radius value is first seen
    ''' in the corridor between start and end.
    ''' </summary>
    Public Delegate Sub leaveGpsPointEventHandler(ByVal o As Object, ByVal vno As String, ByVal tid As String, ByVal ctime As Date, ByVal pointName As String)
    Public Event leaveGpsPoint As leaveGpsPointEventHandler

    ''' <summary>
    ''' Every config row loaded by InitGpsPointTc, in reader order; one terminal id can own several
    ''' rows.
    ''' </summary>
    Private gpsPointTcList As List(Of ClassGpsPointTC)
    ''' <summary>
    ''' One entry per terminal id, carrying the tracking state that persists between messages and
    ''' across config reloads.
    ''' </summary>
    Private gpsPointTcListForBatch As List(Of ClassGpsPointTcForBatch)
    ''' <summary>
    ''' Declared WithEvents so that Elapsed reaches recConfigTimer_Elapsed.
    ''' </summary>
    Private WithEvents recConfigTimer As Timers.Timer
    ''' <summary>
    ''' Stored by InitGpsPointTc(String) and reused by every timer reload.
    ''' </summary>
    Private databaseConnectStr As String
    Private ReadOnly tcLock As New Object

    ''' <summary>
    ''' Returns the field itself, so changes a caller makes to this list are seen by the next
    ''' InitGpsPointTcForBatch.
    ''' </summary>
    Public Function GetGpsPointTcList() As List(Of ClassGpsPointTC)
        Return gpsPointTcList
    End Function
    ''' <summary>
    ''' The timer is created but never started here, so no periodic reload happens with this
    ''' constructor.
    ''' </summary>
    Public Sub New()
        gpsPointTcList = New List(Of ClassGpsPointTC)
        gpsPointTcListForBatch = New List(Of ClassGpsPointTcForBatch)
        recConfigTimer = New Timers.Timer
        databaseConnectStr = String.Empty
    End Sub

    ''' <summary>
    ''' The interval is in milliseconds and the timer starts at once; each reload uses
    ''' databaseConnectStr, which stays empty until InitGpsPointTc(String) is called.
    ''' </summary>
    Public Sub New(interval As Integer)
        gpsPointTcList = New List(Of ClassGpsPointTC)
        gpsPointTcListForBatch = New List(Of ClassGpsPointTcForBatch)
        recConfigTimer = New Timers.Timer
        databaseConnectStr = String.Empty
        With recConfigTimer
            .Interval = interval
            .Start()
        End With
    End Sub

    Public Sub SaveCurrentStatus(fileName As String)
        Try
            Dim s As New Text.StringBuilder
            ' The lock keeps BatchTc and timer reloads from changing the batch list while it is
            ' being serialised.
            SyncLock tcLock
                For Each item As ClassGpsPointTcForBatch In gpsPointTcListForBatch
                    s.Append(item.ToString)
                    ' Each entry's text is followed by "*", and ReadCurrentStatus splits on that
                    ' character, so the round trip depends on no entry's text containing "*".
                    s.Append("*")
                Next
            End SyncLock
            With My.Computer.FileSystem
                ' The False argument overwrites the file instead of appending to it.
                .WriteAllText(fileName, s.ToString, False)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveCurrentStatus")
        End Try
    End Sub

    ''' <summary>
    ''' Restores only entries whose Tid is already in gpsPointTcListForBatch, so the config must be
    ''' loaded first; a missing file leaves all state unchanged.
    ''' </summary>
    Public Sub ReadCurrentStatus(fileName As String)
        Try
            Dim s As String = String.Empty
            With My.Computer.FileSystem
                If .FileExists(fileName) Then
                    s = .ReadAllText(fileName)
                Else
                    Return
                End If
            End With
            ' The trailing "*" written by SaveCurrentStatus yields a final empty piece, which the
            ' length check skips.
            Dim strList() As String = s.Split("*"c)
            For Each _s As String In strList
                If _s.Length > 0 Then
                    Dim CB As New ClassGpsPointTcForBatch
                    CB.FromStr(_s)
                    ' Pieces whose parsed Tid is missing or empty are ignored, as are tids that
                    ' are no longer configured.
                    If Not CB.Tid Is Nothing Then
                        If CB.Tid.Length > 0 Then
                            Dim indexInGpsPointTcListForBatch As Integer = IsGpsPointTcListForBatchContainsTid(CB.Tid)
                            If indexInGpsPointTcListForBatch <> -1 Then
                                ' Only the four tracking fields are copied; the entry keeps the
                                ' GpsPointTcList built from the current config.
                                With gpsPointTcListForBatch(indexInGpsPointTcListForBatch)
                                    .CurrentStatus = CB.CurrentStatus
                                    .CurrentTc = CB.CurrentTc
                                    .EndSm = CB.EndSm
                                    .StartSm = CB.StartSm
                                End With
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadCurrentStatus")
        End Try
    End Sub

    ''' <summary>
    ''' Opens and disposes its own connection; returns Nothing if opening or querying fails, so
    ''' callers must check for it.
    ''' </summary>
    Public Function GetGpsPointTcLogByDate(vno As String, st As Date, et As Date, dbstr As String) As List(Of ClassGpsPointTcLog)
        Try
            Using con As New SqlClient.SqlConnection(dbstr)
                con.Open()
                Return GetGpsPointTcLogByDate(vno, st, et, con)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGpsPointTcLogByDate")
        End Try
        Return Nothing
    End Function

    Public Function GetGpsPointTcLogByDate(vno As String, st As Date, et As Date, sqlConn As SqlClient.SqlConnection) As List(Of ClassGpsPointTcLog)
        Try
            Dim monthStrList As New List(Of DateInMonth)
            ' GetMonthStr fills monthStrList with DateInMonth ranges, and the stored procedure is
            ' then called once per range, appending results in list order.
            GetMonthStr(st, et, monthStrList)
            Dim gpsPointTCLogList As New List(Of ClassGpsPointTcLog)
            For Each item As DateInMonth In monthStrList
                Dim gpsPointTCLogListT As List(Of ClassGpsPointTcLog) = GetGpsPointTCLogBySubDate(vno, item.StartDate, item.EndDate, sqlConn)
                ' A range whose query fails returns Nothing and is skipped, so the result can be
                ' partial without any sign to the caller.
                If Not gpsPointTCLogListT Is Nothing Then
                    gpsPointTCLogList.AddRange(gpsPointTCLogListT)
                End If
            Next
            Return gpsPointTCLogList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGpsPointTcLogByDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the GetGpsPointTCLogByDate stored procedure for one sub-range on the caller's open
    ''' connection.
    ''' </summary>
    Private Function GetGpsPointTCLogBySubDate(vno As String, st As Date, et As Date, sqlConn As SqlClient.SqlConnection) As List(Of ClassGpsPointTcLog)
        Try
            Using cmd As New SqlClient.SqlCommand("GetGpsPointTCLogByDate", sqlConn)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@vehicleno", vno)
                    .Parameters.AddWithValue("@st", st)
                    .Parameters.AddWithValue("@et", et)
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        Dim gpsPointTcLogList As New List(Of ClassGpsPointTcLog)
                        While r.Read
                            Dim gpsPointTcLog As ClassGpsPointTcLog = GetGpsPointTcLogFromReader(r)
                            ' Rows that GetGpsPointTcLogFromReader cannot map come back as Nothing
                            ' and are dropped rather than ending the read.
                            If Not gpsPointTcLog Is Nothing Then
                                gpsPointTcLogList.Add(gpsPointTcLog)
                            End If
                        End While
                        Return gpsPointTcLogList
                    End Using
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGpsPointTCLogByDate")
        End Try
        Return Nothing
    End Function

    Private Function GetGpsPointTCLogBySubDate(vno As String, st As Date, et As Date, dbStr As String) As List(Of ClassGpsPointTcLog)
        Try
            Using con As New SqlClient.SqlConnection(dbStr)
                con.Open()
                Return GetGpsPointTCLogBySubDate(vno, st, et, con)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGpsPointTCLogByDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Any column that is missing or cannot be converted makes this log the error and return
    ''' Nothing; names are trimmed of padding.
    ''' </summary>
    Public Function GetGpsPointTcLogFromReader(r As SqlClient.SqlDataReader) As ClassGpsPointTcLog
        Try
            Dim tcLog As New ClassGpsPointTcLog
            With tcLog
                .CurrentTime = r("CurrentTime")
                .InOrOut = r("InOrOut")
                .IsTimeOut = r("IsTimeOut")
                .LogSn = r("LogSn")
                .PointName = Trim(r("PointName"))
                .TotalTime = r("TotalTime")
                .VehicleNo = Trim(r("VehicleNo"))
            End With
            Return tcLog
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGpsPointTcLogFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Entry point for each incoming message; everything runs under tcLock, and each early Return
    ''' also releases the lock.
    ''' </summary>
    Public Sub BatchTc(ByVal sm As ClassSendMsg, ByVal dbStr As String)
        Try
            SyncLock tcLock
            ' Positions without the 高精度 validity value are ignored entirely.
            If sm.IsValideGpsInfo <> EnumIsValideGps.高精度 Then Return
            Dim indexInGpsPointTcListForBatch As Integer = IsGpsPointTcListForBatchContainsTid(sm.MyTerminalID)
            ' Messages from terminals with no batch entry, meaning no loaded config, change
            ' nothing.
            If indexInGpsPointTcListForBatch = -1 Then Return
            With gpsPointTcListForBatch(indexInGpsPointTcListForBatch)
                ' The current config is replaced only when its TerminalID differs from the
                ' message's terminal; otherwise the accumulated status is kept.
                If .CurrentTc.TerminalID <> sm.MyTerminalID Then '.CurrentTc 不是本tid中的positconfig
                    ' With a single config there is no choice, so it is adopted whatever the
                    ' position is, and JudgeForCurrentTc decides whether the position matters.
                    If .GpsPointTcList.Count = 1 Then
                        .CurrentTc = .GpsPointTcList(0)
                        ' 注意：此处将当前状态设置为 “无配置”，是因为虽然本条发送的数据不属于.GpsPointTcList(0)里的任一点，
                        ' 但我们需要将这条数据判断在.GpsPointTcList(0)的周围，
                        ' 因为.gpspointtc集合可能仅仅配置了.CurrentTc GPSPOINT 这一点，这从用户的角度来说，是合理的；
                        .CurrentStatus = EnumIsPointInRadius.无配置
                        .Tid = .GpsPointTcList(0).TerminalID
                        JudgeForCurrentTc(gpsPointTcListForBatch(indexInGpsPointTcListForBatch), sm, dbStr)
                    Else '.GpsPointTcList.Count > 1
                        ' With several configs, the first whose start radius contains the position
                        ' is chosen; if none does, the method returns without assigning CurrentTc,
                        ' so the next message tries again.
                        Dim tcIndex As Integer = GetCurrentTcInTcList(gpsPointTcListForBatch(indexInGpsPointTcListForBatch), sm)
                        If tcIndex = -1 Then Return
                        .CurrentTc = .GpsPointTcList(tcIndex)
                        ' 注意：此处将当前状态设置为 “无配置” 
                        ' GetCurrentTcInTcList仅仅能根据经纬度返回一个ClassGpsPointTc，但.CurrentTc是由历史积累而成，与sm在*终止点*持续时间的积累、.currenttc.currentstatus等等有关，所以.currenttc不等于getcurrenttcintclist得到的.GpsPointTcList(i)，故将.currenttc.currentstatus设为“无配置”是有风险的，但这似乎是一种在根据sm对.CurrentTc找不到“匹配的slaves”的情况下的 最得体的做法！！！
                        ' 从代码看，与在上一个分支判断中的道理相通，不再赘述。
                        .CurrentStatus = EnumIsPointInRadius.无配置
                        ' Every config in GpsPointTcList was collected for the same terminal id,
                        ' so taking element 0 gives that terminal's id.
                        .Tid = .GpsPointTcList(0).TerminalID
                        JudgeForCurrentTc(gpsPointTcListForBatch(indexInGpsPointTcListForBatch), sm, dbStr)
                    End If
                Else '.CurrentTc in Tid，don't change current status 
                    ' Same terminal as the current config: the message goes straight into the
                    ' state machine with its existing status.
                    JudgeForCurrentTc(gpsPointTcListForBatch(indexInGpsPointTcListForBatch), sm, dbStr)
                End If
            End With
            End SyncLock

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchTc")
        End Try
    End Sub

    ''' <summary>
    ''' Advances one entry through the start radius, corridor and end radius. Example: at 08:00 a
    ''' fix inside the start radius stores StartSm; at 08:05 a corridor fix logs and raises leave;
    ''' at 08:30 an end-radius fix gives t = 1800 and raises arrival.
    ''' </summary>
    Private Sub JudgeForCurrentTc(tcb As ClassGpsPointTcForBatch, sm As ClassSendMsg, dbstr As String)
        Try
            ' The date window applies only when startTime and endTime differ by at least one hour
            ' boundary; then the config is active only on calendar days from startTime's day
            ' through endTime's day.
            If DateDiff(DateInterval.Hour, tcb.CurrentTc.startTime, tcb.CurrentTc.endTime) <> 0 Then
                If DateDiff(DateInterval.Day, tcb.CurrentTc.startTime, Now) < 0 Then Return
                If DateDiff(DateInterval.Day, tcb.CurrentTc.endTime, Now) > 0 Then Return
            End If
            ' Positions outside both radii and outside the corridor, or on configs with no
            ' positive radius, leave the status unchanged.
            Dim isInOrOut As EnumIsPointInRadius = IsLngLatInCurrentPointConfig(tcb.CurrentTc, sm.MyRecLongtitude, sm.MyRecLatitude)
            Select Case isInOrOut
                Case EnumIsPointInRadius.不在起点也不在终点
                    Return
                Case EnumIsPointInRadius.无配置
                    Return
                Case EnumIsPointInRadius.在终点范围内
                    ' Arrival counts only after the corridor step, so reaching the end radius
                    ' without having left the start radius does nothing.
                    If tcb.CurrentStatus = EnumIsPointInRadius.从起点到终点 Then
                        tcb.EndSm = sm
                        tcb.CurrentStatus = EnumIsPointInRadius.在终点范围内
                        ' Seconds between the stored messages' receive times. Example: 10:00:00 to
                        ' 10:25:00 gives 1500, which is a timeout when TimeLimite is 1200; a
                        ' TimeLimite of zero or less never times out.
                        Dim t As Integer = DateDiff(DateInterval.Second, tcb.StartSm.MyRecDate, tcb.EndSm.MyRecDate)
                        Dim isTimeOut As Boolean = False
                        If tcb.CurrentTc.TimeLimite > 0 Then
                            If t > tcb.CurrentTc.TimeLimite Then
                                isTimeOut = True
                            End If
                        End If
                        ' The log row is stamped with the local clock, while the event carries the
                        ' message's own MyRecDate.
                        WriteGpsPointTcLog(dbstr, tcb.CurrentTc.VehicleNo, Now, EnumIsPointInRadius.在终点范围内, tcb.CurrentTc.EndPtName, t, isTimeOut)
                        RaiseEvent arrivalGpsPoint(sm, tcb.CurrentTc.VehicleNo, sm.MyRecDate, tcb.CurrentTc.EndPtName, t, isTimeOut, sm.MyTerminalID)

                        ' Both stored messages are replaced, so the next trip has to pass through
                        ' the start radius again.
                        tcb.StartSm = New ClassSendMsg
                        tcb.EndSm = New ClassSendMsg
                    End If
                Case EnumIsPointInRadius.在起点范围内

                    ' Every fix inside the start radius overwrites StartSm, so the trip time is
                    ' measured from the last fix seen there.
                    tcb.StartSm = sm
                    tcb.CurrentStatus = EnumIsPointInRadius.在起点范围内

                Case EnumIsPointInRadius.从起点到终点
                    ' Changing the status here makes the leave log and event fire only on the
                    ' first corridor fix after the start radius.
                    If tcb.CurrentStatus = EnumIsPointInRadius.在起点范围内 Then
                        WriteGpsPointTcLog(dbstr, tcb.CurrentTc.VehicleNo, Now, EnumIsPointInRadius.在起点范围内, tcb.CurrentTc.StartPtName, 0, False)
                        RaiseEvent leaveGpsPoint(sm, tcb.CurrentTc.VehicleNo, sm.MyTerminalID, sm.MyRecDate, tcb.CurrentTc.StartPtName)
                        tcb.CurrentStatus = EnumIsPointInRadius.从起点到终点
                    End If
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "JudgeForCurrentTc")
        End Try
    End Sub

    ''' <summary>
    ''' Opens a fresh connection for every log row; failures are logged and do not stop event
    ''' raising in the caller.
    ''' </summary>
    Private Sub WriteGpsPointTcLog(dbStr As String, vno As String, cTime As Date, isInOrOut As EnumIsPointInRadius, pointName As String, totalTime As Integer, isTimeOut As Boolean)
        Try
            Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                con.Open()
                Using cmd As New SqlClient.SqlCommand("WriteGpsPointTCLog", con)
                    With cmd
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.AddWithValue("@vehicleno", vno)
                        .Parameters.AddWithValue("@currenttime", cTime)
                        .Parameters.AddWithValue("@inOrOut", isInOrOut)
                        .Parameters.AddWithValue("@PointName", pointName)
                        .Parameters.AddWithValue("@totalTime", totalTime)
                        .Parameters.AddWithValue("@isTimeOut", isTimeOut)
                        .ExecuteNonQuery()
                    End With
                End Using
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteGpsPointTcLog")
        End Try
    End Sub

    '返回起止点中的序号（优先序号小的配置），-1表示不在配置点中
    Private Function GetCurrentTcInTcList(tcb As ClassGpsPointTcForBatch, sm As ClassSendMsg) As Integer
        Try
            ' Configs are tried in GpsPointTcList order, so the lower index wins when start radii
            ' overlap; -1 means no match or an exception.
            Dim inTcIndex As Integer = 0
            For Each item As ClassGpsPointTC In tcb.GpsPointTcList
                Dim isInOrOut As EnumIsPointInRadius = IsLngLatInCurrentPointConfig(item, sm.MyRecLongtitude, sm.MyRecLatitude)
                If isInOrOut = EnumIsPointInRadius.在起点范围内 Then
                    Return inTcIndex
                Else
                    inTcIndex += 1
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCurrentTcInTcList")
        End Try
        Return -1
    End Function

    '起止点都在的应该遵循先进先出的原则.2:起止点都在返回EnumIsPointInRadius.在终点范围内
    Private Function IsLngLatInCurrentPointConfig(tcb As ClassGpsPointTC, lng As Single, lat As Single) As EnumIsPointInRadius
        Try
            Dim dis As Integer
            ' A radius of zero or less marks the config as unusable for every position.
            If tcb.radius <= 0 Then Return EnumIsPointInRadius.无配置
            ' The GetDistance result is multiplied by 1000 before the comparison with radius, and
            ' the product is stored in an Integer.
            dis = GetDistance(tcb.StartLng, tcb.StartLat, lng, lat) * 1000
            ' The start radius is tested first, so a position inside both radii is reported as
            ' being at the start.
            If dis <= tcb.radius Then Return EnumIsPointInRadius.在起点范围内
            dis = GetDistance(tcb.EndLng, tcb.EndLat, lng, lat) * 1000
            If dis <= tcb.radius Then Return EnumIsPointInRadius.在终点范围内
            ' The corridor test is reached only outside both radii and uses the start and end
            ' coordinates as opposite corners for IsPointInRect.
            If IsPointInRect(New MMapPoint(tcb.StartLng, tcb.StartLat), New MMapPoint(tcb.EndLng, tcb.EndLat), New MMapPoint(lng, lat)) Then Return EnumIsPointInRadius.从起点到终点
            Return EnumIsPointInRadius.不在起点也不在终点
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsLngLatInCurrentPointConfig")
        End Try
    End Function

    ''' <summary>
    ''' Returns the configs for one terminal in load order, and that order sets the priority used by
    ''' GetCurrentTcInTcList.
    ''' </summary>
    Private Function GetTCConfigListByTid(tid As String) As List(Of ClassGpsPointTC)
        Try
            Dim tcList As New List(Of ClassGpsPointTC)
            For Each item As ClassGpsPointTC In gpsPointTcList
                If item.TerminalID = tid Then
                    tcList.Add(item)
                End If
            Next
            Return tcList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTCConfigByTid")
        End Try
        Return Nothing
    End Function

    Public Sub InitGpsPointTcForBatch(isNeedClear As Boolean)
        Try
            ' Clearing discards every entry's tracking state; with False, existing entries keep
            ' their status, current config and stored messages.
            If isNeedClear Then
                gpsPointTcListForBatch.Clear()
            End If
            For Each item As ClassGpsPointTC In gpsPointTcList
                ' This runs once per config row, so a terminal with several rows has its list
                ' rebuilt several times, each time with the same result.
                Dim index As Integer = IsGpsPointTcListForBatchContainsTid(item.TerminalID)
                If index = -1 Then
                    Dim gpsPointTcListForBatchItem As New ClassGpsPointTcForBatch
                    gpsPointTcListForBatchItem.Tid = item.TerminalID
                    gpsPointTcListForBatchItem.GpsPointTcList = GetTCConfigListByTid(item.TerminalID)
                    gpsPointTcListForBatch.Add(gpsPointTcListForBatchItem)
                Else
                    ' An existing entry only gets its Tid and config list refreshed, leaving
                    ' CurrentStatus, CurrentTc, StartSm and EndSm as they were.
                    With gpsPointTcListForBatch(index)
                        .Tid = item.TerminalID
                        .GpsPointTcList = GetTCConfigListByTid(item.TerminalID)
                    End With
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitGpsPointTcForBatch")
        End Try
    End Sub

    '如果包含，返回tid在gpsPointTcListForBatch的下标，否则-1
    Private Function IsGpsPointTcListForBatchContainsTid(tid As String) As Integer
        ' Linear scan that returns the first entry whose Tid matches, or -1 when none does.
        Try
            Dim index As Integer = 0
            For Each item As ClassGpsPointTcForBatch In gpsPointTcListForBatch
                If item.Tid = tid Then
                    Return index
                End If
                index += 1
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsGpsPointTcListForBatchContainsTid")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Has no Try block, so a failure to open the connection reaches the caller; the string is kept
    ''' for later timer reloads.
    ''' </summary>
    Public Sub InitGpsPointTc(ByVal dbStr As String)
        databaseConnectStr = dbStr
        Using con As New SqlClient.SqlConnection(dbStr)
            con.Open()
            InitGpsPointTc(con)
        End Using
    End Sub

    Private Sub InitGpsPointTc(ByVal sqlConn As SqlClient.SqlConnection)
        Try
            ' The list is emptied before reading, so an exception partway leaves only the rows
            ' read so far and skips the batch synchronisation below.
            gpsPointTcList.Clear()
            Using cmd As New SqlClient.SqlCommand("readGpsPointTc", sqlConn)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    Dim r As SqlClient.SqlDataReader = .ExecuteReader
                    While r.Read

                        Dim gpsPointTc As ClassGpsPointTC = GetGPSPointTcFromReader(r)
                        If Not gpsPointTc Is Nothing Then
                            gpsPointTcList.Add(gpsPointTc)
                        End If
                    End While
                End With
            End Using
            ' This keeps existing tracking entries and their state, drops the entries of
            ' terminals that have no config left, and adds entries for new terminals.
            gpsPointTcListForBatch.RemoveAll(Function(b) Not gpsPointTcList.Exists(Function(t) t.TerminalID = b.Tid))
            ' Adds entries for terminals that are new in this load and refreshes the config lists
            ' of the rest.
            InitGpsPointTcForBatch(False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "readGpsPointTc_Init")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the configs for one csn without touching the manager's lists or state; errors from
    ''' opening the connection reach the caller.
    ''' </summary>
    Public Function GetGpsPointTcByCentersn(ByVal dbstr As String, ByVal csn As Integer) As List(Of ClassGpsPointTC)
        Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbstr)
            con.Open()
            Return GetGpsPointTcByCentersn(con, csn)
        End Using
    End Function
    Public Function GetGpsPointTcByCentersn(ByVal sqlConn As SqlClient.SqlConnection, ByVal csn As Integer) As List(Of ClassGpsPointTC)
        Try

            Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("GetGpsPointTCByCentersn", sqlConn)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@csn", csn)
                    ' Rows that fail mapping are skipped; an error in the query itself returns
                    ' Nothing.
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        Dim tcList As New List(Of ClassGpsPointTC)
                        While r.Read
                            Dim gpsPointTc As ClassGpsPointTC = GetGPSPointTcFromReader(r)
                            If Not gpsPointTc Is Nothing Then
                                tcList.Add(gpsPointTc)
                            End If
                        End While
                        Return tcList
                    End Using
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGpsPointTcByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one readGpsPointTc or GetGpsPointTCByCentersn row; any failing column logs the error
    ''' and returns Nothing, which both callers skip.
    ''' </summary>
    Private Function GetGPSPointTcFromReader(r As SqlClient.SqlDataReader) As ClassGpsPointTC
        Try
            Dim gpsPointTc As New ClassGpsPointTC
            With gpsPointTc
                .EndLat = r("EndLat")
                .EndLng = r("EndLng")
                .EndPtName = Trim(r("EndPtName"))
                .radius = r("radius")
                .Sn = r("Sn")
                .StartLat = r("StartLat")
                .StartLng = r("StartLng")
                .StartPtName = Trim(r("StartPtName"))
                .TerminalID = r("TerminalID")
                .TimeLimite = r("TimeLimite")
                .VehicleNo = Trim(r("VehicleNo"))
                .VehicleSN = r("VehicleSN")
                ' Both times go through ModuleFuctions.isDateDbNull, unlike every other column,
                ' which is read directly.
                .startTime = ModuleFuctions.isDateDbNull(r, "startTime")
                .endTime = ModuleFuctions.isDateDbNull(r, "endTime")
            End With
            Return gpsPointTc
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGPSPointTcFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' System.Timers.Timer raises this on a thread-pool thread, so the reload holds the same lock
    ''' as BatchTc while it rebuilds the lists.
    ''' </summary>
    Private Sub recConfigTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles recConfigTimer.Elapsed
        SyncLock tcLock
            ' Monitor locks are re-entrant, so this nested path runs on the same thread without
            ' blocking itself.
            InitGpsPointTc(databaseConnectStr)
            ' Runs the per-terminal rebuild again on the freshly loaded configs, still without
            ' clearing tracking state.
            InitGpsPointTcForBatch(False)
        End SyncLock
    End Sub

End Class
