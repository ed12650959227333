' Reads vehicle position rows (the planetdata tables) from SQL Server into ClassSendMsg objects.
' It also produces an offline-vehicle report, summarises ACC state changes over a list in memory,
' and updates a vehicle's stored coordinates. Most queries come as a pair: the overload taking a
' connection string opens a connection, calls the overload taking an open SqlConnection, and
' disposes the connection afterwards. The inner overload builds the SQL, runs it through
' GetParameterizedReader, SqlGetReader or a stored procedure, and maps each row with
' GetPlanetDataFromReader, usually skipping rows that map to Nothing. Date ranges are cut by
' GetMonthStr into DateInMonth pieces, each read from the table GetTableName names for its start
' date, and the results are concatenated. Failures are logged through My.Application.Log and
' returned as Nothing (-1 for the update), and several methods also set the ByRef err to their SQL
' text or append the exception message to it.
Imports Microsoft.SqlServer.Types
Imports WindowsControlLibrary.Mapx
Imports Newtonsoft.Json
Imports System.Management
''' <summary>
''' Keeps no fields, so each call depends only on its arguments and the database; the overloads that
''' take a SqlConnection leave opening and closing it to the caller.
''' </summary>
Public Class ClassPlanetDataManager
    ''' <summary>
    ''' Opens a connection from dbstr for the overload below and disposes it when that call returns,
    ''' even though the Return sits inside the Using block. Nothing means the connection could not
    ''' be opened or the inner query failed.
    ''' </summary>
    Public Function GetAllVehiclesPlanetdataCountInByCentersn(ByVal dbstr As String, month As Integer, userName As String) As List(Of ClassSendMsg)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbstr)
                sqlConn.Open()
                Return GetAllVehiclesPlanetdataCountInByCentersn(sqlConn, month, userName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesPlanetdataCountInByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Counts, per vehicle, the rows of the month-numbered planetdata table that belong to vehicles
    ''' _Grouping ties to the center of the named user, joining UserInfo on CenterSN. A user with no
    ''' matching center yields an empty list. Any SQL error, such as no table existing for that
    ''' month number, yields Nothing.
    ''' </summary>
    Public Function GetAllVehiclesPlanetdataCountInByCentersn(ByVal sqlConn As SqlClient.SqlConnection, month As Integer, userName As String) As List(Of ClassSendMsg)
        Try
            Dim al As New List(Of ClassSendMsg)
            ' [Enum].GetName returns the member name, so month 3 gives planetdata03 and month 12
            ' gives planetdata12. The d2 format pads to two digits but never truncates, so 123
            ' gives planetdata123.
            Dim tableName As String = [Enum].GetName(GetType(EnumTableName), EnumTableName.planetdata) + month.ToString("d2")
            ' Only userName is a parameter, bound to @p0 by GetParameterizedReader; the table name
            ' is spliced in as text. Grouping by number, SIM and terminal gives one row per
            ' distinct combination of the three.
            Dim sqlStr As String = "SELECT    Vehicle.VehicleNO,vehicle.TerminalID, Vehicle.SimNO,COUNT(vehicle.vehicleno) as planetdataCount  FROM  " & tableName & " INNER JOIN  _Grouping ON " & tableName & ".VehicleSN = _Grouping.VehicleSN INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  UserInfo ON _Grouping.CenterSN = UserInfo.Centersn  WHERE     (UserInfo.UserName = @p0) group by vehicle.VehicleNO,vehicle.SimNO, vehicle.TerminalID "
            Dim tmp As New List(Of ClassSendMsg)
            Using sqlReader As SqlClient.SqlDataReader = GetParameterizedReader(sqlConn, sqlStr, userName)
                Do While sqlReader.Read
                    Dim s As New ClassSendMsg
                    ' The result reuses ClassSendMsg fields: SimNO lands in MySendInfoSeq and the
                    ' row count in VehicleSN, so VehicleSN in this list holds a count, not a
                    ' vehicle key.
                    s.Vno = sqlReader("VehicleNO")
                    s.MyTerminalID = sqlReader("TerminalID")
                    s.MySendInfoSeq = sqlReader("SimNO")
                    s.VehicleSN = CInt(sqlReader("planetdataCount"))
                    tmp.Add(s)
                Loop
            End Using
            ' Rows reach the returned list only after the reader has been fully read, so a failure
            ' while reading returns Nothing, never a partial list.
            al.AddRange(tmp)
            Return al
        Catch ex As Exception
            ' Logged at Critical level under the method name, then control falls through to Return
            ' Nothing.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesPlanetdataCountInByCentersn")
        End Try
        Return Nothing
    End Function
    '根据月份获取车辆条数
    ''' <summary>
    ''' 获取指定时间段的车辆
    ''' </summary>
    ''' <param name="dbstr"></param>     
    ''' <param name="st">开始</param>
    ''' <param name="et">结束</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllVehiclesPlanetdataInByCentersn(ByVal dbstr As String, st As Date, et As Date) As List(Of ClassSendMsg)
        ' Opens a connection for the overload below; Nothing means opening failed or the inner
        ' overload failed.
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbstr)
                sqlConn.Open()
                Return GetAllVehiclesPlanetdataInByCentersn(sqlConn, st, et)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesPlanetdataInByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取一个月内从started到ended的车辆
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <param name="st">开始时间</param>
    ''' <param name="et">结束时间</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllVehiclesPlanetdataInByCentersn(ByVal sqlConn As SqlClient.SqlConnection, st As Date, et As Date) As List(Of ClassSendMsg)
        ' Returns every grouped vehicle's rows between st and et, mapped with each row's own
        ' TerminalID and vehicle number but raw coordinates (isCorrect False). GetMonthStr cuts
        ' the range into DateInMonth pieces, and each piece is queried and appended in the order
        ' GetMonthStr produced them.
        Try

            Dim pdRange As New List(Of DateInMonth)

            ' GetMonthStr fills pdRange in place; if it adds nothing, the loop never runs and an
            ' empty list is returned.
            GetMonthStr(st, et, pdRange)

            Dim allList As New List(Of ClassSendMsg)

            For Each onePDRange In pdRange
                ' The table is chosen from the piece's StartDate alone, so each piece reads from
                ' exactly one table.
                Dim planetDataTableName As String = GetTableName(onePDRange.StartDate, EnumTableName.planetdata)
                ' Dates are written into the SQL as ISO 8601 text. The systemtime bounds are exclusive, so
                ' rows exactly at StartDate or EndDate are left out. There is no vehicle filter;
                ' every grouped vehicle is returned.
                Dim sqlStr As String = "SELECT " & planetDataTableName & ".*,  GroupInfo.GroupName,   Vehicle.TerminalID, Vehicle.VehicleNO  FROM  " & planetDataTableName & " INNER JOIN  _Grouping ON " & planetDataTableName & ".VehicleSN = _Grouping.VehicleSN INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID  where " & planetDataTableName & ".systemtime>'" & ToSqlDateText(onePDRange.StartDate) & "' and " & planetDataTableName & ".systemtime<'" & ToSqlDateText(onePDRange.EndDate) & "'"

                Dim tmp As New List(Of ClassSendMsg)
                ' The reader is disposed before the next piece's query runs on the same
                ' connection. This matters because a connection without multiple active result
                ' sets can serve only one open reader at a time.
                Using sqlReader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetAllVehiclesPlanetdataInByCentersn")
                    Do While sqlReader.Read
                        ' GetPlanetDataFromReader returns Nothing when a row cannot be mapped, for
                        ' example a DBNull in temp, altitude or voltage. Such rows are dropped
                        ' rather than failing the whole call.
                        Dim s As ClassSendMsg = GetPlanetDataFromReader(sqlReader, sqlReader("TerminalID"), True, False)
                        If Not s Is Nothing Then
                            tmp.Add(s)
                        End If
                    Loop
                End Using
                ' A failure in any piece jumps to the Catch, which discards the pieces already
                ' gathered and returns Nothing.
                allList.AddRange(tmp)
            Next
            Return allList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesPlanetdataInByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取符合距离的车辆的planetdatalist
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="lng"></param>
    ''' <param name="lat"></param>
    ''' <param name="distance"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNearbySMlist(ByVal dbStr As String, ByVal lng As Double, ByVal lat As Double, ByVal distance As Double) As List(Of ClassSendMsg)
        ' Opens a connection for the overload below; Nothing also comes back when the coordinate
        ' helper does not yield four points.
        Try
            Using conn As New SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return GetNearbySMlist(conn, lng, lat, distance)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetNearbySMlist")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds rows in the unsuffixed PlanetData table inside a rectangle derived from (lng, lat) and
    ''' distance. GetDegreeCoordinates supplies the corner points, and only elements 0 and 2 bound
    ''' the search.
    ''' </summary>
    Public Function GetNearbySMlist(ByVal sqlConn As SqlClient.SqlConnection, ByVal lng As Double, ByVal lat As Double, ByVal distance As Double) As List(Of ClassSendMsg)
        Try
            Dim EnvlopeList As MMapPoint() = GetDegreeCoordinates(lng, lat, distance, 4)
            ' Any other length skips the query and falls through to Return Nothing, which callers
            ' cannot tell apart from a database error.
            If EnvlopeList.Length = 4 Then
                ' Element 0 supplies the lower longitude bound and the upper latitude bound;
                ' element 2 supplies the upper longitude bound and the lower latitude bound. For
                ' example, element 0 = (116.0, 40.1) and element 2 = (116.2, 39.9) search
                ' longitudes 116.0–116.2 and latitudes 39.9–40.1; with the points ordered
                ' otherwise, the box would be empty.
                Dim LL_Longitude As MMapPoint = EnvlopeList(0)
                Dim UR_Longitude As MMapPoint = EnvlopeList(2)

                ' Bounds are exclusive and are written into the SQL in the invariant culture's
                ' number format. Only rows with IsNavigation = 1 in the unsuffixed PlanetData
                ' table are searched.
                Dim sqlstr As String = "SELECT     PlanetData.*, Vehicle.VehicleNO  FROM         PlanetData INNER JOIN  Vehicle ON PlanetData.VehicleSN = Vehicle.VehicleSN  where PlanetData.IsNavigation=1 and  planetdata.Longitude>" & LL_Longitude.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & " and planetdata.Longitude<" & UR_Longitude.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & " and planetdata.Latitude>" & UR_Longitude.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & " and planetdata.Latitude< " & LL_Longitude.Y.ToString(System.Globalization.CultureInfo.InvariantCulture)

                Dim vehicleSMList As New List(Of ClassSendMsg)
                Using sqlReader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetNearbySMlist")
                    Do While sqlReader.Read
                        ' The terminal ID is passed as an empty string because the query does not
                        ' select Vehicle.TerminalID. The vehicle number is read, since
                        ' isContainsVno is True and VehicleNO is selected.
                        Dim s As ClassSendMsg = GetPlanetDataFromReader(sqlReader, "", True, False)
                        If Not s Is Nothing Then
                            vehicleSMList.Add(s)
                        End If
                    Loop
                End Using
                Return vehicleSMList
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetNearbySMlist")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取acc发生变化的点
    ''' </summary>
    ''' <param name="smList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccChangeList(ByVal smList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)

        ' Compresses a track into the points where IsPowerOn changes, storing on each kept point
        ' how many seconds its state lasted in LastAccStateTime. The list is sorted in place by
        ' MyRecDate, and the kept objects are the caller's own, modified directly. Nothing stays
        ' Nothing, and a list of zero or one item comes back as the same list, unsorted and
        ' untouched.
        If smList Is Nothing Then
            Return Nothing
        ElseIf smList.Count <= 1 Then
            Return smList
        End If
        ' List.Sort is not stable, so points with equal MyRecDate may swap places, which can shift
        ' where a state change is detected.
        smList.Sort(Function(a, b) Date.Compare(a.MyRecDate, b.MyRecDate))

        If smList.Count > 0 Then
            Dim accChangeList As New List(Of ClassSendMsg)
            ' Example with on@0s, on@10s, off@20s, off@30s: i=1 matches last. At i=2 the state
            ' differs, so the first point gets 20 and off@20s becomes last. At i=3, the final
            ' index, off@20s gets 10. Result: two points, lasting 20 s and 10 s.
            Dim i As Integer = 1
            Dim last As ClassSendMsg = smList(0)
            Do While i < smList.Count
                '到最后一个时直接加入
                If i = smList.Count - 1 And i > 0 Then
                    last.LastAccStateTime = DateDiff(DateInterval.Second, last.MyRecDate, smList(i).MyRecDate)
                    accChangeList.Add(last)
                Else
                    If smList(i).IsPowerOn <> last.IsPowerOn Then
                        last.LastAccStateTime = DateDiff(DateInterval.Second, last.MyRecDate, smList(i).MyRecDate)
                        accChangeList.Add(last)
                        last = smList(i)
                    End If
                End If


                i = i + 1
            Loop
            Return accChangeList
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取离线车辆
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOfflineVehicleReportByCentersn(ByVal csn As Integer, ByVal dbStr As String) As List(Of ClassVehicleInfo)
        ' Opens a connection for the overload below; csn passes straight through.
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetOfflineVehicleReportByCentersn(csn, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOfflineVehicleReportByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取目前离线车辆信息
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOfflineVehicleReportByCentersn(ByVal csn As Integer, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassVehicleInfo)
        ' Runs the stored procedure GetOfflineVehicleReportByCentersn with @centersn and maps each
        ' row through ClassVehicleInfoManager.GetVehicleInfoFromReader, skipping rows it returns
        ' Nothing for. No filtering happens here; the row selection is the procedure's.
        Try
            Using sqlComm As New SqlClient.SqlCommand("GetOfflineVehicleReportByCentersn", sqlConn)
                With sqlComm
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@centersn", csn)
                    Using Sqlr = .ExecuteReader
                        Dim vehicleInfoList As New List(Of ClassVehicleInfo)
                        Do While Sqlr.Read
                            Dim vio As ClassVehicleInfo = ClassVehicleInfoManager.GetVehicleInfoFromReader(Sqlr, False)
                            If Not vio Is Nothing Then
                                vehicleInfoList.Add(vio)
                            End If
                        Loop
                        Return vehicleInfoList
                    End Using
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOfflineVehicleReportByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取上线车辆
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOnlineVehicleReportByCentersn(ByVal csn As Integer, ByVal dbStr As String) As List(Of ClassSendMsg)
        ' Exceptions here and in the overload below are logged under the source name
        ' GetOnlineVehicleListByCentersn, not the method name, so search the log by that name.
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetOnlineVehicleReportByCentersn(csn, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOnlineVehicleListByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取目前上线车辆信息
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOnlineVehicleReportByCentersn(ByVal csn As Integer, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassSendMsg)
        ' Maps each row of the procedure GetOnlineVehicleReportByCentersn as planetdata with
        ' isContainsVno False, then fills MyTerminalID and Vno from the terminalID and vehicleNo
        ' columns. Those columns must be in the procedure's result, or the read throws and the
        ' whole call returns Nothing.
        Try
            Using sqlComm As New SqlClient.SqlCommand("GetOnlineVehicleReportByCentersn", sqlConn)
                With sqlComm
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@centersn", csn)
                    Using Sqlr = .ExecuteReader
                        Dim vehicleInfoList As New List(Of ClassSendMsg)
                        Do While Sqlr.Read
                            Dim vio As ClassSendMsg = GetPlanetDataFromReader(Sqlr, "", False, False)
                            If Not vio Is Nothing Then
                                With vio
                                    .MyTerminalID = Sqlr("terminalID")
                                    .Vno = Sqlr("vehicleNo")
                                End With
                                vehicleInfoList.Add(vio)
                            End If
                        Loop
                        Return vehicleInfoList
                    End Using
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOnlineVehicleListByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取全部最近值
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="startDate"></param>
    ''' <param name="endDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPlanetDataByVehicleSn(ByVal vsn As Integer, ByVal dbStr As String, ByVal startDate As Date, ByVal endDate As Date, ByRef err As String, downZero As Boolean, isReal As Boolean, isContainsInvalid As Boolean) As List(Of ClassSendMsg)
        ' Opens a connection for the overload below. err is ByRef and is only appended to here, so
        ' a caller wanting just this call's message should clear it first.
        Try
            Using conn As New SqlClient.SqlConnection(dbStr)
                conn.Open()

                Return GetPlanetDataByVehicleSn(vsn, conn, startDate, endDate, err, downZero, isReal, isContainsInvalid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPlanetDataByVehicleSn")
            err = err & ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取一段时间的planetdata
    ''' </summary>
    ''' <param name="vsn"></param>
    ''' <param name="myConn"></param>
    ''' <param name="startDate"></param>
    ''' <param name="endDate"></param>
    ''' <param name="err"></param>
    ''' <param name="downZero"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPlanetDataByVehicleSn(ByVal vsn As Integer, ByVal myConn As SqlClient.SqlConnection, ByVal startDate As Date, ByVal endDate As Date, ByRef err As String, downZero As Boolean, isReal As Boolean, isContainsInvalid As Boolean) As List(Of ClassSendMsg)
        ' Concatenates each DateInMonth piece's rows in piece order. Each piece is sorted by
        ' systemtime ascending, so the whole list is chronological as long as GetMonthStr returns
        ' pieces in time order.
        Try
            Dim pdRange As New List(Of DateInMonth)

            GetMonthStr(startDate, endDate, pdRange)

            Dim allList As New List(Of ClassSendMsg)

            For Each onePDRange In pdRange
                Dim lst As List(Of ClassSendMsg) = GetPlanetDataByVehicleSn(vsn, myConn, onePDRange, downZero, isReal, isContainsInvalid)
                ' A piece whose query fails has already been logged and returns Nothing; it is
                ' skipped so the other pieces still come back.
                If lst IsNot Nothing Then
                    allList.AddRange(lst)
                End If
            Next
            Return allList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPlanetDataByVehicleSn")
            err = err & ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads one vehicle's rows from the table for dm.StartDate, strictly between dm.StartDate and
    ''' dm.EndDate. By default rows with speed 0 are excluded; downZero True keeps them.
    ''' isContainsInvalid False adds IsNavigation &lt;&gt; 0, and isCorrect selects the Big
    ''' coordinates in GetPlanetDataFromReader.
    ''' </summary>
    Public Function GetPlanetDataByVehicleSn(ByVal vsn As Integer, ByVal dbConn As SqlClient.SqlConnection, ByVal dm As DateInMonth, downZero As Boolean, isCorrect As Boolean, isContainsInvalid As Boolean) As List(Of ClassSendMsg)
        Try
            Dim planetDataTableName As String = GetTableName(dm.StartDate, EnumTableName.planetdata)
            ' With vsn 57 and downZero and isContainsInvalid both False, the finished statement
            ' ends: WHERE (t.VehicleSN = 57) and t.systemtime> '…' and t.systemtime<'…' and
            ' t.speed<>0 and t.IsNavigation <> 0 order by systemtime asc.
            Dim sqlStr As String = "SELECT " & planetDataTableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & planetDataTableName & " INNER JOIN  Vehicle ON " & planetDataTableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (" & planetDataTableName & ".VehicleSN = " & vsn & ") and " & planetDataTableName & ".systemtime> '" & ToSqlDateText(dm.StartDate) & "' and " & planetDataTableName & ".systemtime<'" & ToSqlDateText(dm.EndDate) & "' and " & planetDataTableName & ".speed<>0 "
            If downZero Then
                ' This is the same statement without the speed condition, so any change to the
                ' joins or selected columns has to be made in both strings.
                sqlStr = "SELECT " & planetDataTableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & planetDataTableName & " INNER JOIN  Vehicle ON " & planetDataTableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (" & planetDataTableName & ".VehicleSN = " & vsn & ") and " & planetDataTableName & ".systemtime> '" & ToSqlDateText(dm.StartDate) & "' and " & planetDataTableName & ".systemtime<'" & ToSqlDateText(dm.EndDate) & "'  "

            End If
            If Not isContainsInvalid Then
                sqlStr = sqlStr & " and " & planetDataTableName & ".IsNavigation <> 0 "
            End If
            ' The order clause must be appended after every condition, including the IsNavigation
            ' one above.
            sqlStr = sqlStr & " order by systemtime asc  "
            Dim lst As New List(Of ClassSendMsg)
            Dim sm As ClassSendMsg
            Using sqlreader As SqlClient.SqlDataReader = SqlGetReader(dbConn, sqlStr, "GetPlanetDataByVehiclesn")
                Do While sqlreader.Read
                    sm = GetPlanetDataFromReader(sqlreader, sqlreader("TerminalID"), True, isCorrect)
                    If Not sm Is Nothing Then
                        lst.Add(sm)
                    End If
                Loop
            End Using
            Return lst
        Catch ex As Exception
            ' The log source name ends in 1, so a single piece's failure can be told apart from
            ' entries written by the outer overloads.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPlanetDataByVehiclesn1")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取全部最近值---按终端查询 返回结果中包含planet表的所有字段
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <param name="sqlConn"></param>
    ''' <param name="err"></param>
    ''' <param name="isCorrect"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLastValidPlanetDataByTerminalid(ByVal tid As String, ByVal sqlConn As SqlClient.SqlConnection, ByRef err As String, ByVal isCorrect As Boolean) As ClassSendMsg
        ' Looks back from now through the tables GetTableName gives for now and for one, two and
        ' three months earlier, returning the first valid fix found. A terminal with no fix in
        ' those four tables gets Nothing.
        Try

            Dim tableName As String = GetTableName(Now, EnumTableName.planetdata)
            Dim tnow As Date = Now
            For i = 0 To 3
                ' Each inner call replaces err with its own SQL, so after a full miss err holds
                ' the statement for the oldest table tried. DateAdd clamps the day, so on 31
                ' March, i = 1 gives the last day of February.
                Dim s As ClassSendMsg = GetLastValidPlanetDataByTerminalid(DateAdd(DateInterval.Month, -i, tnow), tid, sqlConn, err, isCorrect)
                If Not s Is Nothing Then
                    Return s
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastValidPlanetDataByTerminalid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the newest row for the terminal whose IsNavigation is 1 or 2. Any exception,
    ''' including one raised because the named table does not exist, is logged and turned into
    ''' Nothing, which lets the caller move on to the previous table.
    ''' </summary>
    Private Function GetLastValidPlanetDataByTerminalid(d As Date, ByVal tid As String, ByVal sqlConn As SqlClient.SqlConnection, ByRef err As String, ByVal isCorrect As Boolean) As ClassSendMsg
        Try

            Dim tableName As String = GetTableName(d, EnumTableName.planetdata)
            Dim sqlStr As String = "SELECT  top 1 " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE   Vehicle.TerminalID = @p0 and (" & tableName & ".IsNavigation=1 or " & tableName & ".IsNavigation=2) order by " & tableName & ".systemtime desc "

            ' err is set to the SQL text before running, so callers receive the query rather than
            ' an error message.
            err = sqlStr
            Using sqlreader As SqlClient.SqlDataReader = GetParameterizedReader(sqlConn, sqlStr, tid)
                Do While sqlreader.Read
                    Dim sm As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("TerminalID"), True, isCorrect)
                    If Not sm Is Nothing Then
                        Return sm
                    End If
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastValidPlanetDataByTerminalid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for the overload below; isContainsSimNo defaults to False.
    ''' </summary>
    Public Function GetLastPlanetdataByTidLike(ByVal dbStr As String, ByVal tidLen As Integer, tidLike As String, Optional ByVal isContainsSimNo As Boolean = False) As List(Of ClassSendMsg)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetLastPlanetdataByTidLike(myConn, tidLen, tidLike, isContainsSimNo)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetdataByTidLike")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns rows from the unsuffixed PlanetData table for terminals whose ID has exactly tidLen
    ''' characters and matches the LIKE pattern tidLike. The caller supplies the wildcards: tidLen 6
    ''' with AB% matches AB1234 but neither AB12 nor XAB123. VehicleNO is not selected, hence
    ''' isContainsVno False; with isContainsSimNo the simno column is copied.
    ''' </summary>
    Public Function GetLastPlanetdataByTidLike(ByVal sqlConn As SqlClient.SqlConnection, ByVal tidLen As Integer, tidLike As String, Optional ByVal isContainsSimNo As Boolean = False) As List(Of ClassSendMsg)
        Try

            Dim sqlStr As String = "SELECT     Vehicle.TerminalID,vehicle.simno, planetdata.*  FROM         Vehicle INNER JOIN  PlanetData ON Vehicle.VehicleSN = PlanetData.VehicleSN  WHERE     (LEN(Vehicle.TerminalID) = " & tidLen & ") AND (Vehicle.TerminalID LIKE @p0) "


            Dim s As New List(Of ClassSendMsg)
            Using sqlreader As SqlClient.SqlDataReader = GetParameterizedReader(sqlConn, sqlStr, tidLike)
                Do While sqlreader.Read
                    Dim sm As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("TerminalID"), False, False, isContainsSimNo)
                    If Not sm Is Nothing Then
                        s.Add(sm)
                    End If
                Loop
                ' Returning inside Using disposes the reader first; an empty list means no
                ' terminal matched.
                Return s
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetdataByTidLike")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for the four-table lookback overload above; only a failure to open
    ''' appends to err, since the inner overloads only log.
    ''' </summary>
    Public Function GetLastValidPlanetDataByTerminalid(ByVal tid As String, ByVal dbStr As String, ByRef err As String, ByVal isCorrect As Boolean) As ClassSendMsg
        Try
            Using conn As New SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return GetLastValidPlanetDataByTerminalid(tid, conn, err, isCorrect)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastValidPlanetDataByTerminalid")
            err = err & ex.Message
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns up to lastTopNum rows for the terminal strictly before baseTime, newest first, from
    ''' the single table GetTableName gives for baseTime. Older tables are not reached, so fewer
    ''' rows may come back. isHasSpeed keeps only rows faster than 10, and lastTopNum 0 yields an
    ''' empty list.
    ''' </summary>
    Public Function GetLastTopPlanetDataByTerminalid(ByVal tid As String, ByVal sqlConn As SqlClient.SqlConnection, ByRef err As String, ByVal isCorrect As Boolean, lastTopNum As Integer, baseTime As Date, isHasSpeed As Boolean) As List(Of ClassSendMsg)
        Try

            Dim tableName As String = GetTableName(baseTime, EnumTableName.planetdata)
            ' lastTopNum and baseTime are written into the text and only tid is a parameter.
            ' baseTime is excluded here (<), while GetLastPlanetDataByTerminalid with a baseTime
            ' includes it (<=).
            Dim sqlStr As String = "SELECT  top " & lastTopNum & "  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = @p0) and SystemTime <'" & ToSqlDateText(baseTime) & "' order by systemtime desc "
            If isHasSpeed Then
                sqlStr = "SELECT  top " & lastTopNum & "  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = @p0) and SystemTime <'" & ToSqlDateText(baseTime) & "' and " & tableName & ".speed >10 order by systemtime desc "
            End If
            err = sqlStr
            Using sqlreader As SqlClient.SqlDataReader = GetParameterizedReader(sqlConn, sqlStr, tid)
                Dim topList As New List(Of ClassSendMsg)
                Do While sqlreader.Read
                    Dim sm As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("TerminalID"), True, isCorrect)
                    If Not sm Is Nothing Then
                        topList.Add(sm)
                    End If
                Loop
                Return topList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastTopPlanetDataByTerminalid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for the forward-looking overload below.
    ''' </summary>
    Public Function GetTopPlanetDataByTerminalid(ByVal tid As String, ByVal dbStr As String, ByRef err As String, ByVal isCorrect As Boolean, TopNum As Integer, baseTime As Date, ByVal hasSpeed As Boolean) As List(Of ClassSendMsg)
        Try
            Using conn As New SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return GetTopPlanetDataByTerminalid(tid, conn, err, isCorrect, TopNum, baseTime, hasSpeed)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTopPlanetDataByTerminalid")
            err = err & ex.Message
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Forward counterpart of GetLastTopPlanetDataByTerminalid: up to TopNum rows strictly after
    ''' baseTime, oldest first, from baseTime's table only, with isHasSpeed adding speed &gt; 10. A
    ''' row exactly at baseTime is returned by neither method.
    ''' </summary>
    Public Function GetTopPlanetDataByTerminalid(ByVal tid As String, ByVal sqlConn As SqlClient.SqlConnection, ByRef err As String, ByVal isCorrect As Boolean, TopNum As Integer, baseTime As Date, ByVal isHasSpeed As Boolean) As List(Of ClassSendMsg)
        Try


            Dim tableName As String = GetTableName(baseTime, EnumTableName.planetdata)
            Dim sqlStr As String = "SELECT  top " & TopNum & "  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = @p0) and SystemTime >'" & ToSqlDateText(baseTime) & "' order by systemtime asc "
            If isHasSpeed Then

                sqlStr = "SELECT  top " & TopNum & "  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = @p0) and SystemTime >'" & ToSqlDateText(baseTime) & "' and " & tableName & ".speed >10 order by systemtime asc "
            End If
            err = sqlStr
            Using sqlreader As SqlClient.SqlDataReader = GetParameterizedReader(sqlConn, sqlStr, tid)
                Dim topList As New List(Of ClassSendMsg)
                Do While sqlreader.Read
                    Dim sm As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("TerminalID"), True, isCorrect)
                    If Not sm Is Nothing Then
                        topList.Add(sm)
                    End If
                Loop
                Return topList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTopPlanetDataByTerminalid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for the baseTime overload below.
    ''' </summary>
    Public Function GetLastPlanetDataByTerminalid(ByVal tid As String, ByVal dbStr As String, ByRef err As String, ByVal isCorrect As Boolean, baseTime As Date, hasSpeed As Boolean) As ClassSendMsg
        Try
            Using conn As New SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return GetLastPlanetDataByTerminalid(tid, conn, err, isCorrect, baseTime, hasSpeed)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByTerminalid")
            err = err & ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the single newest row at or before baseTime from baseTime's table; with isHasSpeed,
    ''' only rows faster than 10 qualify.
    ''' </summary>
    Public Function GetLastPlanetDataByTerminalid(ByVal tid As String, ByVal sqlConn As SqlClient.SqlConnection, ByRef err As String, ByVal isCorrect As Boolean, baseTime As Date, isHasSpeed As Boolean) As ClassSendMsg
        Try

            Dim tableName As String = GetTableName(baseTime, EnumTableName.planetdata)
            Dim sqlStr As String = "SELECT  top 1 " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = @p0) and SystemTime <='" & ToSqlDateText(baseTime) & "' order by systemtime desc "
            If isHasSpeed Then
                sqlStr = "SELECT  top 1  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = @p0) and SystemTime <='" & ToSqlDateText(baseTime) & "' and " & tableName & ".speed >10 order by systemtime desc "

            End If
            err = sqlStr
            Using sqlreader As SqlClient.SqlDataReader = GetParameterizedReader(sqlConn, sqlStr, tid)
                Do While sqlreader.Read
                    ' The first row's mapping is returned as is, so a row that fails to map gives
                    ' Nothing; with top 1 there is no further row to try.
                    Return GetPlanetDataFromReader(sqlreader, sqlreader("TerminalID"), True, isCorrect)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByTerminalid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for the backward-looking overload above.
    ''' </summary>
    Public Function GetLastTopPlanetDataByTerminalid(ByVal tid As String, ByVal dbStr As String, ByRef err As String, ByVal isCorrect As Boolean, lastTopNum As Integer, baseTime As Date, hasSpeed As Boolean) As List(Of ClassSendMsg)
        Try
            Using conn As New SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return GetLastTopPlanetDataByTerminalid(tid, conn, err, isCorrect, lastTopNum, baseTime, hasSpeed)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastTopPlanetDataByTerminalid")
            err = err & ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Searches the unsuffixed planetdata table for any terminal whose ID contains tid anywhere and
    ''' returns the newest row that maps. tid 12 matches 120 and 3125 alike, and among several
    ''' matching vehicles the newest row of any of them wins. A Nothing tid becomes an empty string
    ''' in GetParameterizedReader, which matches every terminal.
    ''' </summary>
    Public Function GetLastPlanetDataByTerminalid(ByVal tid As String, ByVal sqlConn As SqlClient.SqlConnection, ByRef err As String, ByVal isCorrect As Boolean) As ClassSendMsg
        Try
            Dim sqlStr As String = "SELECT   planetdata.*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  planetdata INNER JOIN  Vehicle ON planetdata.VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID like '%' + @p0 + '%') order by systemtime desc "
            err = sqlStr
            Using sqlreader As SqlClient.SqlDataReader = GetParameterizedReader(sqlConn, sqlStr, tid)
                Do While sqlreader.Read
                    Dim sm As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("TerminalID"), True, isCorrect)
                    If Not sm Is Nothing Then
                        Return sm
                    End If
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByTerminalid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the substring-matching overload above.
    ''' </summary>
    Public Function GetLastPlanetDataByTerminalid(ByVal tid As String, ByVal dbStr As String, ByRef err As String, ByVal isCorrect As Boolean) As ClassSendMsg
        Try
            Using conn As New SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return GetLastPlanetDataByTerminalid(tid, conn, err, isCorrect)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByTerminalid")
            err = err & ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for the overload below; err gains ex.Message here only if opening fails.
    ''' </summary>
    Public Function GetLastPlanetDataByVehicleNo(ByVal vno As String, ByVal dbStr As String, ByRef err As String, ByVal isCorrect As Boolean) As ClassSendMsg
        Try
            Using conn As New SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return GetLastPlanetDataByVehicleNo(vno, conn, err, isCorrect)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleNo")
            err = err & ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Exact match on Vehicle.VehicleNO in the unsuffixed planetdata table, newest mappable row
    ''' first. On success err holds the SQL text; on failure it holds the SQL followed by
    ''' ex.Message.
    ''' </summary>
    Public Function GetLastPlanetDataByVehicleNo(ByVal vno As String, ByVal sqlConn As SqlClient.SqlConnection, ByRef err As String, ByVal isCorrect As Boolean) As ClassSendMsg
        Try
            Dim sqlStr As String = "SELECT   planetdata.*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  planetdata INNER JOIN  Vehicle ON planetdata.VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.VehicleNO = @p0) order by systemtime desc "
            err = sqlStr
            Using sqlreader As SqlClient.SqlDataReader = GetParameterizedReader(sqlConn, sqlStr, vno)
                Do While sqlreader.Read
                    Dim sm As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("TerminalID"), True, isCorrect)
                    If Not sm Is Nothing Then
                        Return sm
                    End If
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleNo")
            err = err & ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Turns a comma list of vehicle serial numbers into an OR of parameters and returns every
    ''' matching planetdata row, newest first. RemoveEmptyEntries drops empty entries, but the
    ''' entries are not trimmed here.
    ''' </summary>
    Public Function GetLastPlanetDataByVehicleSnList(ByVal vsnList As String, ByVal sqlConn As SqlClient.SqlConnection, ByRef err As String, ByVal isCorrect As Boolean) As List(Of ClassSendMsg)
        Try

            Dim sArr As String() = vsnList.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim vsnCondition As String = String.Empty
            Dim vsnValues As New List(Of Object)
            For Each vsnTemp As String In sArr
                ' Example: 5,,8 splits to 5 and 8 and builds planetdata.VehicleSN = @p0 or
                ' planetdata.VehicleSN = @p1 or , with @p0 = 5 and @p1 = 8 sent as strings in
                ' placeholder order.
                vsnCondition = vsnCondition & "planetdata.VehicleSN = @p" & vsnValues.Count & " or "
                vsnValues.Add(vsnTemp)
            Next
            ' Mid takes the last three characters, and a trailing or is cut so the WHERE clause
            ' ends cleanly. With no entries the condition is empty, the start position computes to
            ' -2, Mid throws, and the method returns Nothing.
            Dim flag As String = Mid(vsnCondition, vsnCondition.Length - 3 + 1, 3)
            If flag = "or " Then
                vsnCondition = Mid(vsnCondition, 1, vsnCondition.Length - 3)
            End If
            Dim sqlStr As String = "SELECT   planetdata.*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  planetdata INNER JOIN  Vehicle ON planetdata.VehicleSN = Vehicle.VehicleSN WHERE    " & vsnCondition
            ' err captures the statement before the order clause is appended.
            err = sqlStr
            sqlStr = sqlStr & " order by systemtime desc "
            Dim s As New List(Of ClassSendMsg)
            ' ToArray passes the values as the ParamArray, so value i binds to @pi.
            Using sqlreader As SqlClient.SqlDataReader = GetParameterizedReader(sqlConn, sqlStr, vsnValues.ToArray)
                Do While sqlreader.Read
                    Dim sm As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("TerminalID"), True, isCorrect)
                    If Not sm Is Nothing Then
                        s.Add(sm)
                    End If
                Loop
            End Using
            Return s
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleSnList")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Opens a connection for the overload above; inner failures are logged there without touching
    ''' err.
    ''' </summary>
    Public Function GetLastPlanetDataByVehicleSnList(ByVal vsnList As String, ByVal dbStr As String, ByRef err As String, ByVal isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Using conn As New SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return GetLastPlanetDataByVehicleSnList(vsnList, conn, err, isCorrect)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleSnList")
            err = err & ex.Message
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same OR-of-parameters pattern keyed on Vehicle.VehicleNo, but each entry is trimmed, so A1,
    ''' B2 matches A1 and B2. The connection is opened only after the SQL is built, so an empty list
    ''' makes Mid throw before the database is touched.
    ''' </summary>
    Public Function GetLastPlanetDataByVnoList(ByVal vnoList As String, ByVal dbStr As String, ByRef err As String, ByVal isCorrect As Boolean) As List(Of ClassSendMsg)
        Try

            Dim sArr As String() = vnoList.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim vnoCondition As String = String.Empty
            Dim vnoValues As New List(Of Object)
            For Each vnoTemp As String In sArr
                vnoCondition = vnoCondition & "Vehicle.VehicleNo = @p" & vnoValues.Count & " or "
                vnoValues.Add(Trim(vnoTemp))
            Next
            Dim flag As String = Mid(vnoCondition, vnoCondition.Length - 3 + 1, 3)
            If flag = "or " Then
                vnoCondition = Mid(vnoCondition, 1, vnoCondition.Length - 3)
            End If
            Dim sqlStr As String = "SELECT   planetdata.*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  planetdata INNER JOIN  Vehicle ON planetdata.VehicleSN = Vehicle.VehicleSN WHERE    " & vnoCondition
            err = sqlStr
            sqlStr = sqlStr & " order by systemtime desc "
            Dim s As New List(Of ClassSendMsg)
            Using newConn As New SqlClient.SqlConnection(dbStr)
                newConn.Open()
                Using sqlreader As SqlClient.SqlDataReader = GetParameterizedReader(newConn, sqlStr, vnoValues.ToArray)
                    Do While sqlreader.Read
                        Dim sm As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("TerminalID"), True, isCorrect)
                        If Not sm Is Nothing Then
                            s.Add(sm)
                        End If
                    Loop
                End Using

            End Using
            Return s
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVnoList")
            err = err & ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取车辆最后的planetdata
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <param name="vsn">车辆编号</param>
    ''' <param name="recDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLastPlanetDataByVehicleSn(ByVal vsn As Integer, ByVal sqlConn As SqlClient.SqlConnection, ByVal recDate As Date, ByRef err As String, ByVal isCorrect As Boolean) As ClassSendMsg
        ' Returns the newest mappable row for vehicle vsn from the unsuffixed planetdata table.
        ' vsn is an Integer written into the text, and err is set to that text.
        Try
            Dim sqlStr As String = "SELECT   planetdata.*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  planetdata INNER JOIN  Vehicle ON planetdata.VehicleSN = Vehicle.VehicleSN WHERE     (planetdata.VehicleSN = " & vsn & ") order by systemtime desc "
            err = sqlStr
            Using sqlreader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetLastPlanetDataByVehicleSn")
                Do While sqlreader.Read
                    Dim sm As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("TerminalID"), True, isCorrect)
                    If Not sm Is Nothing Then
                        Return sm
                    End If
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleSN")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取车辆最后的planetdata
    ''' </summary>
    ''' <param name="vsn">车辆编号</param>
    ''' <param name="recDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLastPlanetDataByVehicleSn(ByVal vsn As Integer, ByVal dbStr As String, ByVal recDate As Date, ByRef err As String, ByVal isCorrect As Boolean) As ClassSendMsg
        ' err gets ex.Message appended only when the connection fails to open; inner failures are
        ' logged without touching err.
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetLastPlanetDataByVehicleSn(vsn, myConn, recDate, err, isCorrect)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleSN")
            err = err & ex.Message
        End Try
        Return Nothing
    End Function
    '获取车辆的最后信息
    Public Function GetLastPlanetDataByUsernameWithVno(ByVal userName As String, ByVal dbStr As String, ByRef err As String, ByVal isCorrect As Boolean) As List(Of ClassSendMsg)
        ' Calls the stored procedure GetLastPlanetDataWithVNOByUsername with @userName on its own
        ' connection. err is reset first, so it is empty on success and holds only this call's
        ' message on failure. terminalid and vehicleno must be in the result, since both are read
        ' for every row.
        Try
            Dim sl As New List(Of ClassSendMsg)
            err = ""
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Using sqlComm As New SqlClient.SqlCommand("GetLastPlanetDataWithVNOByUsername", sqlConn)
                    With sqlComm
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.AddWithValue("@userName", userName)

                        Using sqlreader = .ExecuteReader

                            Do While sqlreader.Read
                                Dim ci As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("terminalid"), True, isCorrect)
                                If Not ci Is Nothing Then
                                    sl.Add(ci)
                                End If

                            Loop

                        End Using
                    End With
                End Using
            End Using
            Return sl
        Catch ex As Exception
            err = err & ex.Message
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByUsernameWithVno")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for the overload below; -1 here also covers a connection that could not
    ''' be opened.
    ''' </summary>
    Public Function UpdateLastPlanetdataByVsn(dbStr As String, lng As Double, lat As Double, vsn As Integer) As Integer

        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return UpdateLastPlanetdataByVsn(sqlconn, lng, lat, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateLastPlanetdataByVsn")

        End Try

        Return -1
    End Function
    ''' <summary>
    ''' A NaN or infinite coordinate formats as NaN or Infinity, which the SQL text cannot accept,
    ''' so the call ends in -1.
    ''' </summary>
    Public Function UpdateLastPlanetdataByVsn(sqlConn As SqlClient.SqlConnection, lng As Double, lat As Double, vsn As Integer) As Integer

        Try
            ' Sets the raw and the Big coordinates to the same values on every planetdata row of
            ' the vehicle, so isCorrect makes no difference to later reads of it. The numbers go
            ' into the SQL in the invariant culture's format.
            Dim sqlstr As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "update planetdata set Longitude={0},Latitude={1},BigLatitude={1},BigLongitude={0} where vehiclesn={2}", lng, lat, vsn)
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateLastPlanetdataByVsn")
        End Try

        ' -1 means the update threw; the exception is logged.
        Return -1
    End Function
    '根据分公司查询车辆最后信息
    Public Function GetLastPlanetDataByCentersnWithVnoNoVsn(ByVal csn As Integer, ByVal dbStr As String, ByRef err As String, ByVal isCorrect As Boolean) As List(Of ClassSendMsg)
        ' Runs GetLastPlanetDataWithVNO for center csn on its own connection and takes each row's
        ' terminalid column as the terminal ID. err is reset to empty first.
        Try
            Dim sl As New List(Of ClassSendMsg)
            err = ""
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Using sqlComm As New SqlClient.SqlCommand("GetLastPlanetDataWithVNO", sqlConn)
                    With sqlComm
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.AddWithValue("@csn", csn)

                        Using sqlreader = .ExecuteReader

                            Do While sqlreader.Read
                                Dim ci As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("terminalid"), True, isCorrect)
                                If Not ci Is Nothing Then
                                    sl.Add(ci)
                                End If

                            Loop

                        End Using
                    End With
                End Using
            End Using
            Return sl
        Catch ex As Exception
            err = err & ex.Message
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByCentersnWithVnoNoVsn")
        End Try

        Return Nothing
    End Function

    '根据分公司查询车辆最后信息
    Public Function GetLastPlanetDataByCentersnWithVno(ByVal csn As Integer, ByVal dbStr As String, ByRef err As String, ByVal isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Using conn As New SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return GetLastPlanetDataByCentersnWithVno(csn, conn, err, isCorrect)
            End Using


        Catch ex As Exception
            err = err & ex.Message
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByCentersnWithVno")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the same procedure on the caller's connection but passes the vehiclesn column as tid,
    ''' so MyTerminalID here holds the vehicle serial number as text. For callers reading
    ''' MyTerminalID, this method and GetLastPlanetDataByCentersnWithVnoNoVsn are not
    ''' interchangeable.
    ''' </summary>
    Public Function GetLastPlanetDataByCentersnWithVno(ByVal csn As Integer, myConn As SqlClient.SqlConnection, ByRef err As String, ByVal isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Dim sl As New List(Of ClassSendMsg)
            err = ""
            Using sqlComm As New SqlClient.SqlCommand("GetLastPlanetDataWithVNO", myConn)
                With sqlComm
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@csn", csn)

                    Using sqlreader = .ExecuteReader

                        Do While sqlreader.Read
                            Dim ci As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("vehiclesn"), True, isCorrect)
                            If Not ci Is Nothing Then
                                sl.Add(ci)
                            End If

                        Loop

                    End Using
                End With
            End Using
            Return sl
        Catch ex As Exception
            err = err & ex.Message
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByCentersnWithVno")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Runs GetLastPlanetData for center csn with isContainsVno False, so Vno stays unset. As in
    ''' the WithVno variant, the vehiclesn value goes into MyTerminalID. Errors are logged under
    ''' GetLastPlanetDataByVehicleSN.
    ''' </summary>
    Public Function GetLastPlanetDataByCentersn(ByVal csn As Integer, myConn As SqlClient.SqlConnection, ByRef err As String, ByVal isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Dim sl As New List(Of ClassSendMsg)
            err = ""
            Using sqlComm As New SqlClient.SqlCommand("GetLastPlanetData", myConn)
                With sqlComm
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@csn", csn)

                    Using sqlreader = .ExecuteReader

                        Do While sqlreader.Read
                            Dim ci As ClassSendMsg = GetPlanetDataFromReader(sqlreader, sqlreader("vehiclesn"), False, isCorrect)
                            If Not ci Is Nothing Then
                                sl.Add(ci)
                            End If

                        Loop

                    End Using
                End With
            End Using
            Return sl
        Catch ex As Exception
            err = err & ex.Message
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleSN")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for the overload above; err is cleared here and again inside it.
    ''' </summary>
    Public Function GetLastPlanetDataByCentersn(ByVal csn As Integer, ByVal dbStr As String, ByRef err As String, ByVal isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Dim sl As New List(Of ClassSendMsg)
            err = ""
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()

                Return GetLastPlanetDataByCentersn(csn, myConn, err, isCorrect)


            End Using
        Catch ex As Exception
            err = err & ex.Message
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleSN")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 获取实时信息
    ''' </summary>
    ''' <param name="r"></param>
    ''' <param name="tid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPlanetDataFromReader(ByVal r As SqlClient.SqlDataReader, ByVal tid As String, ByVal isContainsVno As Boolean, ByVal isCorrect As Boolean, Optional ByVal isContainsSimNo As Boolean = False) As ClassSendMsg
        ' Maps one planetdata row to ClassSendMsg. Longitude, Latitude, poweron, LoadedOn, temp,
        ' altitude, voltage, IsNavigation, Direction, BigLongitude, BigLatitude and vehiclesn are
        ' read directly. A DBNull or missing column there throws to the outer Catch, which logs
        ' GetTrackData21 and returns Nothing for callers to drop. oil, mile, PlanetTime, Speed and
        ' areaname go through the is...DbNull helpers instead.
        Try
            Dim s As New ClassSendMsg
            With r
                ' Every mapped record gets AckInfo.RecIntervalPosition as its protocol number,
                ' whatever query produced it.
                s.MyProtocolNo = AckInfo.RecIntervalPosition
                s.MyTerminalID = tid
                s.MyRecLongtitude = .Item("Longitude")
                s.MyRecLatitude = .Item("Latitude")
                s.IsPowerOn = .Item("poweron")
                s.IsLoadOn = .Item("LoadedOn")
                s.Oil = isSingleDbNull(r, "oil")
                s.Distance = isSingleDbNull(r, "mile")
                s.temp = .Item("temp")
                s.altitude = .Item("altitude")
                s.voltage = .Item("voltage")
                s.IsValideGpsInfo = .Item("IsNavigation")
                s.MyRecDate = isDateDbNull(r, "PlanetTime")
                s.MyRecSpeed = isByteDbNull(r, "Speed")
                s.MyRecAngel = r.Item("Direction")
                ' The Big coordinates are scaled by 100000: a BigLongitude of 116.39123 becomes
                ' 11639123 in MyRecBytesTotal. These two fields hold the scaled Big values whether
                ' or not isCorrect is set.
                s.MyRecBytesTotal = .Item("BigLongitude") * 100000.0
                s.MyRecInterval = .Item("BigLatitude") * 100000.0
                '此时的myvsn保存的是planet表的vsn属性
                s.MyRemotePort = .Item("vehiclesn")

                s.Tag = isStrDbNullReturnEmpty(r, "areaname")
                ' areaname holds comma-separated values by position: six fixed fields, then three
                ' optional groups (pressure and weight, the three Acc values, and the four ps and
                ' four pd values). The whole text is also kept in Tag.
                Dim areastr As String = isStrDbNullReturnEmpty(r, "areaname")
                ' Text of five characters or fewer is not parsed, so 1,2,3 leaves every derived
                ' field at its default. 30,120,1,40,50,900 fills the six fixed fields and stops,
                ' because arr.Length 6 is not greater than istart 6.
                If areastr.Length > 5 Then
                    ' The inner Try keeps the record when the text is short. With only four
                    ' entries, arr(4) throws and is logged as GetTrackData215; fields set before
                    ' it keep their values and the rest keep their defaults. The same happens when
                    ' an optional group is cut off partway, since each group checks only its first
                    ' index.
                    Try
                        Dim arr As String() = areastr.Split(New Char() {","c})
                        Dim istart As Integer = 0
                        '0
                        s.LastAccStateTime = IsDBStrEmptyULong(arr(istart))
                        ' Values above 1000000 are replaced with 0. Non-numeric or negative text
                        ' has already become 0 in IsDBStrEmptyULong.
                        If s.LastAccStateTime > 1000000 Then
                            s.LastAccStateTime = 0
                        End If
                        istart = istart + 1
                        '1
                        s.CurAccStateTime = IsDBStrEmptyULong(arr(istart))
                        If s.CurAccStateTime > 1000000 Then
                            s.CurAccStateTime = 0
                        End If
                        istart = istart + 1
                        '2
                        s.LastLoadOnState = IsDBStrEmptyByte(arr(istart))
                        If s.LastLoadOnState > 1000000 Then
                            s.LastLoadOnState = EnumLoadOnState.反转
                        End If
                        istart = istart + 1
                        '3
                        s.LastLoadOnTime = IsDBStrEmptyULong(arr(istart))
                        If s.LastLoadOnTime > 1000000 Then
                            s.LastLoadOnTime = 0
                        End If
                        istart = istart + 1
                        '4
                        s.CurLoadOnTime = IsDBStrEmptyULong(arr(istart))
                        If s.CurLoadOnTime > 1000000 Then
                            s.CurLoadOnTime = 0
                        End If
                        istart = istart + 1
                        '5
                        s.DataUsage = IsDBStrEmptyULong(arr(istart))
                        istart = istart + 1
                        ' Each optional group is read only if its first position exists; istart
                        ' then points past the group for the next check.
                        If arr.Length > istart Then
                            '6
                            s.presure = IsDBStrEmptyDouble(arr(istart))
                            istart = istart + 1
                            '7
                            s.weight = IsDBStrEmptyDouble(arr(istart))
                            istart = istart + 1
                        End If
                        ' The Acc values and the ps and pd values take the raw split text,
                        ' untrimmed and without the numeric helpers.
                        If arr.Length > istart Then
                            '8
                            s.AccX = arr(istart)
                            istart = istart + 1
                            '9
                            s.AccY = arr(istart)
                            istart = istart + 1
                            '10
                            s.AccZ = arr(istart)
                            istart = istart + 1
                        End If

                        If arr.Length > istart Then
                            ' This group needs all eight positions, 11 through 18; fewer throws at
                            ' the first missing index and is handled by the inner Catch.
                            s.ps1 = arr(istart)
                            istart = istart + 1
                            s.ps2 = arr(istart)
                            istart = istart + 1
                            s.ps3 = arr(istart)
                            istart = istart + 1
                            s.ps4 = arr(istart)
                            istart = istart + 1
                            s.pd1 = arr(istart)
                            istart = istart + 1
                            s.pd2 = arr(istart)
                            istart = istart + 1
                            s.pd3 = arr(istart)
                            istart = istart + 1
                            s.pd4 = arr(istart)
                            istart = istart + 1
                        End If
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTrackData215")
                    End Try
                End If

                ' isCorrect replaces the raw coordinates with the unscaled Big ones.
                If isCorrect Then
                    s.MyRecLongtitude = .Item("BigLongitude")
                    s.MyRecLatitude = .Item("BigLatitude")
                End If
                ' vehicleno must be in the result whenever isContainsVno is True; it fills both
                ' MySendInfoSeq and Vno.
                If isContainsVno Then
                    s.MySendInfoSeq = .Item("vehicleno")
                    s.Vno = .Item("vehicleno")

                End If
                ' The SIM number is carried as text in driverWorkInfo, since an eleven-digit
                ' number does not fit the Integer MyProtocolNo.
                If isContainsSimNo Then
                    s.driverWorkInfo = .Item("simno")
                End If
            End With
            Return s
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTrackData21")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Converts one areaname entry to Byte. Empty or non-numeric text gives 0, and so does a value
    ''' that does not fit, such as 300 or -1, because CByte throws and the Catch falls through to
    ''' Return 0. A Nothing string throws on .Length and also ends as 0.
    ''' </summary>
    Public Function IsDBStrEmptyByte(ByVal s As String) As Byte
        Try
            If s.Length > 0 Then
                If IsNumeric(s) Then
                    Return CByte(s)

                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function
    ''' <summary>
    ''' ULong form of the same rule: -5 passes IsNumeric but CULng overflows, giving 0, while 12.7
    ''' is rounded by CULng to 13.
    ''' </summary>
    Public Function IsDBStrEmptyULong(ByVal s As String) As ULong
        Try
            If s.Length > 0 Then
                If IsNumeric(s) Then
                    Return CULng(s)

                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Double form of the same rule. IsNumeric and CDbl follow the current culture, so 1.5 reads as
    ''' one and a half only where the period is the decimal separator.
    ''' </summary>
    Public Function IsDBStrEmptyDouble(ByVal s As String) As Double
        Try
            If s.Length > 0 Then
                If IsNumeric(s) Then
                    Return CDbl(s)

                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function



    ''' <summary>
    ''' 获取实时信息
    ''' </summary>
    ''' <param name="r"></param>
    ''' <param name="tid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPlanetDataFromReader(ByVal r As DataRow, ByVal tid As String) As ClassSendMsg
        ' Maps a DataRow with explicit DBNull defaults: poweron becomes EnumIsPowerOn.熄火, LoadedOn
        ' becomes EnumLoadOnState.停转 and IsNavigation becomes EnumIsValideGps.无效. temp, altitude
        ' and voltage go through the is...DbNull helpers. It does not parse areaname, apply
        ' isCorrect, or read vehicleno or vehiclesn, and Longitude, Latitude, Direction and the
        ' Big columns still have no null handling.
        Try
            Dim s As New ClassSendMsg
            With r
                s.MyProtocolNo = AckInfo.RecIntervalPosition
                s.MyTerminalID = tid
                s.MyRecLongtitude = .Item("Longitude")
                s.MyRecLatitude = .Item("Latitude")
                If IsDBNull(.Item("poweron")) Then
                    s.IsPowerOn = EnumIsPowerOn.熄火
                Else
                    s.IsPowerOn = .Item("poweron")

                End If
                If IsDBNull(.Item("LoadedOn")) Then
                    s.IsLoadOn = EnumLoadOnState.停转
                Else
                    s.IsLoadOn = .Item("LoadedOn")

                End If
                s.Oil = isSingleDbNull(r, "oil")
                s.Distance = isSingleDbNull(r, "mile")
                s.temp = isSingleDbNull(r, "temp")
                s.altitude = isUshortDbNull(r, "altitude")
                s.voltage = isSingleDbNull(r, "voltage")
                If IsDBNull(.Item("IsNavigation")) Then
                    s.IsValideGpsInfo = EnumIsValideGps.无效
                Else
                    s.IsValideGpsInfo = .Item("IsNavigation")
                End If
                s.MyRecDate = isDateDbNull(r, "PlanetTime")
                s.MyRecSpeed = isByteDbNull(r, "Speed")
                s.MyRecAngel = r.Item("Direction")
                ' Scaling matches the reader overload, so 39.90821 in BigLatitude becomes 3990821
                ' in MyRecInterval.
                s.MyRecBytesTotal = .Item("BigLongitude") * 100000.0
                s.MyRecInterval = .Item("BigLatitude") * 100000.0
            End With
            Return s
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTrackData211")
        End Try
        Return Nothing
    End Function

    Private Function GetParameterizedReader(ByVal sqlConn As SqlClient.SqlConnection, ByVal sqlStr As String, ByVal ParamArray values() As Object) As SqlClient.SqlDataReader
        Using sqlComm As New SqlClient.SqlCommand(sqlStr, sqlConn)
            For i As Integer = 0 To values.Length - 1
                ' Only Nothing is replaced with an empty string; any other value, DBNull.Value
                ' included, is passed through unchanged.
                sqlComm.Parameters.AddWithValue("@p" & i, If(values(i), ""))
            Next
            Return sqlComm.ExecuteReader
        End Using
    End Function
End Class
