' Records and queries driver work-state events, such as 登签 and 退签, for vehicle terminals in the
' DriverWorkLog table, and keeps an in-memory table of each terminal's latest 登签 record. Init
' loads that table from the database and stores the connection string that UpdateWorkLogHash uses
' later, so Init has to run before any cache update. BatchRecDriverWorkLog checks the vehicle,
' rejects a repeat of the terminal's last state, resolves the driver and inserts the record
' through a stored procedure. All query rows are mapped by GetDriverWorkLogFromReader. Failures
' are logged and turned into Nothing or a fault code, except in InsertDriverWorkLog, which
' rethrows.
Imports System.Data.SqlClient
Imports WindowsControlLibrary.ModuleFuctions
Imports WindowsControlLibrary.ModuleSql
Imports System.Text

''' <summary>
''' Each database method comes in two forms. The connection-string form opens and disposes its own
''' connection, and the other uses the caller's open connection. The in-memory table holds each
''' terminal's latest 登签 record.
''' </summary>
Public Class ClassDriverWorkLogManager

    ''' <summary>
    ''' The table is keyed by terminal id. The Synchronized wrapper locks each single call, and its
    ''' indexer returns Nothing for an absent key, which GetLastDengQian and the checks below rely
    ''' on.
    ''' </summary>
    Dim driverWorkLogHash As Hashtable = Hashtable.Synchronized(New Hashtable())
    ''' <summary>
    ''' Only Init sets this, and UpdateWorkLogHash opens its connection with it, so Init must run
    ''' before any cache update.
    ''' </summary>
    Dim _dbStr As String = ""
    ''' <summary>
    ''' The sqlConn overloads of BatchRecDriverWorkLog use this to find the terminal's vehicle, and
    ''' a missing vehicle stops the record.
    ''' </summary>
    Dim vehicleInfoManager As New ClassVehicleInfoManager

    ''' <summary>
    ''' 进程启动的时候，获取数据库里每辆车最新的 分配疲劳记录，放入hashTable  key为terminalid ,  在分配和归还的时候，把该list的实体的workstate改一下，或者remove，重新insert
    ''' </summary>
    Public Sub Init(ByVal dbStr As String)
        Try
            ' The string is stored before the query, so UpdateWorkLogHash can still reach the
            ' database even if loading fails below.
            _dbStr = dbStr
            Dim ls = GetAllLastDriverWorkLogByWorkState(dbStr, EnumDriverWorkState.登签)
            For Each wl As ClassDriverWorkLog In ls
                ' Two rows of one terminal with the same newest createDate both pass the query.
                ' This check keeps the first one and stops Add from throwing on a duplicate key.
                Dim g = driverWorkLogHash(wl.terminalid)
                If g Is Nothing Then driverWorkLogHash.Add(wl.terminalid, wl)
            Next
        Catch ex As Exception
            ' If the query fails it returns Nothing, and For Each over Nothing throws. That
            ' exception lands here, so this call adds no entries.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDriverWorkLogManager_init")
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the terminal has no cached 登签 record.
    ''' </summary>
    Public Function GetLastDengQian(ByVal tid As String) As ClassDriverWorkLog
        ' This reads only the cache, so it reflects the database as of Init and the last
        ' UpdateWorkLogHash call for this terminal.
        Return driverWorkLogHash(tid)
    End Function

    ''' <summary>
    ''' This reads the newest database record up to Now, so call it after the new record is
    ''' inserted. 登签 replaces the entry and 退签 removes it. Other states leave the table alone.
    ''' If the terminal has no record, nothing changes, even for 退签.
    ''' </summary>
    Public Sub UpdateWorkLogHash(ByVal tid As String, ByVal ws As EnumDriverWorkState, Optional ByVal driverName As String = "")
        Try
            ' Because Now is passed, the newest row of any state is read. The stored entry is
            ' whatever row the database returns, and ws only picks the branch without being
            ' compared to that row's state. If the read fails it returns Nothing and the cache
            ' stays as it was.
            Dim lastWl = GetDriverLastWorkLogByTid(_dbStr, tid, Now)
            If lastWl IsNot Nothing Then
                Select Case ws
                    Case EnumDriverWorkState.登签
                        Dim wl = driverWorkLogHash(tid)
                        If wl Is Nothing Then
                            ' DriverName comes from the argument, not the row, so a call without
                            ' driverName caches the optional default instead of the stored name.
                            lastWl.DriverName = driverName
                            driverWorkLogHash.Add(tid, lastWl)
                        Else
                            ' Hashtable.Add throws ArgumentException on an existing key, so the
                            ' old entry is removed first. The replacement carries the new row's
                            ' logID and createDate.
                            driverWorkLogHash.Remove(tid)
                            lastWl.DriverName = driverName
                            driverWorkLogHash.Add(tid, lastWl)
                        End If

                    Case EnumDriverWorkState.退签
                        ' Remove does not throw on an absent key, so a 退签 for an uncached terminal
                        ' changes nothing.
                        driverWorkLogHash.Remove(tid)
                End Select

            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateWorkLogHash")
        End Try
    End Sub

#Region "辅助函数"
    ''' <summary>
    ''' Returns 无车辆信息 when the terminal has no vehicle and 已存在 when the state repeats. It returns 成功
    ''' after the insert call and 意外失败 on an exception. InsertDriverWorkLog passes its errors on,
    ''' so 成功 means the insert succeeded.
    ''' </summary>
    Public Function BatchRecDriverWorkLog(ByVal tid As String, ByVal lng As Double, ByVal lat As Double, ByVal driverCard As String, wd As EnumDriverWorkState, ByVal sqlConn As SqlConnection, ByVal driverManager As ClassDriverManager, ByVal endDate As Date, ByVal tag As String) As EnumDatabaseOprFaultResult
        Try
            My.Application.Log.WriteEntry("rec AckCmdDriverCard")
            ' The vehicle lookup comes first because without a vehicle there is no VehicleNO to
            ' store, and nothing is written.
            Dim vi = vehicleInfoManager.GetVehicleInfoByTid(tid, sqlConn, False, False, -1)
            If vi Is Nothing Then
                My.Application.Log.WriteEntry(" driverWorkLog vi Is Nothing:" & driverCard)
                Return EnumDatabaseOprFaultResult.无车辆信息
            End If
            ' Only records created at or before endDate count as "last", so an older endDate
            ' compares against the terminal's state as of that date.
            Dim lastWl = GetDriverLastWorkLogByTid(sqlConn, tid, endDate)
            If lastWl IsNot Nothing Then
                ' Not binds tighter than And here, so this reads (last state is not 无) And (last
                ' state equals wd). Example: last 登签 and wd 登签 gives 已存在; a last state of 无
                ' never blocks a new record.
                If Not lastWl.workState = EnumDriverWorkState.无 And lastWl.workState = wd Then Return EnumDatabaseOprFaultResult.已存在
            End If
            Dim wl As New ClassDriverWorkLog
            With wl
                ' createDate is the insertion time, not endDate, so a record checked against an
                ' earlier endDate is still stamped Now.
                .createDate = Now
                Dim dr = driverManager.GetDriverByDriverCard(driverCard, sqlConn)
                ' An unknown card still produces a record, with driverID -1 and the terminal id as
                ' the driver name.
                If dr Is Nothing Then
                    My.Application.Log.WriteEntry("driverWorkLog dr Is Nothing:" & driverCard)
                    .driverID = -1
                    .DriverName = tid
                Else
                    .driverID = dr.DriverID
                    .DriverName = dr.DriverName
                End If
                .lat = lat
                .lng = lng
                .terminalid = tid
                .VehicleNo = vi.VehicleNO
                .workState = wd
                ' tag is stored as given. The message-based overload below never sets it.
                .tag = tag
            End With
            My.Application.Log.WriteEntry("InsertDriverWorkLog:" & wl.ToString())
            ' The return value is ignored. An exception from the insert skips the 成功 return and
            ' reaches the Catch, which gives 意外失败.
            InsertDriverWorkLog(sqlConn, wl)
            Return EnumDatabaseOprFaultResult.成功
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecDriverWorkLog")
        End Try
        Return EnumDatabaseOprFaultResult.意外失败
    End Function

    ''' <summary>
    ''' This overload opens a connection for one call and disposes it on return. The inner overload
    ''' catches its own errors, so this Catch mainly sees a failed constructor or Open and reports
    ''' 打开数据库失败.
    ''' </summary>
    Public Function BatchRecDriverWorkLog(ByVal tid As String, ByVal lng As Double, ByVal lat As Double, ByVal driverCard As String, wd As EnumDriverWorkState, ByVal dbStr As String, ByVal driverManager As ClassDriverManager, ByVal endDate As Date, ByVal tag As String) As EnumDatabaseOprFaultResult
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return BatchRecDriverWorkLog(tid, lng, lat, driverCard, wd, sqlConn, driverManager, endDate, tag)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecDriverWorkLog")
        End Try
        Return EnumDatabaseOprFaultResult.打开数据库失败
    End Function

    ''' <summary>
    ''' The steps match the field-based overload, but the inputs come from the message: the driver
    ''' card from MyRemoteHostIP, the state from MyRecBytesTotal, and the position from
    ''' MyRecLatitude and MyRecLongtitude. No tag is set.
    ''' </summary>
    Public Function BatchRecDriverWorkLog(ByVal sm As ClassSendMsg, ByVal sqlConn As SqlConnection, ByVal driverManager As ClassDriverManager, ByVal endDate As Date) As EnumDatabaseOprFaultResult
        Try
            My.Application.Log.WriteEntry("rec AckCmdDriverCard")
            Dim driverCard As String = sm.MyRemoteHostIP
            ' The numeric field is taken directly as the enum value, so its numbers must match
            ' EnumDriverWorkState.
            Dim wd As EnumDriverWorkState = sm.MyRecBytesTotal
            Dim vi = vehicleInfoManager.GetVehicleInfoByTid(sm.MyTerminalID, sqlConn, False, False, -1)
            If vi Is Nothing Then
                My.Application.Log.WriteEntry(" driverWorkLog vi Is Nothing:" & driverCard)
                Return EnumDatabaseOprFaultResult.无车辆信息
            End If
            Dim lastWl = GetDriverLastWorkLogByTid(sqlConn, sm.MyTerminalID, endDate)
            If lastWl IsNot Nothing Then
                If Not lastWl.workState = EnumDriverWorkState.无 And lastWl.workState = wd Then Return EnumDatabaseOprFaultResult.已存在
            End If
            Dim wl As New ClassDriverWorkLog
            With wl
                .createDate = Now

                Dim dr = driverManager.GetDriverByDriverCard(driverCard, sqlConn)
                If dr Is Nothing Then
                    My.Application.Log.WriteEntry("driverWorkLog dr Is Nothing:" & driverCard)
                    .driverID = -1
                    ' As in the other overload, the terminal id stands in as the name when the
                    ' card matches no driver.
                    .DriverName = sm.MyTerminalID
                Else
                    .driverID = dr.DriverID
                    .DriverName = dr.DriverName
                End If
                .lat = sm.MyRecLatitude
                .lng = sm.MyRecLongtitude
                .terminalid = sm.MyTerminalID
                .VehicleNo = vi.VehicleNO
                .workState = wd
            End With
            My.Application.Log.WriteEntry("InsertDriverWorkLog:" & wl.ToString())
            InsertDriverWorkLog(sqlConn, wl)
            Return EnumDatabaseOprFaultResult.成功
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecDriverWorkLog")
        End Try
        Return EnumDatabaseOprFaultResult.意外失败
    End Function

    ''' <summary>
    ''' This wrapper runs the message-based overload and maps errors the same way as the other
    ''' connection-string wrapper.
    ''' </summary>
    Public Function BatchRecDriverWorkLog(ByVal sm As ClassSendMsg, ByVal dbStr As String, ByVal driverManager As ClassDriverManager, ByVal endDate As Date) As EnumDatabaseOprFaultResult
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return BatchRecDriverWorkLog(sm, sqlConn, driverManager, endDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecDriverWorkLog")
        End Try
        Return EnumDatabaseOprFaultResult.打开数据库失败
    End Function

    ''' <summary>
    ''' 获取某辆车某时间之后的某状态操作  ，（司机行为的登入登出等）
    ''' </summary>
    Public Function GetDriverNextWorkLogByTidState(ByVal dbStr As String, ByVal tid As String, ByVal driverName As String, ByVal endDate As Date, ws As EnumDriverWorkState) As ClassDriverWorkLog
        Try
            ' It returns Nothing both when no record matches and when connecting fails, so callers
            ' cannot tell the two apart.
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetDriverNextWorkLogByTidState(sqlConn, tid, driverName, endDate, ws)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverNextWorkLogByTidState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' endDate goes into the SQL as ISO 8601 text with milliseconds, whatever the thread culture.
    ''' </summary>
    Public Function GetDriverNextWorkLogByTidState(ByVal sqlConn As SqlConnection, ByVal tid As String, ByVal driverName As String, ByVal endDate As Date, ws As EnumDriverWorkState) As ClassDriverWorkLog
        Try
            ' The enum is narrowed to Byte so its numeric value is written into the SQL text.
            Dim state As Byte = ws
            ' The query matches terminal, state and driver name, starts at endDate inclusive and
            ' sorts ascending, so TOP 1 is the first match at or after endDate. Example: rows at
            ' 08:00 and 09:00 with endDate 08:30 give the 09:00 row.
            Dim sql As String = "select top 1 * from driverworklog where terminalid='" & SqlText(tid) & "' and  createDate>='" & ToSqlDateText(endDate) & "' and workState=" & state & " and driverName='" & SqlText(driverName) & "' order by createdate asc"
            Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "GetDriverNextWorkLogByTidState")
                ' The loop body returns on the first row. With no row the loop is skipped, and
                ' Nothing is returned after the Using closes the reader.
                While r.Read()
                    Return GetDriverWorkLogFromReader(r, False, False, "GetDriverNextWorkLogByTidState")
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverNextWorkLogByTidState")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 获取某辆车上一次的操作  ，（司机行为的登入登出等）
    ''' </summary>
    Public Function GetDriverPreWorkLogByTidState(ByVal dbStr As String, ByVal tid As String, ByVal driverName As String, ByVal endDate As Date, ws As EnumDriverWorkState) As ClassDriverWorkLog
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetDriverPreWorkLogByTidState(sqlConn, tid, driverName, endDate, ws)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverPreWorkLogByTidState")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverPreWorkLogByTidState(ByVal sqlConn As SqlConnection, ByVal tid As String, ByVal driverName As String, ByVal endDate As Date, ws As EnumDriverWorkState) As ClassDriverWorkLog
        Try
            Dim state As Byte = ws
            ' This mirrors the next-record query with createDate at or before endDate and a
            ' descending sort. Example: rows at 08:00 and 09:00 with endDate 08:30 give the 08:00
            ' row.
            Dim sql As String = "select top 1 * from driverworklog where terminalid='" & SqlText(tid) & "' and  createDate<='" & ToSqlDateText(endDate) & "' and workState=" & state & " and driverName='" & SqlText(driverName) & "' order by createdate desc"
            Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "GetDriverPreWorkLogByTidState")
                While r.Read()
                    Return GetDriverWorkLogFromReader(r, False, False, "GetDriverPreWorkLogByTidState")
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverPreWorkLogByTidState")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverWorkLogListByTid(ByVal dbStr As String, ByVal tid As String, ByVal st As Date, ByVal et As Date, ByVal centersn As Int32) As List(Of ClassDriverWorkLog)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetDriverWorkLogListByTid(sqlConn, tid, st, et, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverWorkLogListByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The joins add group name and SIM number and keep only vehicles grouped under centersn
    ''' through GroupInfo.CenterSN. Both date bounds are exclusive, unlike
    ''' SelectDriverWorkLogByTidList. A vehicle in several groups of that center yields each of its
    ''' rows once per group.
    ''' </summary>
    Public Function GetDriverWorkLogListByTid(ByVal sqlConn As SqlConnection, ByVal tid As String, ByVal st As Date, ByVal et As Date, ByVal centersn As Int32) As List(Of ClassDriverWorkLog)
        Try
            Dim sql = "SELECT DriverWorkLog.*, GroupInfo.GroupName,Vehicle.simno FROM DriverWorkLog " & _
                " INNER JOIN  Vehicle ON DriverWorkLog.terminalid = Vehicle.TerminalID INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN " &
                "INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID WHERE (DriverWorkLog.createDate > '" & ToSqlDateText(st) & "')" &
                " AND (DriverWorkLog.createDate < '" & ToSqlDateText(et) & "') AND (DriverWorkLog.terminalid = '" & SqlText(Trim(tid)) & "')" &
                " and  GroupInfo.CenterSN=" & centersn &
                " order by DriverWorkLog.createdate asc"
            Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "GetDriverWorkLogListByTid")
                ' An empty list means no match, and Nothing is returned only on error. Rows the
                ' mapper cannot read are skipped instead of failing the whole list.
                Dim ls = New List(Of ClassDriverWorkLog)
                While r.Read()
                    Dim wl = GetDriverWorkLogFromReader(r, True, True, "GetDriverWorkLogListByTid")
                    If wl IsNot Nothing Then ls.Add(wl)
                End While
                Return ls
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverWorkLogListByTid")
        End Try
        Return Nothing
    End Function


    Public Function GetDriverWorkLogListByDriverName(ByVal dbStr As String, ByVal driverName As String, ByVal st As Date, ByVal et As Date, ByVal centersn As Int32) As List(Of ClassDriverWorkLog)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetDriverWorkLogListByDriverName(sqlConn, driverName, st, et, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverWorkLogListByDriverName")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' This has the same shape as the terminal query but filters by trimmed driver name. The center
    ''' filter uses _Grouping.centersn rather than GroupInfo.CenterSN, the bounds are exclusive and
    ''' results come oldest first.
    ''' </summary>
    Public Function GetDriverWorkLogListByDriverName(ByVal sqlConn As SqlConnection, ByVal driverName As String, ByVal st As Date, ByVal et As Date, ByVal centersn As Int32) As List(Of ClassDriverWorkLog)
        Try
            Dim sql = "SELECT  DriverWorkLog.*, GroupInfo.GroupName,Vehicle.simno FROM DriverWorkLog " & _
                " INNER JOIN  Vehicle ON DriverWorkLog.terminalid = Vehicle.TerminalID INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN " &
                "INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID WHERE (DriverWorkLog.createDate > '" & ToSqlDateText(st) & "')" &
                " AND (DriverWorkLog.createDate < '" & ToSqlDateText(et) & "') AND (DriverWorkLog.driverName = '" & SqlText(Trim(driverName)) & "')" &
                " and _Grouping.centersn=" & centersn &
                " order by DriverWorkLog.createdate asc"
            Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "GetDriverWorkLogListByDriverName")
                Dim ls = New List(Of ClassDriverWorkLog)
                While r.Read()
                    Dim wl = GetDriverWorkLogFromReader(r, True, True, "GetDriverWorkLogListByDriverName")
                    If wl IsNot Nothing Then ls.Add(wl)
                End While
                Return ls
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverWorkLogListByDriverName")
        End Try
        Return Nothing
    End Function


    Public Function GetAllLastDriverWorkLogByWorkState(ByVal dbStr As String, ByVal workState As EnumDriverWorkState) As List(Of ClassDriverWorkLog)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetAllLastDriverWorkLogByWorkState(sqlConn, workState)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllLastDriverWorkLogByWorkState")
        End Try
        Return Nothing
    End Function

    Public Function GetAllLastDriverWorkLogByWorkState(ByVal sqlConn As SqlConnection, ByVal workState As EnumDriverWorkState) As List(Of ClassDriverWorkLog)
        Try
            Dim ws As Byte = workState
            ' The NOT EXISTS subquery keeps a row only if its terminal has no later row, and the
            ' state filter then applies to that newest row alone. Example: 登签 at 08:00 then 退签 at
            ' 17:00 gives nothing for that terminal when 登签 is asked for. Rows tied on the newest
            ' createDate all survive.
            Dim sql = "select * from driverworklog as t where not exists(select top 1 * from driverworklog where  terminalid=t.terminalid and createdate>t.createdate ) and t.workstate=" & ws
            Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "GetAllLastDriverWorkLogByWorkState")
                Dim ls = New List(Of ClassDriverWorkLog)
                While r.Read()
                    Dim wl = GetDriverWorkLogFromReader(r, False, False, "GetAllLastDriverWorkLogByWorkState")
                    If wl IsNot Nothing Then ls.Add(wl)
                End While
                Return ls
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllLastDriverWorkLogByWorkState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取某辆车上一次的操作  ，（司机行为的登入登出等）
    ''' </summary>
    Public Function GetDriverLastWorkLogByTid(ByVal dbStr As String, ByVal tid As String, ByVal endDate As Date) As ClassDriverWorkLog
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetDriverLastWorkLogByTid(sqlConn, tid, endDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverLastWorkLogByTid")
        End Try
        Return Nothing
    End Function


    Public Function GetDriverLastWorkLogByTid(ByVal sqlConn As SqlConnection, ByVal tid As String, ByVal endDate As Date) As ClassDriverWorkLog
        Try
            ' This returns the latest row of any state at or before endDate. BatchRecDriverWorkLog
            ' uses it for the repeat check, and UpdateWorkLogHash calls it with Now.
            Dim sql As String = "select top 1 * from driverworklog where terminalid='" & SqlText(tid) & "' and  createDate<='" & ToSqlDateText(endDate) & "' order by createdate desc"
            Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "GetDriverLastWorkLogByTid")
                While r.Read()
                    Return GetDriverWorkLogFromReader(r, False, False, "GetDriverLastWorkLogByTid")
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverLastWorkLogByTid")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 获取某辆车上一次的操作  ，（司机行为的登入登出等）
    ''' </summary>
    Public Function GetDriverLast2WorkLogByTid(ByVal dbStr As String, ByVal tid As String) As ClassDriverWorkLog
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetDriverLast2WorkLogByTid(sqlConn, tid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverLast2WorkLogByTid")
        End Try
        Return Nothing
    End Function


    Public Function GetDriverLast2WorkLogByTid(ByVal sqlConn As SqlConnection, ByVal tid As String) As ClassDriverWorkLog
        Try
            ' There is no date bound here. The two newest rows are read, newest first.
            Dim sql As String = "select top 2 * from driverworklog where terminalid='" & SqlText(tid) & "' order by createdate desc"
            Dim iCount As Integer = 0
            Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "GetDriverLast2WorkLogByTid")
                While r.Read()
                    ' The first row (iCount 0) is skipped and the second is returned, which is the
                    ' record before the latest. A terminal with only one record gets Nothing.
                    If (iCount = 1) Then
                        Return GetDriverWorkLogFromReader(r, False, False, "GetDriverLast2WorkLogByTid")
                    End If
                    iCount += 1
                End While
            End Using
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverLast2WorkLogByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike the other wrappers, this one rethrows, so a failed Open reaches the caller instead of
    ''' a fault value.
    ''' </summary>
    Public Function InsertDriverWorkLog(ByVal dbStr As String, ByVal drLog As ClassDriverWorkLog) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertDriverWorkLog(sqlConn, drLog)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertDriverWorkLog")
            Throw
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns -1 on success. Exceptions are logged here and then passed to the caller.
    ''' </summary>
    Public Function InsertDriverWorkLog(ByVal sqlConn As SqlConnection, ByVal drlog As ClassDriverWorkLog) As Integer
        Try
            ' The stored procedure takes its values as parameters, so no quote doubling is done
            ' here. AddWithValue infers each SQL type from the .NET type of the value.
            Using sqlComm As New SqlCommand("InsertDriverWorkLog", sqlConn)
                With sqlComm.Parameters
                    sqlComm.CommandType = CommandType.StoredProcedure
                    .AddWithValue("@driverID", drlog.driverID)
                    ' The state is narrowed to Byte, so AddWithValue sends it as a TinyInt
                    ' parameter.
                    Dim state As Byte = drlog.workState
                    .AddWithValue("@workState", state)
                    .AddWithValue("@createDate", drlog.createDate)
                    .AddWithValue("@vehicleNo", drlog.VehicleNo)
                    .AddWithValue("@terminalid", drlog.terminalid)
                    .AddWithValue("@driverName", drlog.DriverName)
                    .AddWithValue("@lng", drlog.lng)
                    .AddWithValue("@lat", drlog.lat)
                    .AddWithValue("@tag", drlog.tag)
                    .AddWithValue("@temp", drlog.temp)
                    .AddWithValue("@oil", drlog.oil)
                    .AddWithValue("@mile", drlog.mile)
                    .AddWithValue("@speed", drlog.speed)
                    .AddWithValue("@weight", drlog.weight)
                End With
                sqlComm.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertDriverWorkLog1")
            ' Throw with no argument keeps the original stack trace. BatchRecDriverWorkLog depends
            ' on this exception to return 意外失败 instead of 成功.
            Throw
        End Try
        Return -1
    End Function

    Public Function SelectDriverWorkLogByTidList(ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String, ByVal tidArr() As String, csn As Integer) As List(Of ClassDriverWorkLog)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return SelectDriverWorkLogByTidList(startTime, endTime, sqlConn, tidArr, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectDriverWorkLogByTidList")
        End Try
        Return Nothing
    End Function

    Public Function SelectDriverWorkLogByTidList(ByVal startTime As Date, ByVal endTime As Date, ByVal sqlCon As SqlConnection, ByVal tidArr() As String, csn As Integer) As List(Of ClassDriverWorkLog)
        Try
            ' The base query has inclusive bounds, is limited to CenterSN csn and ends in " and ",
            ' so the terminal list built below must follow it.
            Dim sql As String = "SELECT DriverWorkLog.*, GroupInfo.GroupName, vehicle.simno FROM DriverWorkLog " & _
                " INNER JOIN  Vehicle ON DriverWorkLog.terminalid = Vehicle.TerminalID " & _
                "INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN " & _
                "INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID" & _
                " where DriverWorkLog.createDate>='" & ToSqlDateText(startTime) & "' and DriverWorkLog.createDate<='" & ToSqlDateText(endTime) & "'" & _
                "  and _Grouping.CenterSN=" & csn & " and "
            Dim sb As New StringBuilder
            ' The terminal conditions are wrapped in parentheses because SQL AND binds tighter
            ' than OR. Without them only the first terminal would carry the date and center
            ' filters.
            sb.Append("(")
            For Each tid In tidArr
                sb.Append(" DriverWorkLog.terminalid='" & SqlText(tid) & "' or ")
            Next
            ' Each terminal appends "... or ", and removing the last three characters drops the
            ' trailing "or ". Example: {"A","B"} yields "( DriverWorkLog.terminalid='A' or
            ' DriverWorkLog.terminalid='B' )". An empty array leaves only "(", of length 1, and
            ' returns Nothing rather than an empty list.
            If sb.Length > 1 Then
                sb.Remove(sb.Length - 3, 3)
            Else
                Return Nothing
            End If
            sb.Append(")")
            sql += sb.ToString()
            Dim ls As New List(Of ClassDriverWorkLog)
            Using r As SqlDataReader = SqlGetReader(sqlCon, sql, "SelectDriverWorkLogByTidList")
                While r.Read()
                    Dim wl As ClassDriverWorkLog = GetDriverWorkLogFromReader(r, True, True, "SelectDriverWorkLogByTidList")
                    If wl IsNot Nothing Then ls.Add(wl)
                End While
            End Using
            Return ls
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectDriverWorkLogByTidList")
        End Try
        Return Nothing
    End Function

    Public Function SelectDriverWorkLogByTidList(ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String) As List(Of ClassDriverWorkLog)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return SelectDriverWorkLogByTidList(startTime, endTime, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectDriverWorkLogByTidList")
        End Try
        Return Nothing
    End Function

    Public Function SelectDriverWorkLogByTidList(ByVal startTime As Date, ByVal endTime As Date, ByVal sqlCon As SqlConnection) As List(Of ClassDriverWorkLog)
        Try
            ' This uses the same join with inclusive bounds but filters on neither terminal nor
            ' center, so it returns the records of every grouped terminal in the range, in no
            ' stated order.
            Dim sql As String = "SELECT DriverWorkLog.*, GroupInfo.GroupName, vehicle.simno FROM DriverWorkLog " & _
                " INNER JOIN  Vehicle ON DriverWorkLog.terminalid = Vehicle.TerminalID " & _
                "INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN " & _
                "INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID" & _
                " where DriverWorkLog.createDate>='" & ToSqlDateText(startTime) & "' and DriverWorkLog.createDate<='" & ToSqlDateText(endTime) & "'"
            Dim ls As New List(Of ClassDriverWorkLog)
            Using r As SqlDataReader = SqlGetReader(sqlCon, sql, "SelectDriverWorkLogByTidList")
                While r.Read()
                    Dim wl As ClassDriverWorkLog = GetDriverWorkLogFromReader(r, True, True, "SelectDriverWorkLogByTidList")
                    If wl IsNot Nothing Then ls.Add(wl)
                End While
            End Using
            Return ls
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectDriverWorkLogByTidList")
        End Try
        Return Nothing
    End Function

    Public Function SelectDriverWorkLogByTid(ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String, ByVal tid As String) As List(Of ClassDriverWorkLog)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return SelectDriverWorkLogByTid(startTime, endTime, sqlConn, tid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectDriverWorkLogByTid")
        End Try
        Return Nothing
    End Function

    Public Function SelectDriverWorkLogByTid(ByVal startTime As Date, ByVal endTime As Date, ByVal sqlCon As SqlConnection, ByVal tid As String) As List(Of ClassDriverWorkLog)
        Try
            ' The stored procedure gets typed date parameters, and its rows are mapped without
            ' group name or SIM number.
            Using sqlComm As New SqlCommand("SelectDriverWorkLogByTid", sqlCon)
                With sqlComm
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@tid", tid)
                    .Parameters.AddWithValue("@startTime", startTime)
                    .Parameters.AddWithValue("@endTime", endTime)
                    Dim ls As New List(Of ClassDriverWorkLog)
                    Using r As SqlDataReader = .ExecuteReader()
                        While r.Read()
                            Dim driverLog = GetDriverWorkLogFromReader(r, False, False, "SelectDriverWorkLogByTid")
                            If Not driverLog Is Nothing Then ls.Add(driverLog)
                        End While
                    End Using
                    Return ls
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverWorkLog1")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverWorkLogFromReader(ByVal r As SqlDataReader, ByVal isContainsGroupName As Boolean, isContainsSimNo As Boolean, ByVal src As String) As ClassDriverWorkLog
        Try
            ' Any column read can throw if the column is missing or if DBNull reaches a cast such
            ' as CDbl. The Catch logs the caller's src and returns Nothing, and each list-building
            ' caller skips that row.
            Dim driverLog As New ClassDriverWorkLog
            With driverLog
                .createDate = CDate(r("createDate"))
                .driverID = r("driverID")
                .DriverName = Trim(r("driverName"))
                .logID = r("logID")
                .VehicleNo = Trim(r("vehicleNo"))
                .workState = CByte(r("workState"))
                ' lng and lat go through isDoubleDbNull, while oil, weight, mile, temp and speed
                ' are cast directly.
                .lng = isDoubleDbNull(r, "lng")
                .lat = isDoubleDbNull(r, "lat")
                .terminalid = r("terminalid")
                ' The flags must match the SELECT, because only the joined queries select simno
                ' and groupName. Reading a column that was not selected throws and drops the row.
                If isContainsSimNo Then .simNo = CStr(r("simno"))
                .tag = CStr(r("tag"))
                .oil = CDbl(r("oil"))
                .weight = CDbl(r("weight"))
                .mile = CDbl(r("mile"))
                .temp = CDbl(r("temp"))
                .speed = CShort(r("speed"))
                If isContainsGroupName Then .groupName = CStr(r("groupName"))
            End With
            Return driverLog
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassDriverWorkLogFromReader:" & src)
        End Try
        Return Nothing
    End Function

    Private Shared Function SqlText(ByVal value As String) As String
        ' Each single quote is doubled so the value stays inside its quoted SQL literal. Example:
        ' a'b becomes a''b.
        Return Replace(value, "'", "''")
    End Function

#End Region

End Class
