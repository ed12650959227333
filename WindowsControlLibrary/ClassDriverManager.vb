''' <summary>
''' Keeps an in-memory map from terminal id to the drivers linked to that terminal's vehicle, and
''' wraps the SQL Server reads and writes on the Driver, DriverVehicle, DriverVehicleTmp and Vehicle
''' tables. Init fills the map from a join of those tables and creates a monitor whose change event
''' feeds the handler, which re-reads or drops single links so GetDriverNames follows the database
''' without a full reload. Until Init or a change event fills the map, GetDriverNames returns empty
''' strings, and the handler queries through the dbStr that Init stored. Most database operations
''' come in pairs: one takes a connection string, opens and disposes its own connection and
''' delegates to the other, which works on a connection the caller has already opened. Failures are
''' logged through My.Application.Log and returned as Nothing, False or -1 rather than thrown.
''' </summary>
Public Class ClassDriverManager
#Region "属性"
    ''' <summary>
    ''' Keyed by the terminal id of each vehicle, each value a List(Of ClassDriver) for that
    ''' terminal. Hashtable.Synchronized only guards single calls on the table itself; the lists
    ''' inside are changed in place by Init and the change handler and read by GetDriverNames
    ''' without any lock. Keys must have the same type and value as the terminalID later passed to
    ''' GetDriverNames, because Hashtable matches keys with Equals.
    ''' </summary>
    Dim driverListHash As Hashtable = Hashtable.Synchronized(New Hashtable)

#End Region 'End 私有字段

#Region "方法"
    ''' <summary>
    ''' Reads driver rows from a text file. The first line is always skipped as a header. Each line
    ''' that FromTxtLine rejects is appended to unformatStr, which is ByRef and is never reset, so
    ''' the caller's starting value is kept. Any exception, such as a read failure, discards the
    ''' rows parsed so far and returns Nothing. Example: a header plus three lines with one bad line
    ''' gives a list of 2 and unformatStr = vbCrLf &amp; badLine.
    ''' </summary>
    Public Function BatchFromTxt(ByVal sr As System.IO.StreamReader, ByRef unformatStr As String) As List(Of ClassDriver)
        ' These locals are declared outside the Try, but retList is only given a list inside it,
        ' so every path that leaves the Try early ends at Return Nothing rather than returning a
        ' partly filled list.
        Dim retList As List(Of ClassDriver)
        ' line counts every line read, blank ones included, so only the physical first line of the
        ' stream is treated as the header.
        Dim line As Integer = 0
        Dim strline As String
        Dim isFormat As Boolean
        Dim cd As ClassDriver
        Try
            retList = New List(Of ClassDriver)
            ' EndOfStream is tested before each ReadLine. An empty stream therefore returns an
            ' empty list, not Nothing, and leaves unformatStr as the caller passed it.
            While Not (sr.EndOfStream)
                strline = sr.ReadLine
                If line > 0 Then
                    ' A fresh ClassDriver is made for every line. FromTxtLine can overwrite some
                    ' fields before it fails, and this keeps such a half-filled object out of the
                    ' list.
                    cd = New ClassDriver
                    isFormat = cd.FromTxtLine(strline)
                    If isFormat Then
                        retList.Add(cd)
                    Else
                        ' Each rejected line is preceded by vbCrLf, so a non-empty result always
                        ' begins with a line break.
                        unformatStr = unformatStr & vbCrLf & strline
                    End If
                End If
                ' The counter moves on after the header test, whatever the line held, so the
                ' second line read is the first one parsed.
                line = line + 1
            End While
            Return retList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchFromTxt")
        End Try
        Return Nothing
    End Function

#Region "自动更新"

    Private WithEvents driverVehicleTableMonitor As ClassMonitorTableDriverVehicleChange
    Private _dbStr As String = ""
    ''' <summary>
    ''' Loads every driver-vehicle link into driverListHash. The table is not cleared first, so a
    ''' second call adds every driver again. An exception is logged and leaves the cache partly
    ''' filled. This class hands monitorConn to the monitor and never opens, closes or disposes it.
    ''' </summary>
    Public Sub Init(ByVal dbStr As String, ByVal monitorDBstr As String, ByVal monitorConn As SqlClient.SqlConnection, ByVal isWriteLog As Boolean)
        Try


            ' Assigning through the WithEvents field hooks driverVehicleTableChanged to the
            ' handler below. A second Init replaces the field, so only the newest monitor stays
            ' hooked, while driverListHash keeps the drivers from both loads.
            driverVehicleTableMonitor = New ClassMonitorTableDriverVehicleChange(monitorConn, monitorDBstr, isWriteLog)
            ' The change handler opens its queries with _dbStr, so this must be set before any
            ' change event can be handled.
            _dbStr = dbStr
            ' The connection-string overload opens a separate connection for this load, apart from
            ' monitorConn. When that query fails it returns Nothing, and the cache is left as it
            ' was.
            Dim driverVehicleList As List(Of ClassDriver) = GetAllDriverVehicleListFromVehicle(dbStr)
            Dim tmpList As List(Of ClassDriver)
            If Not driverVehicleList Is Nothing Then
                ' Each row is one driver-vehicle link from the inner join, so a driver linked to
                ' two vehicles is filed under both terminal ids.
                For Each cd As ClassDriver In driverVehicleList
                    ' Hashtable returns Nothing for a missing key, which is what sends a new
                    ' terminal to the Else branch.
                    tmpList = driverListHash(cd.terminalid)
                    If Not tmpList Is Nothing Then
                        tmpList.Add(cd)
                        ' tmpList is the list object already stored in the table, so the Add above
                        ' has changed the cached list; this line stores the same reference again.
                        driverListHash(cd.terminalid) = tmpList
                    Else
                        ' Reached only when the terminal has no list yet, so the Add below does
                        ' not meet an existing key.
                        tmpList = New List(Of ClassDriver)
                        tmpList.Add(cd)
                        driverListHash.Add(cd.terminalid, tmpList)
                    End If
                Next
            End If
        Catch ex As Exception
            ' The monitor and _dbStr can already be set when this runs, so change events may still
            ' arrive and update a cache whose first load stopped early.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Init driverVehicle")
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the monitor reports a change to the driver-vehicle link table. Every changed row
    ''' opens its own connection and re-reads the joined driver row, so a large batch means one
    ''' round trip per row. A deleted link is looked up in the cache instead, since the join no
    ''' longer finds it. Other rows whose lookup returns Nothing, including lookups that failed and
    ''' were logged, are skipped. An exception stops the loop, and the remaining rows of that batch
    ''' are not applied to the cache.
    ''' </summary>
    Private Sub driverVehicleTableMonitor_driverVehicleTableChanged(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal driverVehicleList As List(Of ClassDriverVehicle)) Handles driverVehicleTableMonitor.driverVehicleTableChanged
        Try
            ' cd is given a new value at the top of each pass, so a driver from the previous row
            ' never carries over into the next.
            Dim cd As ClassDriver
            Dim tmpList As List(Of ClassDriver)
            ' driverVehicleList is the batch handed over by the monitor. A Nothing batch throws
            ' here and is only logged, and the cache is left as it was.
            For Each dv As ClassDriverVehicle In driverVehicleList
                ' For a deleted link the join no longer finds a row, so this normally returns
                ' Nothing, and the fallback below fills cd from the cache.
                cd = GetSingleDriverFromVehicle(_dbStr, dv.DriverID, dv.vehiclesn)
                ' Only deletions fall back to the cache. An add or update whose join row is
                ' missing, or whose query failed, leaves cd as Nothing and is dropped at the next
                ' test.
                If cd Is Nothing AndAlso dv.OprState = EnumDatabaseOprState.删除 Then
                    ' A deleted link is no longer in the join, so the cached entry for the pair
                    ' supplies the terminal id instead.
                    For Each l As List(Of ClassDriver) In driverListHash.Values
                        ' Every cached list is scanned without stopping at the first hit. cd keeps
                        ' being overwritten, so when several cached entries match, the last one
                        ' read is used.
                        For Each c As ClassDriver In l
                            ' Both ids must match. For a deleted link with DriverID 7 and
                            ' vehiclesn 15, only a cached driver holding both values is taken, and
                            ' the other vehicles of driver 7 are not touched.
                            If c.DriverID = dv.DriverID AndAlso c.VehicleSN = dv.vehiclesn Then cd = c
                        Next
                    Next
                End If
                ' cd now comes either from the database or from the cache. Its terminalid alone
                ' decides which list changes.
                If Not cd Is Nothing Then
                    ' Nothing when the terminal has no list yet. The add and update branches then
                    ' create one, and the delete branch does nothing.
                    tmpList = driverListHash(cd.terminalid)
                    ' OprState is the byte read from the temp table. A row with any value other
                    ' than these three states matches no Case and changes nothing.
                    Select Case dv.OprState
                        Case EnumDatabaseOprState.添加
                            If Not tmpList Is Nothing Then
                                ' Removing any entry with the same DriverID before appending keeps
                                ' one entry per driver per terminal; the re-added driver moves to
                                ' the end of the name list.
                                Dim index As Integer = IsContainsCDByDriverID(cd.DriverID, tmpList)
                                ' IsContainsCDByDriverID returns -1 both for no match and for a
                                ' failed search, so in either case nothing is removed before the
                                ' append.
                                If Not index = -1 Then
                                    tmpList.RemoveAt(index)
                                End If
                                ' The appended object was freshly read from the database, so a
                                ' name change made since the last load shows up in GetDriverNames.
                                tmpList.Add(cd)
                                ' Writes back the same list reference through Item, as in Init.
                                driverListHash.Item(cd.terminalid) = tmpList
                            Else
                                ' First driver for a terminal: a new one-item list is created, the
                                ' same path Init takes for a new key.
                                tmpList = New List(Of ClassDriver)
                                tmpList.Add(cd)
                                driverListHash.Add(cd.terminalid, tmpList)

                            End If
                        ' For a deletion cd is usually the cached object found above, so its
                        ' terminalid is the key the driver was actually filed under.
                        Case EnumDatabaseOprState.删除
                            ' When the last driver of a terminal is removed, its key is dropped,
                            ' so the table never keeps an empty list and the add paths create a
                            ' fresh one.
                            If Not tmpList Is Nothing AndAlso tmpList.Count > 0 Then
                                ' Matching here is by DriverID only. Because the add and update
                                ' paths keep one entry per driver per terminal, this removes that
                                ' driver's single entry for the terminal.
                                Dim index As Integer = IsContainsCDByDriverID(cd.DriverID, tmpList)
                                If Not index = -1 Then
                                    tmpList.RemoveAt(index)
                                End If
                                If (tmpList.Count > 0) Then
                                    driverListHash.Item(cd.terminalid) = tmpList
                                Else
                                    ' Once the key is gone, GetDriverNames returns an empty string
                                    ' for this terminal, and a later add builds a new list for it.
                                    driverListHash.Remove(cd.terminalid)
                                End If
                            End If
                        ' Only the list under cd's current terminalid changes. An entry the same
                        ' driver still has under another terminal stays there until a row for that
                        ' link arrives.
                        Case EnumDatabaseOprState.更新
                            If Not tmpList Is Nothing Then
                                ' The updated entry replaces the old one, as in the add branch.
                                Dim index As Integer = IsContainsCDByDriverID(cd.DriverID, tmpList)
                                If Not index = -1 Then
                                    tmpList.RemoveAt(index)
                                End If
                                tmpList.Add(cd)
                                ' As in the add branch, the list is changed in place and the same
                                ' reference is stored again.
                                driverListHash.Item(cd.terminalid) = tmpList
                            Else
                                tmpList = New List(Of ClassDriver)
                                tmpList.Add(cd)
                                driverListHash.Add(cd.terminalid, tmpList)
                            End If
                    End Select
                End If
            Next
        Catch ex As Exception
            ' Rows applied before the exception stay in the cache, so a failed batch can leave the
            ' cache partly updated.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "driverVehicleTableMonitor_driverVehicleTableChanged")
        End Try
    End Sub


    ''' <summary>
    ''' Returns the cached driver names for a terminal, separated by single spaces, or "" when the
    ''' terminal has no entry. Example: names "A" and "B" build " A B", and Mid(ret, 2) gives "A B".
    ''' Names that contain spaces cannot be told apart in the result.
    ''' </summary>
    Public Function GetDriverNames(ByVal terminalID As String) As String
        ' Starts as an empty string, so a terminal with no cached list returns "" rather than
        ' Nothing.
        Dim ret As String = ""
        ' The field is set when the object is built and is never reassigned in this class, so this
        ' test always passes.
        If Not driverListHash Is Nothing Then
            ' Hashtable.Item throws ArgumentNullException for a Nothing key, and this method has
            ' no Try, so a Nothing terminalID reaches the caller as an exception.
            Dim tmpList As List(Of ClassDriver) = driverListHash.Item(terminalID)
            If Not tmpList Is Nothing Then
                For Each cd As ClassDriver In tmpList
                    ' Each name is added with a space in front, so a Nothing DriverName adds only
                    ' the space.
                    ret = ret & " " & cd.DriverName
                Next
                ' An empty list leaves ret as "", so Mid is not called.
                If ret.Length > 0 Then
                    ' Mid counts from 1, so starting at 2 drops exactly the one leading space
                    ' added before the first name.
                    ret = Mid(ret, 2)
                End If
            End If
        End If
        Return ret
    End Function
#End Region 'End Public


    Public Function TruncateDriverVehicleTmp(ByVal dbStr As String) As Integer
        Try
            ' The connection serves this call alone. The Using closes and disposes it after the
            ' inner overload returns, and also when that overload throws.
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return TruncateDriverVehicleTmp(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "TruncateDriverVehicleTmp")
        End Try
        ' -1 here means the connection could not be opened. The inner overload also returns -1
        ' after its own failure, so the two cases look the same to the caller.
        Return -1
    End Function
    ''' <summary>
    ''' Empties all of driverVehicleTmp; returns -1 after a caught exception.
    ''' </summary>
    Public Function TruncateDriverVehicleTmp(ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' TRUNCATE TABLE has no WHERE clause and removes every row. Whatever
            ' SqlExecuteNonQuery returns is passed on unchanged.
            Dim sqlstr As String = "truncate table driverVehicleTmp"
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "TruncateDriverVehicleTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' dbStr is untyped, so any object reaches CType; a value that does not convert to String
    ''' throws, is logged, and the method returns Nothing.
    ''' </summary>
    Public Function GetDriverVehicleListFromTmp(ByVal dbStr) As List(Of ClassDriverVehicle)
        Try
            ' Opening a connection per call makes this overload self-contained. The inner overload
            ' expects a connection that is already open.
            Using sqlConn As New SqlClient.SqlConnection(CType(dbStr, String))
                sqlConn.Open()
                Return GetDriverVehicleListFromTmp(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverVehicleListFromTmp")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverVehicleListFromTmp(ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassDriverVehicle)
        Try
            ' select * works only because GetDriverVehicleFromReader reads its columns by name.
            ' The table must supply vehicleSn, driverID and OprState.
            Dim sqlstr As String = "select * from DriverVehicleTmp"
            ' The Using closes the reader once the list is returned, which frees the connection
            ' for the caller's next command.
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetDriverVehicleListFromTmp")
                Dim ret As New List(Of ClassDriverVehicle)
                Dim dv As ClassDriverVehicle
                While r.Read
                    ' Temp-table rows carry OprState, which the change handler switches on.
                    dv = GetDriverVehicleFromReader(r, True)
                    ' Rows that fail mapping come back as Nothing and are dropped, so the list can
                    ' hold fewer entries than the table has rows.
                    If Not dv Is Nothing Then
                        ret.Add(dv)
                    End If
                End While
                ' An empty temp table gives an empty list, not Nothing. Nothing means the query or
                ' the reader itself failed.
                Return ret
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverVehicleListFromTmp")

        End Try
        Return Nothing
    End Function

    Public Function GetSingleDriverFromVehicle(ByVal dbStr As String, ByVal driverID As Integer, ByVal vehiclesn As Integer) As ClassDriver
        Try
            ' The change handler calls this overload once per changed row, so every row of a
            ' notification batch opens and closes its own connection.
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetSingleDriverFromVehicle(sqlConn, driverID, vehiclesn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSingleDriverFromVehicle")
        End Try
        Return Nothing
    End Function
    Public Function GetSingleDriverFromVehicle(ByVal sqlConn As SqlClient.SqlConnection, ByVal driverID As Integer, ByVal vehiclesn As Integer) As ClassDriver
        Try
            ' driverID and vehiclesn are Integers, so only numeric text is concatenated into the
            ' SQL. Only the first row is mapped, and the method returns Nothing when the pair is
            ' not linked.
            Dim sqlstr As String = "SELECT Driver.*, Vehicle.TerminalID,Vehicle.VehicleNO,vehicle.Vehiclesn  FROM Driver INNER JOIN  DriverVehicle ON Driver.DriverID = DriverVehicle.DriverID INNER JOIN  Vehicle ON DriverVehicle.VehicleSN = Vehicle.VehicleSN where driver.driverid=" & driverID & " and Vehicle.vehiclesn=" & vehiclesn
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetSingleDriverFromVehicle")
                While r.Read
                    ' A row that cannot be mapped also gives Nothing, and the change handler
                    ' treats that the same as a link that is not there.
                    Return GetClassDriverFromReaderContainsTid(r)
                End While
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSingleDriverFromVehicle")

        End Try
        Return Nothing
    End Function

    Public Function GetAllDriverVehicleListFromVehicle(ByVal dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetAllDriverVehicleListFromVehicle(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllDriverVehicleListFromVehicle")
        End Try
        Return Nothing
    End Function
    Public Function GetAllDriverVehicleListFromVehicle(ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassDriver)
        Try
            ' Inner joins: drivers without a link, and links whose vehicle row is missing, are
            ' left out, while a driver with two links yields two rows.
            Dim sqlstr As String = "SELECT Driver.*, Vehicle.TerminalID,Vehicle.VehicleNO,Vehicle.VehicleSN  FROM Driver INNER JOIN  DriverVehicle ON Driver.DriverID = DriverVehicle.DriverID INNER JOIN  Vehicle ON DriverVehicle.VehicleSN = Vehicle.VehicleSN"
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetAllDriverVehicleListFromVehicle")
                Dim ret As New List(Of ClassDriver)
                Dim cd As ClassDriver
                While r.Read
                    ' The join adds TerminalID, VehicleNO and VehicleSN to the Driver columns,
                    ' which is why this mapper is used instead of GetClassDriverFromReader.
                    cd = GetClassDriverFromReaderContainsTid(r)
                    If Not cd Is Nothing Then
                        ret.Add(cd)
                    End If
                End While
                ' Rows that failed to map are already left out, so Init caches only the drivers
                ' that mapped fully.
                Return ret
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllDriverVehicleListFromVehicle")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Maps a row of the Driver/DriverVehicle/Vehicle join. The row must contain VehicleSN,
    ''' VehicleNo and terminalid besides the Driver columns. Only DriverCardId is read through
    ''' isStrDbNull; every other column is assigned straight from the reader. Any exception while
    ''' mapping returns Nothing for that row, and the list callers then skip that single driver.
    ''' </summary>
    Public Function GetClassDriverFromReaderContainsTid(ByVal r As SqlClient.SqlDataReader) As ClassDriver
        Try
            ' A new ClassDriver starts with the constructor's defaults, and the assignments below
            ' overwrite them column by column.
            Dim d As New ClassDriver
            With d
                ' The implicit conversion from the reader's Object to Integer or String fails on
                ' DBNull. For example, a NULL in DriverAddress throws InvalidCastException and the
                ' whole row comes back as Nothing.
                .CenterSN = r.Item("CenterSN")
                .DriverAddress = r.Item("DriverAddress")
                .DriverICCard = r.Item("DriverICCard")
                .DriverID = r.Item("DriverID")
                .DriverMobileTelephone = r.Item("DriverMobileTelephone")
                .DriverName = r.Item("DriverName")
                .DriverPhone = r.Item("DriverPhone")
                .DriverZhengShu = r.Item("DriverZhengShu")
                .Other = r.Item("Other")
                .DriverCardId = isStrDbNull(r, "DriverCardId")
                ' endDate must hold a date. ClassDriver.ToString later writes it as UTC
                ' milliseconds through ConvertDateToUtcMs.
                .endDate = r.Item("endDate")
                .zhengShuOrg = r.Item("zhengShuOrg")


                .VehicleSN = r.Item("VehicleSN")
                .VehicleNo = r.Item("VehicleNo")
                ' terminalid becomes the cache key in Init and in the change handler, so its exact
                ' text decides which GetDriverNames call finds this driver.
                .terminalid = r.Item("terminalid")

            End With
            Return d
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassDriverFromReader")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the zero-based index of the first entry with the same DriverID, or -1 when there is
    ''' none. It also returns -1 when the loop throws, for example on a Nothing list.
    ''' </summary>
    Public Function IsContainsCDByDriverID(ByVal cd As ClassDriver, ByVal tmpList As List(Of ClassDriver)) As Integer
        Try
            ' index counts positions as For Each walks the list in order, so the value returned
            ' can go straight to RemoveAt or to ret(idx).
            Dim index As Integer = 0
            ' For an empty list the loop body never runs and -1 is returned, even when cd is
            ' Nothing.
            For Each c As ClassDriver In tmpList
                If c.DriverID = cd.DriverID Then
                    Return index
                End If
                index = index + 1
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsCDByDriverID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Same search as the overload above, matching a plain DriverID.
    ''' </summary>
    Public Function IsContainsCDByDriverID(ByVal driverID As Integer, ByVal tmpList As List(Of ClassDriver)) As Integer
        Try
            Dim index As Integer = 0
            For Each c As ClassDriver In tmpList
                ' Only the first match is reported. The change handler keeps at most one entry per
                ' DriverID in each list, so there it is also the only match.
                If c.DriverID = driverID Then
                    Return index
                End If
                index = index + 1
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsCDByDriverID")
        End Try
        Return -1
    End Function

    ' /司机 --- 车辆 关系表
    Public Function insertDriverVehicle(ByVal cd As ClassDriver, ByVal dbStr As String) As Boolean
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                ' The connection opened here is disposed when the inner overload returns, so that
                ' overload must not keep it.
                Return insertDriverVehicle(cd, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "insertDriverVehicle")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' True means the procedure ran without an exception, not that a row was inserted.
    ''' </summary>
    Public Function insertDriverVehicle(ByVal cd As ClassDriver, ByVal sqlCon As SqlClient.SqlConnection) As Boolean
        Try
            Using cmd As New SqlClient.SqlCommand("insertDriverVehicle", sqlCon)
                ' With CommandType.StoredProcedure, the command text is the procedure name and the
                ' parameters are matched to it by name.
                cmd.CommandType = CommandType.StoredProcedure
                ' Only DriverID and VehicleSN are taken from cd; every other driver field is
                ' ignored by this insert.
                cmd.Parameters.AddWithValue("@DriverID", cd.DriverID)
                cmd.Parameters.AddWithValue("@VehicleSN", cd.VehicleSN)
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "insertDriverVehicle1")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Same as the ClassDriver overload above, for callers that hold only the two ids.
    ''' </summary>
    Public Function insertDriverVehicle(ByVal driverID As Integer, ByVal vehicelSn As Integer, ByVal dbStr As String) As Boolean
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return insertDriverVehicle(driverID, vehicelSn, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "insertDriverVehicle2")
        End Try
        Return False
    End Function
    Public Function insertDriverVehicle(ByVal driverID As Integer, ByVal vehicleSn As Integer, ByVal sqlCon As SqlClient.SqlConnection) As Boolean
        Try
            Using cmd As New SqlClient.SqlCommand("insertDriverVehicle", sqlCon)
                cmd.CommandType = CommandType.StoredProcedure
                ' These parameter names must match the insertDriverVehicle procedure; the
                ' ClassDriver overload sends the same two.
                cmd.Parameters.AddWithValue("@DriverID", driverID)
                cmd.Parameters.AddWithValue("@VehicleSN", vehicleSn)
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "insertDriverVehicle2")
        End Try
        Return False
    End Function

    Public Function GetDriverVehicleByDriverIDVsn(ByVal driverID As Integer, ByVal vsn As Integer, ByVal dbStr As String) As ClassDriverVehicle
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverVehicleByDriverIDVsn(driverID, vsn, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverVehicleByDriverIDVsn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' False: rows of DriverVehicle are read without OprState. Only the first matching row is
    ''' returned.
    ''' </summary>
    Public Function GetDriverVehicleByDriverIDVsn(ByVal driverID As Integer, ByVal vsn As Integer, ByVal sqlCon As SqlClient.SqlConnection) As ClassDriverVehicle
        Try
            ' Both values are Integers, so the SQL text built here can hold only digits and a
            ' minus sign from them.
            Dim sqlstr As String = "SELECT * FROM DriverVehicle WHERE   (DriverID = " & driverID & ") AND (VehicleSN = " & vsn & ")"
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlCon, sqlstr, "GetDriverVehicleByDriverIDVsn")
                While r.Read
                    ' The While is left on the first row through Return, so a second row for the
                    ' same pair is never read.
                    Return GetDriverVehicleFromReader(r, False)
                End While
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverVehicleByDriverIDVsn")

        End Try
        Return Nothing
    End Function

    Public Function GetDriverVehicleByDriverID(ByVal driverID As Integer, ByVal dbStr As String) As List(Of ClassDriverVehicle)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverVehicleByDriverID(driverID, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverVehicleByDriverID")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverVehicleByDriverID(ByVal driverID As Integer, ByVal sqlCon As SqlClient.SqlConnection) As List(Of ClassDriverVehicle)
        Try

            ' The rows that SelectDriverVehicleByDriverID returns must contain vehicleSn and
            ' driverID, because the mapper below reads those columns by name.
            Using cmd As New SqlClient.SqlCommand("SelectDriverVehicleByDriverID", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@DriverID", driverID)
                    Dim ret As New List(Of ClassDriverVehicle)
                    Dim dv As ClassDriverVehicle
                    ' The reader closes before ret is returned, so the caller can run another
                    ' command on the same connection right away.
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        While r.Read
                            dv = GetDriverVehicleFromReader(r, False)
                            If Not dv Is Nothing Then
                                ret.Add(dv)
                            End If
                        End While
                    End Using
                    ' A driver with no links gives an empty list. Nothing means the command itself
                    ' failed.
                    Return ret
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverVehicleByDriverID")
        End Try
        Return Nothing
    End Function
    Public Function UpdateDriverVehicleByDriverID(ByVal driverID As Integer, ByVal vehiclesn As Integer, ByVal dbStr As String) As Integer
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return UpdateDriverVehicleByDriverID(driverID, vehiclesn, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDriverVehicleByDriverID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns the ExecuteNonQuery count, or -1 after a caught exception. ExecuteNonQuery itself
    ''' also returns -1 when the procedure runs with NOCOUNT on, so -1 alone does not show a
    ''' failure.
    ''' </summary>
    Public Function UpdateDriverVehicleByDriverID(ByVal driverID As Integer, ByVal vehicleSn As Integer, ByVal sqlCon As SqlClient.SqlConnection) As Integer
        Try
            Using cmd As New SqlClient.SqlCommand("updateDriverVehicleByDriverID", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    ' @VehicleSn is the new value and @DriverID picks the row; which rows change
                    ' is decided inside the procedure.
                    .Parameters.AddWithValue("@DriverID", driverID)
                    .Parameters.AddWithValue("@VehicleSn", vehicleSn)
                    Return .ExecuteNonQuery
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDriverVehicleByDriverID")
        End Try
        Return -1
    End Function
    ' /司机 -- 车辆 关系表 end


    Public Function GetDriverVehicleFromReader(ByVal r As SqlClient.SqlDataReader, ByVal isContainsOprState As Boolean) As ClassDriverVehicle
        Try
            ' When isContainsOprState is False, OprState keeps its default value, which the change
            ' handler never sees because only temp-table rows reach it.
            Dim d As New ClassDriverVehicle
            With d
                ' SqlDataReader looks a name up exactly first and then without regard to case, so
                ' "vehicleSn" also finds a column named VehicleSN.
                .vehiclesn = r.Item("vehicleSn")
                .DriverID = r.Item("driverID")
                If (isContainsOprState) Then
                    ' CByte narrows the stored value. A value above 255 or below 0 throws, and the
                    ' row is dropped as Nothing.
                    .OprState = CByte(r.Item("OprState"))
                End If
            End With
            Return d
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverVehicleFromReader")
        End Try
        Return Nothing
    End Function

#Region "driver"
    Public Function insertDriver(ByVal cd As ClassDriver, ByVal dbStr As String, Optional ByRef errorMsg As String = "") As Integer
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return insertDriver(cd, sqlCon, "")
            End Using
        Catch ex As Exception
            ' Only a failure to open the connection lands here; failures inside the procedure call
            ' are caught by the inner overload, which also returns -1.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "insertDriver")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The result is the procedure's RETURN value, read through a ReturnValue parameter, so its
    ''' meaning is whatever insertDriver returns. The method returns -1 when an exception is caught,
    ''' and errorMsg then gets the message followed by the stack trace. Parameters are bound by
    ''' name, so their order need not match the procedure. A property left as Nothing gives a
    ''' parameter with no value, which SQL Server treats as not supplied.
    ''' </summary>
    Public Function insertDriver(ByVal cd As ClassDriver, ByVal sqlCon As SqlClient.SqlConnection, Optional ByRef errorMsg As String = "") As Integer
        Try
            Using cmd As New SqlClient.SqlCommand("insertDriver", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    ' AddWithValue infers each SQL type from the .NET value, so the String
                    ' properties go as nvarchar and endDate as datetime.
                    .Parameters.AddWithValue("@CenterSN", cd.CenterSN)
                    .Parameters.AddWithValue("@DriverName", cd.DriverName)
                    .Parameters.AddWithValue("@DriverAddress", cd.DriverAddress)
                    .Parameters.AddWithValue("@DriverMobileTelephone", cd.DriverMobileTelephone)
                    .Parameters.AddWithValue("@DriverPhone", cd.DriverPhone)
                    .Parameters.AddWithValue("@DriverICCard", cd.DriverICCard)
                    .Parameters.AddWithValue("@DriverZhengShu", cd.DriverZhengShu)
                    ' A driver that was never parsed or read carries the creation time that
                    ' ClassDriver's constructor set as endDate.
                    .Parameters.AddWithValue("@endDate", cd.endDate)
                    .Parameters.AddWithValue("@zhengShuOrg", cd.zhengShuOrg)
                    .Parameters.AddWithValue("@Other", cd.Other)
                    .Parameters.AddWithValue("@DriverCardId", cd.DriverCardId)
                    ' The name @rowCOunt is only a label on the client side. A ReturnValue
                    ' parameter receives the procedure's RETURN value whatever it is called.
                    .Parameters.Add("@rowCOunt", SqlDbType.Int)
                    .Parameters.Item("@rowCOunt").Direction = ParameterDirection.ReturnValue
                    ' The return value is filled in only once ExecuteNonQuery has finished, so it
                    ' is read from the parameter after this call.
                    .ExecuteNonQuery()
                    ' Value is an Object converted implicitly to Integer. A procedure that ends
                    ' without an explicit RETURN value gives 0.
                    Return .Parameters.Item("@rowCOunt").Value
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "insertDriver1")
            ' Message and stack trace are joined with no separator between them.
            errorMsg = ex.Message & ex.StackTrace
        End Try
        Return -1
    End Function

    Public Function deleteDriverVehicle(ByVal driverID As Integer, ByVal VehicleSN As Integer, ByVal dbStr As String) As Boolean
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return deleteDriverVehicle(driverID, VehicleSN, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "deleteDriverVehiclerByDriverID")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' True means the procedure ran without an exception; it says nothing about how many links were
    ''' deleted.
    ''' </summary>
    Public Function deleteDriverVehicle(ByVal driverID As Integer, ByVal VehicleSN As Integer, ByVal sqlCon As SqlClient.SqlConnection) As Boolean
        Try
            Using cmd As New SqlClient.SqlCommand("deleteDriverVehicle", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    ' Both ids identify a single link, so only the pair passed here is aimed at;
                    ' the driver's other links are not sent.
                    .Parameters.AddWithValue("@DriverID", driverID)
                    .Parameters.AddWithValue("@VehicleSN", VehicleSN)
                    .ExecuteNonQuery()
                End With
            End Using
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "deleteDriverVehiclerByDriverID1")
        End Try
        Return False
    End Function

    Public Function DeleteDriverByDriverID(ByVal driverID As Integer, ByVal dbStr As String) As Boolean
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return DeleteDriverByDriverID(driverID, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteDriverByDriverID")
        End Try
        Return False
    End Function
    Public Function DeleteDriverByDriverID(ByVal driverID As Integer, ByVal sqlCon As SqlClient.SqlConnection) As Boolean
        Try
            ' True only reports that deleteDriver ran without throwing; the number of rows it
            ' deleted is never read.
            Using cmd As New SqlClient.SqlCommand("deleteDriver", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@DriverID", driverID)
                    .ExecuteNonQuery()
                End With
            End Using
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteDriverByDriverID1")
        End Try
        Return False
    End Function

    Public Function updateDriverPhoto(ByVal driverID As Integer, ByVal DriverPhoto As Array, ByVal dbStr As String) As Boolean
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return updateDriverPhoto(driverID, DriverPhoto, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "updateDriverPhoto")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' AddWithValue takes the parameter type from the runtime value of DriverPhoto.
    ''' </summary>
    Public Function updateDriverPhoto(ByVal driverID As Integer, ByVal DriverPhoto As Array, ByVal sqlCon As SqlClient.SqlConnection) As Boolean
        Try
            Using cmd As New SqlClient.SqlCommand("updateDriverPhoto", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    ' The photo goes through its own procedure; UpdateDriver sends no photo, so a
                    ' driver's picture changes only through this method.
                    .Parameters.AddWithValue("@DriverID", driverID)
                    .Parameters.AddWithValue("@DriverPhoto", DriverPhoto)
                    .ExecuteNonQuery()
                End With
            End Using
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "updateDriverPhoto")
        End Try
        Return False
    End Function
    Public Function UpdateDriver(ByVal cd As ClassDriver, ByVal dbStr As String) As Boolean
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return UpdateDriver(cd, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDriver")
        End Try
        Return False
    End Function

    Public Function UpdateDriver(ByVal cd As ClassDriver, ByVal sqlCon As SqlClient.SqlConnection) As Boolean
        Try
            Using cmd As New SqlClient.SqlCommand("updateDriver", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    ' Unlike insertDriver, DriverID is sent so the procedure can find the row.
                    ' VehicleSN, VehicleNo and DriverPhoto are not sent.
                    .Parameters.AddWithValue("@DriverID", cd.DriverID)
                    .Parameters.AddWithValue("@CenterSN", cd.CenterSN)
                    .Parameters.AddWithValue("@DriverName", cd.DriverName)
                    .Parameters.AddWithValue("@DriverAddress", cd.DriverAddress)
                    .Parameters.AddWithValue("@DriverMobileTelephone", cd.DriverMobileTelephone)
                    .Parameters.AddWithValue("@DriverPhone", cd.DriverPhone)
                    .Parameters.AddWithValue("@DriverICCard", cd.DriverICCard)
                    .Parameters.AddWithValue("@DriverZhengShu", cd.DriverZhengShu)
                    .Parameters.AddWithValue("@DriverCardId", cd.DriverCardId)
                    .Parameters.AddWithValue("@endDate", cd.endDate)
                    .Parameters.AddWithValue("@zhengShuOrg", cd.zhengShuOrg)
                    .Parameters.AddWithValue("@Other", cd.Other)
                    .ExecuteNonQuery()
                End With
            End Using
            ' The affected-row count is not read, so an unknown DriverID still returns True.
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDriver")
        End Try
        Return False
    End Function
    '根据驾驶员上班卡Id获取驾驶员
    Public Function GetDriverByDriverCard(ByVal DriverICCard As String, ByVal dbStr As String) As ClassDriver
        Try
            ' Only this wrapper trims the card number. Calling the connection overload directly
            ' sends the text exactly as given.
            DriverICCard = Trim(DriverICCard)
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverByDriverCard(DriverICCard, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByDriverid")
        End Try
        Return Nothing
    End Function
    '根据驾驶员上班卡Id获取驾驶员
    Public Function GetDriverByDriverCard(ByVal DriverICCard As String, ByVal sqlCon As SqlClient.SqlConnection) As ClassDriver
        Try
            Using cmd As New SqlClient.SqlCommand("SelectDriverByDriverCard", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@DriverICCard", DriverICCard)
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        While r.Read
                            ' Both vehicle flags are False, so the driver comes back with
                            ' VehicleSN -2 and VehicleNo left empty.
                            Return GetClassDriverFromReader(r, False, False)
                        End While
                    End Using
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByDriverid1")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverByDriverName(ByVal driverName As String, ByVal dbStr As String) As ClassDriver
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverByDriverName(driverName, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByDriverName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns only the first driver with this name when several share it;
    ''' GetDriverListByDriverName returns all of them.
    ''' </summary>
    Public Function GetDriverByDriverName(ByVal driverName As String, ByVal sqlCon As SqlClient.SqlConnection) As ClassDriver
        Try
            ' The name goes in as a parameter, so quotes in it are data, not SQL. The match is
            ' exact after Trim.
            Dim sqlstr As String = "SELECT * FROM  Driver  WHERE (DriverName = @DriverName) "
            Using cmd As New SqlClient.SqlCommand(sqlstr, sqlCon)
                cmd.Parameters.AddWithValue("@DriverName", Trim(driverName))
                Using r As SqlClient.SqlDataReader = cmd.ExecuteReader
                    While r.Read
                        Return GetClassDriverFromReader(r, False, False)

                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByDriverName")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverByOther(ByVal driverName As String, ByVal dbStr As String) As ClassDriver
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverByOther(driverName, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByOther")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The driverName argument is matched against the Other column, not against DriverName.
    ''' </summary>
    Public Function GetDriverByOther(ByVal driverName As String, ByVal sqlCon As SqlClient.SqlConnection) As ClassDriver
        Try
            ' The WHERE clause tests the Other column, and the value is trimmed before it is
            ' compared.
            Dim sqlstr As String = "SELECT * FROM  Driver  WHERE (other = @Other) "
            Using cmd As New SqlClient.SqlCommand(sqlstr, sqlCon)
                cmd.Parameters.AddWithValue("@Other", Trim(driverName))
                Using r As SqlClient.SqlDataReader = cmd.ExecuteReader
                    While r.Read
                        Return GetClassDriverFromReader(r, False, False)

                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByOther")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverListByDriverName(ByVal driverName As String, ByVal dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverListByDriverName(driverName, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByDriverName")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverListByDriverName(ByVal driverName As String, ByVal sqlCon As SqlClient.SqlConnection) As List(Of ClassDriver)
        Try
            ' Same query as GetDriverByDriverName, but every matching row is kept instead of only
            ' the first.
            Dim sqlstr As String = "SELECT * FROM  Driver  WHERE (DriverName = @DriverName) "
            Using cmd As New SqlClient.SqlCommand(sqlstr, sqlCon)
                cmd.Parameters.AddWithValue("@DriverName", Trim(driverName))
                Using r As SqlClient.SqlDataReader = cmd.ExecuteReader
                    Dim ret As New List(Of ClassDriver)
                    Dim cd As ClassDriver
                    While r.Read
                        ' Rows that fail mapping are skipped, so two drivers with one name can
                        ' come back as a single entry.
                        cd = GetClassDriverFromReader(r, False, False)
                        If Not cd Is Nothing Then
                            ret.Add(cd)
                        End If
                    End While
                    Return ret

                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByDriverName")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverByDriverNameDriverPhoneCsn(ByVal driverName As String, ByVal driverPhone As String, ByVal csn As Integer, ByVal dbStr As String) As ClassDriver
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverByDriverNameDriverPhoneCsn(driverName, driverPhone, csn, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByDriverNameVehicleNo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Nothing for name or phone becomes "" so the parameter always has a value; "" matches only
    ''' empty strings in the table, not NULL. Unlike the name lookups, these values are not trimmed.
    ''' csn is an Integer, so only digits reach the SQL text.
    ''' </summary>
    Public Function GetDriverByDriverNameDriverPhoneCsn(ByVal driverName As String, ByVal driverPhone As String, ByVal csn As Integer, ByVal sqlCon As SqlClient.SqlConnection) As ClassDriver
        Try
            ' Name and phone go in as parameters, while csn, an Integer, is joined into the text;
            ' all three must match for a row.
            Dim sqlstr As String = "SELECT * FROM  Driver WHERE (DriverName = @DriverName) AND (DriverPhone = @DriverPhone) AND (CenterSN = " & csn & ")"
            Using cmd As New SqlClient.SqlCommand(sqlstr, sqlCon)
                cmd.Parameters.AddWithValue("@DriverName", If(driverName, ""))
                cmd.Parameters.AddWithValue("@DriverPhone", If(driverPhone, ""))
                Using r As SqlClient.SqlDataReader = cmd.ExecuteReader
                    While r.Read
                        ' Only the first of several rows with the same name, phone and center is
                        ' returned.
                        Return GetClassDriverFromReader(r, False, False)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByDriverNameDriverPhoneCsn")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverByDriverid(ByVal driverId As Integer, ByVal dbStr As String) As ClassDriver
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverByDriverid(driverId, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByDriverid")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverByDriverid(ByVal driverID As Integer, ByVal sqlCon As SqlClient.SqlConnection) As ClassDriver
        Try
            ' SelectDriverByDriverID returns only Driver columns here, read with both vehicle
            ' flags False.
            Using cmd As New SqlClient.SqlCommand("SelectDriverByDriverID", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@DriverID", driverID)
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        While r.Read
                            Return GetClassDriverFromReader(r, False, False)
                        End While
                    End Using
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByDriverid11")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverByVehicleSnFromVehicleReginfo(ByVal vsn As Integer, ByVal dbStr As String) As ClassDriver
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverByVehicleSnFromVehicleReginfo(vsn, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByVehicleSnFromVehicleReginfo")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverByVehicleSnFromVehicleReginfo(ByVal vsn As Integer, ByVal sqlCon As SqlClient.SqlConnection) As ClassDriver
        Try
            Using cmd As New SqlClient.SqlCommand("SelectDriverByVehicleSn", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@VehicleSn", vsn)
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        While r.Read
                            ' Both flags are True, so the rows of SelectDriverByVehicleSn must
                            ' include VehicleSN and VehicleNo columns.
                            Dim d As ClassDriver = GetClassDriverFromReader(r, True, True)
                            ' VehicleSN is overwritten with the requested vsn, whatever the row
                            ' held.
                            d.VehicleSN = vsn
                            Return d
                        End While
                    End Using
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByVehicleSnFromVehicleReginfo")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverByVehicleSnFromVehicle(ByVal vsn As Integer, ByVal dbStr As String) As ClassDriver
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverByVehicleSnFromVehicle(vsn, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByVehicleSnFromVehicle")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverByVehicleSnFromVehicle(ByVal vsn As Integer, ByVal sqlCon As SqlClient.SqlConnection) As ClassDriver
        Try
            ' Same shape as the RegInfo lookup above but with another procedure; its rows must
            ' also carry VehicleSN and VehicleNo.
            Using cmd As New SqlClient.SqlCommand("SelectDriverByVehicleSnFromVehicle", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@VehicleSn", vsn)
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        While r.Read
                            Dim d As ClassDriver = GetClassDriverFromReader(r, True, True)
                            ' As in the RegInfo variant, the requested vsn replaces the VehicleSN
                            ' read from the row.
                            d.VehicleSN = vsn
                            Return d
                        End While
                    End Using
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByVehicleSnFromVehicle")
        End Try
        Return Nothing
    End Function


    Public Function GetDriverListByVehicleSnFromVehicleReginfo(ByVal vsn As Integer, ByVal dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverListByVehicleSnFromVehicleReginfo(vsn, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByVehicleSnFromVehicleReginfo")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverListByVehicleSnFromVehicleReginfo(ByVal vsn As Integer, ByVal sqlCon As SqlClient.SqlConnection) As List(Of ClassDriver)
        Try
            ' Same procedure as the single-driver RegInfo lookup, but every row is collected
            ' instead of only the first.
            Using cmd As New SqlClient.SqlCommand("SelectDriverByVehicleSn", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@VehicleSn", vsn)
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        Dim ret As New List(Of ClassDriver)
                        Dim d As ClassDriver
                        While r.Read
                            d = GetClassDriverFromReader(r, True, True)
                            d.VehicleSN = vsn
                            If Not d Is Nothing Then
                                ret.Add(d)
                            End If
                        End While
                        Return ret
                    End Using
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByVehicleSnFromVehicleReginfo")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverListByVehicleSnFromVehicle(ByVal vsn As Integer, ByVal dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverListByVehicleSnFromVehicle(vsn, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByVehicleSnFromVehicle")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverListByVehicleSnFromVehicle(ByVal vsn As Integer, ByVal sqlCon As SqlClient.SqlConnection) As List(Of ClassDriver)
        Try
            ' Rows must include VehicleSN and VehicleNo, and VehicleSN is then replaced with vsn
            ' on every driver.
            Using cmd As New SqlClient.SqlCommand("SelectDriverListByCenterFromVehicle", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@VehicleSn", vsn)
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        Dim ret As New List(Of ClassDriver)
                        Dim d As ClassDriver
                        While r.Read
                            d = GetClassDriverFromReader(r, True, True)
                            d.VehicleSN = vsn
                            If Not d Is Nothing Then
                                ret.Add(d)
                            End If
                        End While
                        Return ret
                    End Using
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByVehicleSnFromVehicle")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverListByCenterSNNoLinkForVehicleRegInfo(ByVal csn As Integer, ByVal dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverListByCenterSNNoLinkForVehicleRegInfo(csn, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByCenterSNNoLinkForVehicleRegInfo")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverListByCenterSNNoLinkForVehicleRegInfo(ByVal csn As Integer, ByVal sqlCon As SqlClient.SqlConnection) As List(Of ClassDriver)
        Try
            ' Only Driver columns are read here, so every driver in ret starts with VehicleSN -2
            ' until the overlay below.
            Using cmd As New SqlClient.SqlCommand("SelectDriverByCenter", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@centersn", csn)
                    ' ret is declared outside the reader's Using, so the list outlives the reader
                    ' it was filled from.
                    Dim ret As New List(Of ClassDriver)
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        Dim d As ClassDriver
                        While r.Read
                            d = GetClassDriverFromReader(r, False, False)
                            If Not d Is Nothing Then
                                ret.Add(d)
                            End If
                        End While
                    End Using
                    ' The first reader has already been disposed at this point, which the second
                    ' query needs because the shared connection can only have one open reader at a
                    ' time. If this call fails and returns Nothing, the For Each below throws and
                    ' the whole method returns Nothing.
                    Dim tmpRet As List(Of ClassDriver) = GetDriverListByCenterSNFromVehicleReginfo(csn, sqlCon)

                    ' Overlays the vehicle-linked copies onto the plain center list by DriverID.
                    ' Drivers found only in the linked list are not added. A driver with several
                    ' links keeps the last one read. Example: center drivers 1, 2, 3, and the
                    ' linked list holds driver 2 with VehicleSN 15, giving [1 (VehicleSN -2), 2
                    ' (VehicleSN 15), 3 (VehicleSN -2)].
                    Dim idx As Integer = 0

                    For Each cd As ClassDriver In tmpRet
                        ' ret still holds the center rows in the order they were read, and every
                        ' replacement keeps that position.
                        idx = IsContainsCDByDriverID(cd, ret)
                        If Not idx = -1 Then
                            ' The object is swapped, so the returned entry is the linked copy with
                            ' its VehicleSN rather than the center copy.
                            ret(idx) = cd
                        End If
                    Next
                    ' Drivers with no link keep VehicleSN -2, which is how callers can tell them
                    ' from linked ones.
                    Return ret

                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByCenterSNNoLinkForVehicleRegInfo")
        End Try
        Return Nothing
    End Function


    Public Function GetDriverListByCenterSNNoLinkForVehicle(ByVal csn As Integer, ByVal dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverListByCenterSNNoLinkForVehicle(csn, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByCenterSNNoLinkForVehicle")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverListByCenterSNNoLinkForVehicle(ByVal csn As Integer, ByVal sqlCon As SqlClient.SqlConnection) As List(Of ClassDriver)
        Try
            Using cmd As New SqlClient.SqlCommand("SelectDriverByCenter", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    ' The lowercase @centersn must match the parameter name declared by
                    ' SelectDriverByCenter.
                    .Parameters.AddWithValue("@centersn", csn)
                    Dim ret As New List(Of ClassDriver)
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        Dim d As ClassDriver
                        While r.Read
                            d = GetClassDriverFromReader(r, False, False)
                            If Not d Is Nothing Then
                                ret.Add(d)
                            End If
                        End While
                    End Using
                    ' Runs on the same connection after the first reader's Using has closed it.
                    Dim tmpRet As List(Of ClassDriver) = GetDriverListByCenterSNFromVehicle(csn, sqlCon)

                    ' Same overlay as the RegInfo variant, but the linked copies come from the
                    ' Vehicle-based query: center drivers are kept, and any that appear in the
                    ' linked list are replaced in place by DriverID.
                    Dim idx As Integer = 0

                    For Each cd As ClassDriver In tmpRet
                        idx = IsContainsCDByDriverID(cd, ret)
                        If Not idx = -1 Then
                            ' The entry is replaced by position, so ret keeps both its count and
                            ' its order.
                            ret(idx) = cd
                        End If
                    Next
                    Return ret

                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByCenterSNNoLinkForVehicle1")
        End Try
        Return Nothing
    End Function


    Public Function GetDriverListByCenterSNFromVehicleReginfo(ByVal csn As Integer, ByVal dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverListByCenterSNFromVehicleReginfo(csn, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByCenterSNFromVehicleReginfo")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverListByCenterSNFromVehicleReginfo(ByVal csn As Integer, ByVal sqlCon As SqlClient.SqlConnection) As List(Of ClassDriver)
        Try
            ' containsVsn True, containsVno False: rows carry VehicleSN, while VehicleNo keeps the
            ' empty string from ClassDriver's constructor.
            Using cmd As New SqlClient.SqlCommand("SelectDriverListByCenter", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@centersn", csn)
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        Dim ret As New List(Of ClassDriver)
                        Dim d As ClassDriver
                        While r.Read
                            ' Passing False for containsVno means a VehicleNo column in these rows
                            ' is ignored, even if the procedure returns one.
                            d = GetClassDriverFromReader(r, True, False)
                            If Not d Is Nothing Then
                                ret.Add(d)
                            End If
                        End While
                        Return ret
                    End Using
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByCenterSNFromVehicleReginfo")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverListByCenterSNFromVehicle(ByVal csn As Integer, ByVal dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetDriverListByCenterSNFromVehicle(csn, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByCenterSNFromVehicle")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverListByCenterSNFromVehicle(ByVal csn As Integer, ByVal sqlCon As SqlClient.SqlConnection) As List(Of ClassDriver)
        Try
            Using cmd As New SqlClient.SqlCommand("SelectDriverListByCenterFromVehicle", sqlCon)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@centersn", csn)
                    Using r As SqlClient.SqlDataReader = .ExecuteReader
                        Dim ret As New List(Of ClassDriver)
                        Dim d As ClassDriver
                        While r.Read
                            ' Same flags as the RegInfo list, so only VehicleSN is taken from the
                            ' row.
                            d = GetClassDriverFromReader(r, True, False)
                            If Not d Is Nothing Then
                                ret.Add(d)
                            End If
                        End While
                        Return ret
                    End Using
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverListByCenterSNFromVehicle")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' containsVsn and containsVno must match the columns the query returns, because reading an
    ''' absent column throws and the row comes back as Nothing. A VehicleSN of -2 marks a driver
    ''' read without a vehicle column. When containsVno is False, VehicleNo is left as ClassDriver
    ''' sets it.
    ''' </summary>
    Public Function GetClassDriverFromReader(ByVal r As SqlClient.SqlDataReader, ByVal containsVsn As Boolean, ByVal containsVno As Boolean) As ClassDriver
        Try
            Dim d As New ClassDriver
            With d
                ' Columns are read by name, so their order in the procedure's result does not
                ' matter.
                .CenterSN = r.Item("CenterSN")
                .DriverAddress = r.Item("DriverAddress")
                .DriverICCard = r.Item("DriverICCard")
                .DriverID = r.Item("DriverID")
                .DriverMobileTelephone = r.Item("DriverMobileTelephone")
                .DriverName = r.Item("DriverName")
                .DriverPhone = r.Item("DriverPhone")
                .DriverZhengShu = r.Item("DriverZhengShu")
                .Other = r.Item("Other")
                .DriverCardId = isStrDbNull(r, "DriverCardId")
                .endDate = r.Item("endDate")
                .zhengShuOrg = r.Item("zhengShuOrg")
                If (containsVsn) Then
                    ' Read only when the caller says the query returns it, since reading a missing
                    ' column throws and the row is lost.
                    .VehicleSN = r.Item("VehicleSN")
                Else
                    ' -2 keeps drivers read without vehicle data apart from those whose VehicleSN
                    ' came from a row.
                    .VehicleSN = -2
                End If

                If (containsVno) Then
                    ' When skipped, VehicleNo keeps the constructor's String.Empty, not Nothing.
                    .VehicleNo = r.Item("VehicleNo")
                End If

            End With
            Return d
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassDriverFromReader")
        End Try
        Return Nothing

    End Function
#End Region 'End 数据库查询


#Region "更新司机联系方式"

    '按 driverName 更新, 
    '不更新  csn,otherKey 
    Public Function UpdateDriverPhoneAddrByDriverName(ByVal dbStr As String, ByVal driverName As String, ByVal phone As String, ByVal addr As String, ByVal other As String) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                ' A failed open returns -1 from the Catch below, the same value the inner overload
                ' returns on its own failure.
                sqlConn.Open()
                Return UpdateDriverPhoneAddrByDriverName(sqlConn, driverName, phone, addr, other)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDriverPhoneAddrByDriverName")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Updates every Driver row with this exact trimmed name; the count is 0 when none match. One
    ''' phone value is written to both DriverMobileTelephone and DriverPhone. CenterSN is untouched.
    ''' Trim turns Nothing into "", so these columns receive empty strings, never NULL.
    ''' </summary>
    Public Function UpdateDriverPhoneAddrByDriverName(ByVal sqlConn As SqlClient.SqlConnection, ByVal driverName As String, ByVal phone As String, ByVal addr As String, ByVal other As String) As Integer
        Try
            ' @Phone appears twice in the SQL but is added once; SQL Server uses the one value for
            ' both columns.
            Dim sqlstr As String = "UPDATE    Driver SET  DriverAddress =@DriverAddress, DriverMobileTelephone =@Phone, DriverPhone =@Phone,Other =@Other  where DriverName =@DriverName"
            Using cmd As New SqlClient.SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@DriverAddress", Trim(addr))
                cmd.Parameters.AddWithValue("@Phone", Trim(phone))
                cmd.Parameters.AddWithValue("@Other", Trim(other))
                cmd.Parameters.AddWithValue("@DriverName", Trim(driverName))
                ' Returns the number of rows the UPDATE changed as ExecuteNonQuery reports it, so
                ' 0 means no driver has this name.
                Return cmd.ExecuteNonQuery
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDriverPhoneAddrByDriverName")
        End Try
        Return -1

    End Function

    Public Function UpdateDriverPhoneAddrByOther(ByVal dbStr As String, ByVal driverName As String, ByVal phone As String, ByVal addr As String, ByVal otmKey As String) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                ' The caller's otmKey is passed as the match key; driverName is the new name to
                ' write.
                Return UpdateDriverPhoneAddrByOther(sqlConn, driverName, phone, addr, otmKey)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDriverPhoneAddrByOther")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Keyed on the Other column, not on the name, so this can also rename the driver. Every row
    ''' sharing that Other value is changed, and the same phone goes to both phone columns.
    ''' </summary>
    Public Function UpdateDriverPhoneAddrByOther(ByVal sqlConn As SqlClient.SqlConnection, ByVal driverName As String, ByVal phone As String, ByVal addr As String, ByVal otmKey As String) As Integer
        Try
            ' This mirrors the name-keyed update: there Other is written and the name matches,
            ' here the name is written and Other matches.
            Dim sqlstr As String = "UPDATE    Driver SET  DriverAddress =@DriverAddress, DriverMobileTelephone =@Phone, DriverPhone =@Phone,DriverName =@DriverName  where Other =@Other"
            Using cmd As New SqlClient.SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@DriverAddress", Trim(addr))
                cmd.Parameters.AddWithValue("@Phone", Trim(phone))
                cmd.Parameters.AddWithValue("@DriverName", Trim(driverName))
                ' Trim turns a Nothing key into "", which matches only rows whose Other is an
                ' empty string, not NULL.
                cmd.Parameters.AddWithValue("@Other", Trim(otmKey))
                ' A count greater than 1 means several drivers shared this Other value and all of
                ' them now carry the same name, address and phone.
                Return cmd.ExecuteNonQuery
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDriverPhoneAddrByOther")
        End Try
        Return -1
    End Function


#End Region 'End 更新司机联系方式
#End Region 'End 方法
End Class
