''' <summary>
''' Reads, inserts, updates and deletes rows of the historyRoadInfo table, which holds recorded
''' routes between a departure and a destination with their distance, duration, vehicle and goods
''' details. Most operations come as a pair: the overload taking a connection string opens a
''' SqlConnection, passes it to the overload taking an open connection, and closes it once that
''' returns. Reads funnel through GetClassFromReader or GetClassFromReaderNoData, and the ranking
''' methods then pick the row with the smallest distance or duration. Each method that touches the
''' database catches its own exceptions, logs them to My.Application.Log and returns Nothing for
''' reads or -1 for writes instead of throwing.
''' </summary>
Public Class ClassHistoryRoadInfoManager
    Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo)

#Region "历史线路的选择"

    ''' <summary>
    ''' Opens its own connection and delegates to the SqlConnection overload. The Using block closes
    ''' the connection after the inner result has been returned. A failure to connect is logged and
    ''' yields Nothing rather than an empty list.
    ''' </summary>
    Public Function GetHistoryList(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal rcvNames As String, ByVal sendNames As String, ByVal carrierNames As String) As List(Of ClassHistoryRoadInfo)
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetHistoryList(cn, st, et, rcvNames, sendNames, carrierNames)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetHistoryList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one SELECT that joins historyRoadInfo to FiveData where roadName equals Doc_Number,
    ''' so a history row with no matching FiveData record is never returned. The caller's connection
    ''' must already be open. Returns an empty list when nothing matches and Nothing when any step
    ''' throws, including a Nothing name argument, whose Length call fails.
    ''' </summary>
    Public Function GetHistoryList(ByVal sqlConn As SqlClient.SqlConnection, ByVal st As Date, ByVal et As Date, ByVal rcvNames As String, ByVal sendNames As String, ByVal carrierNames As String) As List(Of ClassHistoryRoadInfo)
        Try
            ' Both bounds apply to startDate and are inclusive. endDate is not consulted, so a
            ' trip that started inside the range but ended after et is still returned.
            Dim cmdStr As String = "SELECT  historyRoadInfo.*, FiveData.Carrier_Name " & _
            " FROM         historyRoadInfo INNER JOIN" & _
                  "   FiveData ON historyRoadInfo.roadName = FiveData.Doc_Number where historyRoadInfo.startDate>='" & ToSqlDateText(st) & "' and " & _
            " historyRoadInfo.startDate<='" & ToSqlDateText(et) & "' "
            ' names is reused for all three filters. Each filter is added only when its input is
            ' non-empty and the converted list is also non-empty, so an empty argument means no
            ' restriction on that column rather than matching nothing.
            Dim names As String = ""
            If rcvNames.Length > 0 Then
                ' rcvNames restricts destination, while sendNames below restricts departure;
                ' swapping the two arguments returns routes running the opposite way.
                names = ModulePublicFunction.GetSQLStatementsSplitWithComma(rcvNames)
                If names.Length > 0 Then
                    cmdStr &= " and historyRoadInfo.destination in (" & names & ") "
                End If
            End If
            If sendNames.Length > 0 Then
                names = ModulePublicFunction.GetSQLStatementsSplitWithComma(sendNames)
                If names.Length > 0 Then
                    cmdStr &= " and historyRoadInfo.departure in (" & names & ") "
                End If
            End If
            ' Carrier names filter the joined FiveData column, not a historyRoadInfo column.
            If carrierNames.Length > 0 Then
                names = ModulePublicFunction.GetSQLStatementsSplitWithComma(carrierNames)
                If names.Length > 0 Then
                    cmdStr &= " and FiveData.Carrier_Name in (" & names & ") "
                End If
            End If

            Dim res As New List(Of ClassHistoryRoadInfo)
            Using rd As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetHistoryList0")
                While rd.Read
                    Dim tempData As ClassHistoryRoadInfo
                    ' A row that fails mapping comes back as Nothing and is skipped, so one bad
                    ' row does not lose the rest of the list.
                    tempData = GetClassFromReader(rd)
                    If Not tempData Is Nothing Then
                        res.Add(tempData)
                        ' Carrier_Name is set after Add, which still reaches the listed item
                        ' because the list holds a reference to the same object. It is filled here
                        ' rather than in GetClassFromReader because, of the queries in this class,
                        ' only this one joins FiveData.
                        tempData.Carrier_Name = rd.Item("Carrier_Name")
                    End If
                End While
            End Using

            ' An empty res means no rows matched, which callers must keep apart from the Nothing
            ' returned after an error.
            Return res
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetHistoryList")

        End Try
        ' Reached only after a caught exception.
        Return Nothing
    End Function
#End Region

#Region "删除"
    ''' <summary>
    ''' Deletes the row whose sn equals t.sn. Returns whatever SqlExecuteNonQuery gives for the
    ''' statement, or -1 when opening the connection or the delete throws.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassHistoryRoadInfo) As Integer _
Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).Delete
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return Delete(cn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only t.sn is used; the other fields of t are ignored. A Nothing t raises on t.sn, which is
    ''' logged and turned into -1.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassHistoryRoadInfo) As Integer _
Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).Delete
        Try
            Dim cmdStr As String = "delete from historyRoadInfo where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, cmdStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Interface entry point for deleting by number. It delegates to DeleteBySn, which runs the
    ''' same statement as Delete, so removing by object or by sn has the same effect.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer _
    Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).DeleteByFlag
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return DeleteBySn(cn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' sn is an Integer, so the concatenated WHERE clause always holds a plain number and needs no
    ''' quoting.
    ''' </summary>
    Function DeleteBySn(sqlConn As Data.SqlClient.SqlConnection, ByVal sn As Integer) As Integer _
    Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).DeleteByFlag
        Try
            Dim cmdStr As String = "delete from historyRoadInfo where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, cmdStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ DeleteBySn")
        End Try
        Return -1
    End Function

#End Region

#Region "读取"

#Region "获取班次信息"
    ''' <summary>
    ''' Looks the row up by sn through GetClassBySn. Nothing can mean no row, a mapping failure or a
    ''' connection error, and the caller cannot tell these apart.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal sn As Integer) As ClassHistoryRoadInfo Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetClassByFlag
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetClassBySn(cn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassBySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As ClassHistoryRoadInfo _
    Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetClassByFlag
        Try
            Dim cmdStr As String = "select * from historyRoadInfo where sn=" & sn
            Using rd As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "ClassHistoryRoadInfo_GetClassBySn")
                ' The Return inside the loop ends the method at the first row, so the While acts
                ' as an If. If several rows shared an sn, only the first one read would come back.
                ' With no rows the loop is skipped and Nothing is returned.
                While rd.Read
                    Return GetClassFromReader(rd)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfo_GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the ranking overload below; connection errors are logged and
    ''' give Nothing.
    ''' </summary>
    Public Function GetClassByDepDesRole(ByVal dbStr As String, ByVal departure As String, ByVal destination As String, ByVal sortRule As EnumRoadInfoSortRule) As ClassHistoryRoadInfo
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetClassByDepDesRole(cn, departure, destination, sortRule)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByDepDesRole")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Picks one route between an exact departure and destination by ranking every matching history
    ''' row. GetListByDepDes is called with its optional filters left False, so rows with zero
    ''' distance or duration are not excluded and will sort first.
    ''' </summary>
    Public Function GetClassByDepDesRole(ByVal sqlConn As SqlClient.SqlConnection, ByVal departure As String, ByVal destination As String, ByVal sortRule As EnumRoadInfoSortRule) As ClassHistoryRoadInfo
        Try
            Dim l As List(Of ClassHistoryRoadInfo) = GetListByDepDes(sqlConn, departure, destination)
            If Not l Is Nothing Then
                If l.Count > 0 Then
                    ' Only the 距离优先 and 时间优先 cases return a row. Any other sortRule falls out of
                    ' the Select and yields Nothing, as does a Nothing or empty list.
                    Select Case sortRule
                        Case EnumRoadInfoSortRule.距离优先
                            ' An ascending sort puts the smallest value at index 0; for example,
                            ' distances 12, 5 and 8 return the row with 5. List.Sort is not
                            ' stable, so which of several equal rows wins is not fixed.
                            l.Sort(Function(a, b) a.distance.CompareTo(b.distance))
                            Return l(0)
                        Case EnumRoadInfoSortRule.时间优先
                            ' Same selection by duration; for example, durations 40, 25 and 30
                            ' return the row with 25.
                            l.Sort(Function(a, b) a.duration.CompareTo(b.duration))
                            Return l(0)
                    End Select
                End If
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByDepDesRole")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByRoadNameRole(ByVal dbStr As String, ByVal roadName As String, ByVal sortRule As EnumRoadInfoSortRule) As ClassHistoryRoadInfo
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetClassByRoadNameRole(cn, roadName, sortRule)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByRoadNameRole")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same ranking as GetClassByDepDesRole, but the candidates are every row that shares
    ''' an exact, trimmed roadName. An unknown sortRule or no candidates gives Nothing.
    ''' </summary>
    Public Function GetClassByRoadNameRole(ByVal sqlConn As SqlClient.SqlConnection, ByVal roadName As String, ByVal sortRule As EnumRoadInfoSortRule) As ClassHistoryRoadInfo
        Try
            Dim l As List(Of ClassHistoryRoadInfo) = GetListByRoadName(sqlConn, roadName)
            If Not l Is Nothing Then
                If l.Count > 0 Then
                    Select Case sortRule
                        Case EnumRoadInfoSortRule.距离优先
                            l.Sort(Function(a, b) a.distance.CompareTo(b.distance))
                            Return l(0)
                        Case EnumRoadInfoSortRule.时间优先
                            l.Sort(Function(a, b) a.duration.CompareTo(b.duration))
                            Return l(0)
                    End Select
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByRoadNameRole")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByRoadNameTidVehicleno(ByVal dbStr As String, ByVal roadName As String, ByVal tid As String, ByVal vehicleNo As String) As ClassHistoryRoadInfo
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetClassByRoadNameTidVehicleno(cn, roadName, tid, vehicleNo)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByRoadNameTidVehicleno")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Requires all three keys to match exactly after trimming. Single quotes are doubled, so a
    ''' value containing an apostrophe stays inside its string literal. Only the first matching row
    ''' is returned.
    ''' </summary>
    Public Function GetClassByRoadNameTidVehicleno(ByVal sqlConn As SqlClient.SqlConnection, ByVal roadName As String, ByVal tid As String, ByVal vehicleNo As String) As ClassHistoryRoadInfo
        Try
            Dim cmdStr As String = "select * from historyRoadInfo where roadName='" & Trim(roadName).Replace("'", "''") & "'" & _
            " and terminalid='" & Trim(tid).Replace("'", "''") & "' and vehicleno='" & Trim(vehicleNo).Replace("'", "''") & "'"
            Using rd As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetClassByRoadNameTidVehicleno")
                While rd.Read
                    Return GetClassFromReader(rd)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByRoadNameTidVehicleno")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the roadName lookup; it also serves as an interface
    ''' GetClassByFlag implementation.
    ''' </summary>
    Public Function GetClassByRoadName(ByVal dbStr As String, ByVal roadName As String) As ClassHistoryRoadInfo Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetClassByFlag
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetClassByRoadName(cn, roadName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByRoadName")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByRoadName(ByVal sqlConn As SqlClient.SqlConnection, ByVal roadName As String) As ClassHistoryRoadInfo _
    Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetClassByFlag
        Try
            ' roadName is trimmed before comparison, so spaces around the argument are ignored.
            ' Insert and Update also trim the stored value, so both sides compare trimmed text.
            ' Only the first matching row is returned.
            Dim cmdStr As String = "select * from historyRoadInfo where roadName='" & Trim(roadName).Replace("'", "''") & "'"
            Using rd As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetClassByRoadName")
                While rd.Read
                    Return GetClassFromReader(rd)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByRoadName")
        End Try
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' Copies the historyRoadInfo columns into a new object. The reader must already be positioned
    ''' on a row, and its result must include all eighteen columns named here. A missing column, or
    ''' a value that cannot be converted to its field's type, throws; the exception is logged and
    ''' Nothing comes back.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassHistoryRoadInfo _
    Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetClassFromReader
        Try
            Dim t As New ClassHistoryRoadInfo
            With t
                .createDate = r.Item("createDate")
                .departure = r.Item("departure")
                .destination = r.Item("destination")
                .distance = r.Item("distance")
                .duration = r.Item("duration")
                .endDate = r.Item("endDate")
                .roadName = r.Item("roadName")
                .roadPoints = r.Item("roadPoints")
                .sn = r.Item("sn")
                .startDate = r.Item("startDate")
                .terminalid = r.Item("terminalid")
                .vehicleno = r.Item("vehicleno")
                ' Text fields are trimmed on read, as they are on write.
                .goods_name = Trim(r.Item("goods_name"))
                .goods_description = Trim(r.Item("goods_description"))
                ' ASCII commas in details become full-width commas, the same substitution Insert
                ' and Update make. For example, "a,b" is read back as "a，b", so details from this
                ' method never contains an ASCII comma.
                .details = Trim(r.Item("details")).Replace(",", "，")
                .category_type = r.Item("category_type")
                .isBest = r.Item("isBest")
                .send_Company = r.Item("send_Company")
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Does the same mapping as GetClassFromReader except that roadPoints is not read, leaving that
    ''' field as a new ClassHistoryRoadInfo has it. The column may still be in the reader, since
    ''' callers use select *.
    ''' </summary>
    Public Function GetClassFromReaderNoData(ByVal r As SqlClient.SqlDataReader) As ClassHistoryRoadInfo
        Try
            Dim t As New ClassHistoryRoadInfo
            With t
                .createDate = r.Item("createDate")
                .departure = r.Item("departure")
                .destination = r.Item("destination")
                .distance = r.Item("distance")
                .duration = r.Item("duration")
                .endDate = r.Item("endDate")
                .roadName = r.Item("roadName")
                .sn = r.Item("sn")
                .startDate = r.Item("startDate")
                .terminalid = r.Item("terminalid")
                .vehicleno = r.Item("vehicleno")
                .goods_name = Trim(r.Item("goods_name"))
                .goods_description = Trim(r.Item("goods_description"))
                .details = Trim(r.Item("details")).Replace(",", "，")
                .category_type = r.Item("category_type")
                .isBest = r.Item("isBest")
                .send_Company = r.Item("send_Company")
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassFromReaderNoData")
        End Try
        Return Nothing
    End Function

    Public Function GetClassListNoData(ByVal dbStr As String, ByVal departureName As String, ByVal destinationsName As String, ByVal vt As Integer, ByVal isContainsZeroDistance As Boolean) As List(Of ClassHistoryRoadInfo)
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetClassListNoData(cn, departureName, destinationsName, vt, isContainsZeroDistance)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassListNoData")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Performs a substring search by wrapping both names in % wildcards. An empty name therefore
    ''' matches any non-null departure or destination. Because only quotes are escaped, a % or _ in
    ''' the input also acts as a wildcard.
    ''' </summary>
    Public Function GetClassListNoData(ByVal sqlConn As SqlClient.SqlConnection, ByVal departureName As String, ByVal destinationsName As String, ByVal vt As Integer, ByVal isContainsZeroDistance As Boolean) As List(Of ClassHistoryRoadInfo)
        Try
            Dim cmdStr As String = "select * from historyRoadInfo where departure like '%" & Trim(departureName).Replace("'", "''") & "%'" & _
            " and  destination like '%" & Trim(destinationsName).Replace("'", "''") & "%' "
            ' When zero distances are excluded the test is <>0, so negative distances would still
            ' pass, unlike the >0 test used by GetListByDepDes.
            If isContainsZeroDistance = False Then
                cmdStr &= " and distance<>0 "
            End If
            ' A vt of 0 means every category; any other value must equal category_type exactly.
            If vt <> 0 Then
                cmdStr &= " and category_type=" & vt
            End If

            Dim res As New List(Of ClassHistoryRoadInfo)
            Using rd As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetClassListNoData")
                While rd.Read
                    ' Rows are mapped without roadPoints, so that field is not filled on the
                    ' returned objects.
                    Dim tClass As ClassHistoryRoadInfo = GetClassFromReaderNoData(rd)
                    If Not tClass Is Nothing Then
                        res.Add(tClass)
                    End If
                End While
            End Using
            Return res
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassListNoData")
        End Try
        Return Nothing
    End Function

#Region "获取多个班次信息"

    Public Function GetListByFlag(ByVal dbStr As String, ByvaL flag As Integer) As List(Of ClassHistoryRoadInfo) _
    Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetListByFlag
        Return Nothing
    End Function

    Function GetListByFlag(ByVal sqlConn As Data.SqlClient.SqlConnection, ByVal flag As Integer) As List(Of ClassHistoryRoadInfo) _
    Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetListByFlag
        Return Nothing
    End Function


    ''' <summary>
    ''' Connection-string wrapper that returns every row with the given roadName, or Nothing on a
    ''' connection error.
    ''' </summary>
    Public Function GetListByRoadName(ByVal dbStr As String, ByVal roadName As String) As List(Of ClassHistoryRoadInfo) _
       Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetListByFlag
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetListByRoadName(cn, roadName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetListByRoadName")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Unlike GetClassByRoadName, this returns every row with the exact trimmed roadName. An empty
    ''' list means no match, and Nothing means an error occurred.
    ''' </summary>
    Public Function GetListByRoadName(ByVal sqlConn As SqlClient.SqlConnection, ByVal roadName As String) As List(Of ClassHistoryRoadInfo) _
Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetListByFlag
        Try
            Dim cmdStr As String = "select * from historyRoadInfo where roadName='" & Trim(roadName).Replace("'", "''") & "'"
            Using rd As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetClassByRoadName")
                Dim res As New List(Of ClassHistoryRoadInfo)
                While rd.Read
                    Dim tClass As ClassHistoryRoadInfo = GetClassFromReader(rd)
                    If Not tClass Is Nothing Then
                        res.Add(tClass)
                    End If
                End While
                ' Returning inside the Using block still disposes the reader after res has been
                ' handed back.
                Return res
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetListByRoadName")
        End Try
        Return Nothing
    End Function

    Public Function GetListByDepDes(ByVal dbStr As String, ByVal departure As String, ByVal destination As String, Optional ByVal distanceNotZero As Boolean = False, Optional ByVal durationNotZero As Boolean = False) As List(Of ClassHistoryRoadInfo)
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetListByDepDes(cn, departure, destination, distanceNotZero, durationNotZero)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetListByDepDes")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches departure and destination exactly after trimming. Each optional flag adds a strictly
    ''' positive test, so with both set True a row needs distance&gt;0 and duration&gt;0.
    ''' </summary>
    Public Function GetListByDepDes(ByVal sqlConn As SqlClient.SqlConnection, ByVal departure As String, ByVal destination As String, Optional ByVal distanceNotZero As Boolean = False, Optional ByVal durationNotZero As Boolean = False) As List(Of ClassHistoryRoadInfo)
        Try
            Dim cmdStr As String = "select * from historyRoadInfo where departure='" & Trim(departure).Replace("'", "''") & "' and destination='" & Trim(destination).Replace("'", "''") & "'"
            If distanceNotZero Then
                cmdStr &= " and distance>0 "
            End If
            If durationNotZero Then
                cmdStr &= " and duration>0 "
            End If
            Using rd As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetListByDepDes")
                Dim res As New List(Of ClassHistoryRoadInfo)
                While rd.Read
                    Dim tClass As ClassHistoryRoadInfo = GetClassFromReader(rd)
                    If Not tClass Is Nothing Then
                        res.Add(tClass)
                    End If
                End While
                Return res
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetListByDepDes")
        End Try
        Return Nothing
    End Function

    Public Function GetListByDepDes(ByVal dbStr As String, ByVal departure As String, ByVal destination As String, ByVal categoryType As Integer) As List(Of ClassHistoryRoadInfo)
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetListByDepDes(cn, departure, destination, categoryType)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetListByDepDes")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Always demands a positive distance, a positive duration and an exact category_type. A
    ''' categoryType of 0 therefore matches only category 0, unlike vt in GetClassListNoData, where
    ''' 0 turns the filter off. Passing an Integer as the fourth argument selects this overload;
    ''' passing a Boolean selects the optional-flag one.
    ''' </summary>
    Public Function GetListByDepDes(ByVal sqlConn As SqlClient.SqlConnection, ByVal departure As String, ByVal destination As String, ByVal categoryType As Integer) As List(Of ClassHistoryRoadInfo)
        Try
            Dim cmdStr As String = "select * from historyRoadInfo where departure='" & Trim(departure).Replace("'", "''") & "' and destination='" & Trim(destination).Replace("'", "''") & "'" & _
            " and distance>0 " & _
            " and duration>0 " & _
            " and category_type=" & categoryType
            Using rd As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetListByDepDes")
                Dim res As New List(Of ClassHistoryRoadInfo)
                While rd.Read
                    Dim tClass As ClassHistoryRoadInfo = GetClassFromReader(rd)
                    If Not tClass Is Nothing Then
                        res.Add(tClass)
                    End If
                End While
                Return res
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetListByDepDes")
        End Try
        Return Nothing
    End Function

#End Region

#End Region

#Region "更新"
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassHistoryRoadInfo) As Integer _
    Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).Insert
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return Insert(cn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Inserts every field except sn, so t.sn is ignored. Values travel as parameters, so quotes in
    ''' text need no escaping. Returns the affected row count, which is 1 on success, or -1 on a
    ''' caught exception.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassHistoryRoadInfo) As Integer _
  Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).Insert
        Try
            Dim cmd As New Data.SqlClient.SqlCommand
            With cmd
                .CommandText = "INSERT INTO historyRoadInfo " & _
           " ([roadName] ,[departure] ,[destination] ,[vehicleno] ,[terminalid] ,[startDate] ,[endDate] ,[duration] ,[distance] ,[createDate] ,[roadPoints] ,[goods_name] ,[goods_description] ,[details], [category_type], [isBest], [send_Company]) " & _
     " VALUES (@roadName ,@departure,@destination ,@vehicleno ,@terminalid ,@startDate ,@endDate ,@duration ,@distance ,@createDate ,@roadPoints ,@goods_name ,@goods_description ,@details ,@category_type , @isBest, @send_Company) "
                .CommandType = Data.CommandType.Text
                .Connection = sqlConn
                ' Trim on a Nothing string gives an empty string, so a missing text field is
                ' stored as "" rather than failing.
                .Parameters.AddWithValue("@roadName", Trim(t.roadName))
                .Parameters.AddWithValue("@departure", Trim(t.departure))
                .Parameters.AddWithValue("@destination", Trim(t.destination))
                .Parameters.AddWithValue("@vehicleno", Trim(t.vehicleno))
                .Parameters.AddWithValue("@terminalid", Trim(t.terminalid))
                .Parameters.AddWithValue("@startDate", t.startDate)
                .Parameters.AddWithValue("@endDate", t.endDate)
                .Parameters.AddWithValue("@duration", t.duration)
                .Parameters.AddWithValue("@distance", t.distance)
                .Parameters.AddWithValue("@createDate", t.createDate)
                .Parameters.AddWithValue("@roadPoints", t.roadPoints)
                .Parameters.AddWithValue("@goods_name", Trim(t.goods_name))
                .Parameters.AddWithValue("@goods_description", Trim(t.goods_description))
                ' The comma replacement runs before Trim and is called on t.details directly. A
                ' Nothing details therefore throws, and the insert returns -1.
                .Parameters.AddWithValue("@details", Trim(t.details.Replace(",", "，")))
                .Parameters.AddWithValue("@category_type", t.category_type)
                .Parameters.AddWithValue("@isBest", t.isBest)
                .Parameters.AddWithValue("@send_Company", t.send_Company)
                Return .ExecuteNonQuery
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper; returns -1 if the connection cannot be opened.
    ''' </summary>
    Public Function UpdateIsBestBySn(ByVal dbStr As String, ByVal isBest As Byte, ByVal sn As Integer) As Integer
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return UpdateIsBestBySn(cn, isBest, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateIsBestBySn")
        End Try
        Return -1
    End Function

    Public Function UpdateIsBestBySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal isBest As Byte, ByVal sn As Integer) As Integer
        Try
            ' Both values are numeric, so they are concatenated without quotes; for example,
            ' isBest 1 and sn 42 give "update historyRoadInfo set isBest=1 where sn=42". Only the
            ' isBest column changes.
            Dim cmdStr As String = " update historyRoadInfo set isBest=" & isBest & " where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, cmdStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateIsBestBySn")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassHistoryRoadInfo) As Integer _
      Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).Update
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return Update(cn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites every column of the row whose sn equals t.sn with t's current values, defaults
    ''' included, so t should be fully loaded first. Returns 0 when no row has that sn, and -1 on a
    ''' caught exception.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassHistoryRoadInfo) As Integer _
      Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).Update
        Try
            Dim cmd As New Data.SqlClient.SqlCommand
            With cmd
                .CommandText = "UPDATE [historyRoadInfo] " & _
" SET [roadName] = @roadName   ,[departure] = @departure    ,[destination] = @destination   ,[vehicleno] = @vehicleno   " & _
",[terminalid] = @terminalid    ,[startDate] = @startDate    ,[endDate] = @endDate   ,[duration] = @duration   ,[distance] = @distance   ,[createDate] = @createDate    ,[roadPoints] = @roadPoints    " & _
",[goods_name] = @goods_name    ,[goods_description] = @goods_description    ,[details] = @details   " & _
" ,[category_type] = @category_type    ,[isBest] = @isBest    ,[send_Company] = @send_Company WHERE @sn=sn"
                .CommandType = Data.CommandType.Text
                .Connection = sqlConn
                .Parameters.AddWithValue("@roadName", Trim(t.roadName))
                .Parameters.AddWithValue("@departure", Trim(t.departure))
                .Parameters.AddWithValue("@destination", Trim(t.destination))
                .Parameters.AddWithValue("@vehicleno", Trim(t.vehicleno))
                .Parameters.AddWithValue("@terminalid", Trim(t.terminalid))
                .Parameters.AddWithValue("@startDate", t.startDate)
                .Parameters.AddWithValue("@endDate", t.endDate)
                .Parameters.AddWithValue("@duration", t.duration)
                .Parameters.AddWithValue("@distance", t.distance)
                .Parameters.AddWithValue("@createDate", t.createDate)
                .Parameters.AddWithValue("@roadPoints", t.roadPoints)
                ' @sn appears only in the WHERE clause. Parameters are bound by name, so the order
                ' of these AddWithValue calls does not matter.
                .Parameters.AddWithValue("@sn", t.sn)
                .Parameters.AddWithValue("@goods_name", Trim(t.goods_name))
                .Parameters.AddWithValue("@goods_description", Trim(t.goods_description))
                ' Uses the same comma substitution as Insert; as there, a Nothing details throws
                ' and the update returns -1.
                .Parameters.AddWithValue("@details", Trim(t.details.Replace(",", "，")))
                .Parameters.AddWithValue("@category_type", t.category_type)
                .Parameters.AddWithValue("@isBest", t.isBest)
                .Parameters.AddWithValue("@send_Company", t.send_Company)
                Return .ExecuteNonQuery
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Update")
        End Try
        Return -1
    End Function


#End Region

End Class
