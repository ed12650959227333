Namespace ZenriRen
''' <summary>
''' Reads and writes rows of the ZenriRenTransitCategory table. Each row records one detail line's
''' passage through a transit yard: arrival, storage, dispatch and station unloading, each stamped
''' with a carrier, time, operator and device id. Almost every operation is a pair of overloads. One
''' takes a connection string, opens a connection, hands it to the other and disposes it on exit.
''' The overload taking an open SqlConnection builds the SQL text, runs it, and maps rows through
''' GetClassFromReader, which also fills detail and header fields from the joined FiveDetailData and
''' FiveData tables. UpdateObjectByHeaderID and UpdateStateByLineID move a record between states,
''' keyed by Line_Id, and failures are logged and become Nothing for reads or -1 for writes.
''' </summary>
Public Class ClassZenriRenTransitCategoryManager
    Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory)
    ''' <summary>
    ''' 查询相关的全部中转记录
    ''' </summary>
    Public Function GetTransitCategoryReport(dbStr As String, st As Date, et As Date, projectListStr As String, carriersListStr As String) As List(Of ClassZenriRenTransitCategory)
        ' The connection-string overloads all follow this shape. A failure to open, such as a bad
        ' connection string, lands in the same catch as a failure inside the inner overload, and
        ' both give the same Nothing result.
        Try
            ' The Using block closes and disposes the connection whether the inner call returns
            ' normally or throws, so no connection outlives a single call.
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                ' The Return inside Using still runs the disposal before the list reaches the
                ' caller, so the returned objects must not depend on the connection staying open.
                Return GetTransitCategoryReport(sqlConn, st, et, projectListStr, carriersListStr)
            End Using
        Catch ex As Exception
            ' The exception is written at Critical level with a text tag naming the method; the
            ' tag is only a label in the log and does not change the result.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetTransitCategoryReport")
        End Try
        ' Reached only after a logged exception, because the Using block always returns on
        ' success.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every category row whose InTransitUnloadDate lies in the closed range st to et, both
    ''' ends included, optionally narrowed by carrier and by project. An empty list means nothing
    ''' matched, while Nothing means the query or the reader failed.
    ''' </summary>
    Public Function GetTransitCategoryReport(sqlConn As SqlClient.SqlConnection, st As Date, et As Date, projectListStr As String, carriersListStr As String) As List(Of ClassZenriRenTransitCategory)
        Try
            ' The inner joins drop any category row lacking a FiveDetailData row with the same
            ' Line_Id and Header_id, or whose detail has no FiveData header. The category columns
            ' are selected first, so when the reader looks up a name shared by several tables,
            ' such as Line_Id, it gets this table's column.
            Dim cmdTxt As String = "SELECT     ZenriRenTransitCategory.*,FiveDetailData.* , fivedata.*  FROM         ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id" &
                " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                   " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id " &
            " where ZenriRenTransitCategory.InTransitUnloadDate>='" & ToSqlDateText(st) & "' and ZenriRenTransitCategory.InTransitUnloadDate<='" & ToSqlDateText(et) & "'"
            ' The helper's result is pasted inside in(...) exactly as returned, so carriersListStr
            ' must be in the form that helper expects. When it yields empty text, no carrier
            ' condition is added and every carrier passes.
            Dim quotedList = GetSQLStatementsSplitWithComma(carriersListStr)
            ' A row qualifies when either its transit carrier or its outgoing carrier is in the
            ' list. One carrier name therefore finds both the rows it stored and the rows it
            ' carried onward.
            If quotedList.Length > 0 Then cmdTxt += " and (ZenriRenTransitCategory.TransitCarrier in(" & quotedList & ") or ZenriRenTransitCategory.OutTransitCarrier in(" & quotedList & ") )"
            ' The same variable is reused for the project list, which is matched exactly against
            ' rec_Name. When both lists are empty, only the date range filters.
            quotedList = GetSQLStatementsSplitWithComma(projectListStr)
            If quotedList.Length > 0 Then cmdTxt += " and ZenriRenTransitCategory.rec_Name in(" & quotedList & ")"
            ' The list is created before reading so that a query with no rows returns an empty
            ' list rather than Nothing.
            Dim list As New List(Of ClassZenriRenTransitCategory)
            Using r = SqlGetReader(sqlConn, cmdTxt, "GetTransitCategoryReport")
                Dim t As ClassZenriRenTransitCategory
                ' Rows that GetClassFromReader cannot map come back as Nothing and are skipped, so
                ' the list can be shorter than the number of rows the query returned.
                While r.Read
                    t = GetClassFromReader(r)
                    If Not t Is Nothing Then list.Add(t)
                End While
            End Using
            ' Returned only after the reader is closed, so the caller receives a fully built list.
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetTransitCategoryReport")
        End Try
        ' Any exception while building the text, reading or mapping ends here, after it has been
        ' logged.
        Return Nothing
    End Function

    ''' <summary>
    ''' The lookup below needs its own open connection; any failure, including opening, gives
    ''' Nothing.
    ''' </summary>
    Public Function GetRunningZenrirenTransitCategoryByVehicleno(dbStr As String, vno As String) As ClassZenriRenTransitCategory
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetRunningZenrirenTransitCategoryByVehicleno(sqlConn, vno)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetRunningZenrirenTransitCategoryByVehicleno")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds the row whose outgoing vehicle number equals the trimmed vno and whose CurrentState
    ''' still equals StationIsLoadOver. Once either update method writes another state, the row
    ''' stops matching. If several rows match, only the first one the server returns is read.
    ''' </summary>
    Public Function GetRunningZenrirenTransitCategoryByVehicleno(sqlConn As SqlClient.SqlConnection, vno As String) As ClassZenriRenTransitCategory
        Try
            Dim cmdTxt As String = "SELECT     ZenriRenTransitCategory.*,FiveDetailData.* , fivedata.*  FROM         ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id" &
                " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                   " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id  where ZenriRenTransitCategory.OutTransitVehicleNo='" & EscapeSql(Trim(vno)) &
                                  "' and ZenriRenTransitCategory.currentstate=" & EnumFiveDataState.StationIsLoadOver
            Using r = SqlGetReader(sqlConn, cmdTxt, "GetRunningZenrirenTransitCategoryByVehicleno")
                ' A single Read call takes at most one row, and an empty result falls through to
                ' Nothing.
                If r.Read() Then
                    Return GetClassFromReader(r)
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetRunningZenrirenTransitCategoryByVehicleno")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Delete through the interface removes rows by the Line_Id and Header_Id pair of t. A t of
    ''' Nothing makes the inner overload throw while reading its fields, and that comes back as -1.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassZenriRenTransitCategory) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).Delete
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                ' The inner overload does its own catching, so this catch mainly sees failures to
                ' open the connection.
                Return DeleteByLineIDHeaderID(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ DeleteByLineIDHeaderID")
        End Try
        ' -1 separates an exception from any count the delete statement reports.
        Return -1
    End Function
    ''' <summary>
    ''' 根据关联主表和详表记录删除
    ''' </summary>
    Public Function DeleteByLineIDHeaderID(sqlConn As SqlClient.SqlConnection, t As ClassZenriRenTransitCategory) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).Delete
        ' Both keys are trimmed and have their quotes doubled. Every row carrying that pair is
        ' deleted, so duplicates for one line go together.
        Try
            With t
                Dim cmdText As String = "delete from ZenriRenTransitCategory where Line_Id='" & EscapeSql(Trim(.Line_Id)) &
                    "' and Header_id='" & EscapeSql(Trim(.Header_Id)) & "'"
                ' The result is whatever SqlExecuteNonQuery returns for the statement; a pair with
                ' no rows deletes nothing.
                Return SqlExecuteNonQuery(sqlConn, cmdText)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ DeleteByLineIDHeaderID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' DeleteByFlag maps the interface's integer flag to the sn column of this table.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).DeleteByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes by sn alone, without checking state or related rows.
    ''' </summary>
    Public Function DeleteBySn(sqlConn As SqlClient.SqlConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).DeleteByFlag
        Try
            ' sn is an Integer, so concatenating it adds no quotes; an sn with no row deletes
            ' nothing.
            Dim cmdText As String = "delete from ZenriRenTransitCategory where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, cmdText)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' For the interface's GetClassByFlag, the integer flag is read as the row's sn.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, sn As Integer) As ClassZenriRenTransitCategory Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first joined row with this sn. It returns Nothing when no row matches, when its
    ''' detail or header row is missing because of the inner joins, or when mapping fails.
    ''' </summary>
    Public Function GetClassBySn(sqlConn As SqlClient.SqlConnection, sn As Integer) As ClassZenriRenTransitCategory Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).GetClassByFlag
        Try
            Dim cmdText As String = "SELECT     ZenriRenTransitCategory.*, FiveDetailData.* , fivedata.*  FROM         ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id" &
                " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                   " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id  where ZenriRenTransitCategory.sn=" & sn
            Using r = SqlGetReader(sqlConn, cmdText, "ClassZenriRenTransitCategoryManager_ GetClassBySn")
                ' Only the first row is read, even if the joins produced several for one sn.
                If r.Read Then
                    Return GetClassFromReader(r)
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The string overload of the flag lookup, keyed by Line_Id instead of sn.
    ''' </summary>
    Public Function GetClassByLineID(dbStr As String, lineID As String) As ClassZenriRenTransitCategory Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByLineID(sqlConn, lineID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetClassByLineID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up by Line_Id alone, ignoring Header_id, and returns the first row.
    ''' UpdateObjectByHeaderID relies on this to choose between inserting and updating, so one
    ''' Line_Id is treated as one transit record.
    ''' </summary>
    Public Function GetClassByLineID(sqlConn As SqlClient.SqlConnection, lineID As String) As ClassZenriRenTransitCategory Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).GetClassByFlag
        Try
            ' The Line_Id is trimmed before comparison, so stored values must not carry
            ' surrounding spaces to match.
            Dim cmdText As String = "SELECT     ZenriRenTransitCategory.*,FiveDetailData.* , fivedata.*  FROM         ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id" &
                " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                   " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id  where ZenriRenTransitCategory.Line_Id='" & EscapeSql(Trim(lineID)) & "'"
            Using r = SqlGetReader(sqlConn, cmdText, "GetClassByLineID")
                If r.Read Then
                    Return GetClassFromReader(r)
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetClassByLineID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' For the interface's GetListByFlag, the string flag is read as the project name.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, rec_Name As String) As List(Of ClassZenriRenTransitCategory) Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).GetListByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByRec_Name(sqlConn, rec_Name)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetListByRec_Name")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据项目名查找全部
    ''' </summary>
    Public Function GetListByRec_Name(sqlConn As SqlClient.SqlConnection, rec_Name As String) As List(Of ClassZenriRenTransitCategory) Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).GetListByFlag
        ' The trimmed name is wrapped in % on both sides, so any rec_Name containing it matches;
        ' for example AB matches xABy. An empty name matches every joined row.
        Try
            Dim cmdText As String = "SELECT     ZenriRenTransitCategory.*,FiveDetailData.* , fivedata.*  FROM         ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id" &
                " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                   " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id  where ZenriRenTransitCategory.rec_Name like '%" & EscapeSql(Trim(rec_Name)) & "%'"
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdText, "GetListByRec_Name")
                Dim t As ClassZenriRenTransitCategory
                Dim list As New List(Of ClassZenriRenTransitCategory)
                While reader.Read
                    t = GetClassFromReader(reader)
                    ' Unmappable rows are skipped, so the list holds only complete objects.
                    If Not t Is Nothing Then list.Add(t)
                End While
                ' Returning inside Using closes the reader first, and an empty list means no
                ' project name contained the text.
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetListByRec_Name")
        End Try
        Return Nothing
    End Function

    Public Function GetListByStateNotUse(dbStr As String, CurrentState As Integer) As List(Of ClassZenriRenTransitCategory) Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByStateNotUse(sqlConn As SqlClient.SqlConnection, flag As Integer) As List(Of ClassZenriRenTransitCategory) Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for a single insert; an open failure gives -1.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassZenriRenTransitCategory) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).Insert
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts t as a new row with every column except sn, so any sn already set on t is not sent.
    ''' Unlike Update, string values here are not trimmed before their quotes are doubled.
    ''' </summary>
    Public Function Insert(sqlConn As SqlClient.SqlConnection, t As ClassZenriRenTransitCategory) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).Insert
        Try
            With t
                ' The column list order must match the VALUES order exactly. Dates go through
                ' ToSqlDateText and are quoted, CurrentState and TransitType are unquoted numbers,
                ' and isTransitStart is the Boolean's text True or False inside quotes.
                Dim cmdText As String = "INSERT INTO ZenriRenTransitCategory " &
                " (rec_Name, doc_number, Line_Id, Header_id, InTransitCarrier, InTransitDate, InTransitUnloadDate, InTransitUnloadMan, InTransitUnloadImei, TransitCarrier, " &
                "  TransitStoreDate, TransitStoreMan, TransitStoreImei, OutTransitCarrier, OutTransitDate, " &
                " OutTransitMan, OutTransitImei, OutTransitVehicleNo,OutTransitTerminalid,StationUnloadDate, StationUnloadMan, " &
                " StationUnloadImei, CurrentState, TransitType, createDate, isTransitStart) " &
                " VALUES  ('" & EscapeSql(.rec_Name) & "','" & EscapeSql(.doc_number) & "','" & EscapeSql(.Line_Id) & "','" & EscapeSql(.Header_Id) & "','" & EscapeSql(.InTransitCarrier) & "','" &
                        ToSqlDateText(.InTransitDate) & "','" & ToSqlDateText(.InTransitUnloadDate) & "','" & EscapeSql(.InTransitUnloadMan) & "','" & EscapeSql(.InTransitUnloadImei) & "','" & EscapeSql(.TransitCarrier) & "'," &
                        "'" & ToSqlDateText(.TransitStoreDate) & "','" & EscapeSql(.TransitStoreMan) & "','" & EscapeSql(.TransitStoreImei) & "','" & EscapeSql(.OutTransitCarrier) & "','" & ToSqlDateText(.OutTransitDate) & "'," &
                        "'" & EscapeSql(.OutTransitMan) & "','" & EscapeSql(.OutTransitImei) & "','" & EscapeSql(.OutTransitVehicleNo) & "','" & EscapeSql(.OutTransitTerminalid) & "','" &
                        ToSqlDateText(.StationUnloadDate) & "','" & EscapeSql(.StationUnloadMan) & "'," &
                        "'" & EscapeSql(.StationUnloadImei) & "'," & .currentState & "," & .TransitType & ",'" & ToSqlDateText(.createDate) & "','" & .isTransitStart & "')"
                ' Returns whatever SqlExecuteNonQuery gives for the insert, or -1 after a logged
                ' exception.
                Return SqlExecuteNonQuery(sqlConn, cmdText)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 不存在则添加，存在则更新
    ''' </summary>
    Public Function UpdateObjectByHeaderID(dbStr As String, fivd As ClassFiveData,
                            fde As ClassFiveDetailData,
                            carrier As String, oprMan As String, tidImei As String,
                                           transitType As WindowsControlLibrary.Mapx.EnumMapxZoneType,
                                           currentState As EnumFiveDataState, inTransitDate As Date,
                                           Optional OutTransitVehicleNo As String = "",
                                           Optional OutTransitTerminalid As String = "") As Integer
        ' The optional vehicle number and terminal id default to empty text and are used only when
        ' currentState is StationIsLoadOver.
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                ' Every argument is passed through unchanged, so the state rules live in the
                ' connection overload alone.
                Return UpdateObjectByHeaderID(sqlConn, fivd, fde, carrier, oprMan, tidImei, transitType, currentState, inTransitDate, OutTransitVehicleNo, OutTransitTerminalid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ UpdateObjectByHeaderID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 不存在则添加，存在则更新,需要当前状态
    ''' </summary>
    Public Function UpdateObjectByHeaderID(sqlConn As SqlClient.SqlConnection, fivd As ClassFiveData,
                            fde As ClassFiveDetailData,
                            carrier As String, oprMan As String, tidImei As String,
                                           transitType As WindowsControlLibrary.Mapx.EnumMapxZoneType,
                                           currentState As EnumFiveDataState, inTransitDate As Date,
                                           Optional OutTransitVehicleNo As String = "",
                                           Optional OutTransitTerminalid As String = "") As Integer

        ' Returns 1 without writing when the state needs no change for an existing or missing
        ' record. Otherwise it returns the insert or update result, or -1 for unlisted states and
        ' failures.
        Try
            ' Despite the method's name, the existing record is found by fde.Line_Id.
            ' GetClassByLineID returns Nothing both when no row matches and when its own query or
            ' mapping fails, and either way the not-found branches below run.
            Dim obj = GetClassByLineID(sqlConn, fde.Line_Id)
            ' The state decides which group of columns this step fills. States not listed fall to
            ' Case Else, write nothing, and the method ends with -1.
            Select Case currentState
                ' These are arrival states at the transit yard. The first call creates the record
                ' with the in-transit fields; a record that already exists is left untouched and 1
                ' is returned, so repeated scans still count as success.
                Case EnumFiveDataState.InTransitWaitForSealing, EnumFiveDataState.InTransitIsSealed, EnumFiveDataState.InTransitWaitForOut
                    ' Creating only when absent keeps one record per Line_Id for these states.
                    If obj Is Nothing Then
                        obj = New ClassZenriRenTransitCategory
                        With obj
                            .rec_Name = fivd.Rcv_Name
                            .doc_number = fivd.Doc_Number
                            .Line_Id = fde.Line_Id
                            .Header_Id = fde.Header_Id
                            .InTransitCarrier = carrier
                            .InTransitDate = inTransitDate
                            ' InTransitUnloadDate and createDate take the current clock time,
                            ' while InTransitDate comes from the caller.
                            .InTransitUnloadDate = Now
                            .InTransitUnloadMan = oprMan
                            .InTransitUnloadImei = tidImei

                            ' Out-transit, store and station fields keep their defaults here and
                            ' are written by later states.
                            .TransitType = transitType
                            .createDate = Now
                            .currentState = currentState
                        End With
                        ' Insert reports the row count or -1, and sn is not sent.
                        Return Insert(sqlConn, obj)
                    Else
                        ' 1 stands for success without a write, the same value a one-row insert
                        ' would report.
                        Return 1
                    End If
                ' These are storage states. When no arrival was recorded, one insert fills both
                ' the in-transit and the transit-store fields with the same carrier, operator,
                ' device id and time. Otherwise only the store fields and state of the existing
                ' row change.
                Case EnumFiveDataState.StationIsUnloadOver, EnumFiveDataState.SystemArchive, EnumFiveDataState.InTransitWaitForStore
                    If obj Is Nothing Then
                        obj = New ClassZenriRenTransitCategory
                        With obj
                            .rec_Name = fivd.Rcv_Name
                            .doc_number = fivd.Doc_Number
                            .Line_Id = fde.Line_Id
                            .Header_Id = fde.Header_Id
                            .InTransitCarrier = carrier
                            .InTransitDate = inTransitDate
                            .InTransitUnloadDate = Now
                            .InTransitUnloadMan = oprMan
                            .InTransitUnloadImei = tidImei

                            .TransitType = transitType
                            .createDate = Now
                            .currentState = currentState
                            ' The store fields reuse carrier, oprMan and tidImei, so for a record
                            ' created here the arrival and storage stamps are identical.
                            .TransitCarrier = carrier
                            .TransitStoreDate = Now
                            .TransitStoreMan = oprMan
                            .TransitStoreImei = tidImei
                        End With
                        Return Insert(sqlConn, obj)
                    Else
                        ' Updating by obj.sn targets exactly the row found above. The carrier,
                        ' operator and device text is trimmed and quote-doubled as in Update.
                        Dim cmdText As String = "UPDATE    ZenriRenTransitCategory  SET TransitCarrier ='" & EscapeSql(Trim(carrier)) &
                        "', TransitStoreDate ='" & ToSqlDateText(Now) & "', TransitStoreMan ='" & EscapeSql(Trim(oprMan)) &
                        "', TransitStoreImei ='" & EscapeSql(Trim(tidImei)) & "' , CurrentState =" & currentState & " where sn=" & obj.sn
                        Return SqlExecuteNonQuery(sqlConn, cmdText)
                    End If

                ' This is dispatch. Only an existing record is updated, setting the out-transit
                ' fields, vehicle, terminal, isTransitStart and state. With no record there is no
                ' Else, so nothing is written and -1 is returned.
                Case EnumFiveDataState.StationIsLoadOver
                    If Not obj Is Nothing Then
                        Dim cmdText As String = "UPDATE    ZenriRenTransitCategory  SET OutTransitCarrier ='" & EscapeSql(Trim(carrier)) &
                        "', OutTransitDate ='" & ToSqlDateText(Now) & "', OutTransitMan ='" & EscapeSql(Trim(oprMan)) &
                        "', OutTransitImei ='" & EscapeSql(Trim(tidImei)) &
                        "',OutTransitVehicleNo='" & EscapeSql(Trim(OutTransitVehicleNo)) & "' ,OutTransitTerminalid='" & EscapeSql(Trim(OutTransitTerminalid)) &
                        "', isTransitStart='" & True &
                        "', CurrentState =" & currentState & "  where sn=" & obj.sn
                        ' OutTransitDate is stamped with the current time, not with any date from
                        ' the caller.
                        Return SqlExecuteNonQuery(sqlConn, cmdText)
                    End If
                ' Station unloading stamps the station fields on an existing record. Without one
                ' it returns 1 and inserts nothing, so a line never seen at the transit yard gets
                ' no record here.
                Case EnumFiveDataState.StationIsUnloaded
                    If Not obj Is Nothing Then
                        Dim cmdText As String = "UPDATE    ZenriRenTransitCategory  SET StationUnloadDate ='" & ToSqlDateText(Now) &
                        "', StationUnloadMan ='" & EscapeSql(Trim(oprMan)) &
                        "', StationUnloadImei ='" & EscapeSql(Trim(tidImei)) &
                        "', CurrentState =" & currentState & " where sn=" & obj.sn
                        Return SqlExecuteNonQuery(sqlConn, cmdText)
                    Else
                        Return 1
                    End If
                ' These states change only CurrentState, and the carrier, operator and device
                ' arguments are ignored.
                Case EnumFiveDataState.FiveDoc, EnumFiveDataState.StationIsAck, EnumFiveDataState.StationSpecialShipment
                    If Not obj Is Nothing Then
                        Dim cmdText As String = "UPDATE    ZenriRenTransitCategory  SET CurrentState =" & currentState &
                       " where sn=" & obj.sn
                        Return SqlExecuteNonQuery(sqlConn, cmdText)
                    Else
                        Return 1
                    End If
                ' Includes StationIsLoading and any other state not listed, which reach the final
                ' -1.
                Case Else
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ UpdateObjectByHeaderID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for one full-row update; an open failure gives -1.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassZenriRenTransitCategory) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).Update
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Overwrites every column of the row whose sn equals t.sn, including Line_Id and Header_id,
    ''' with t's values trimmed and quote-doubled. t needs the sn read back by GetClassFromReader,
    ''' since Insert never sets it, and an sn with no row changes nothing.
    ''' </summary>
    Public Function Update(sqlConn As SqlClient.SqlConnection, t As ClassZenriRenTransitCategory) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).Update
        Try
            With t
                Dim cmdText As String = "UPDATE    ZenriRenTransitCategory  SET rec_Name ='" & EscapeSql(Trim(.rec_Name)) & "', doc_number ='" & EscapeSql(Trim(.doc_number)) & "', Line_Id ='" & EscapeSql(Trim(.Line_Id)) &
                    "', Header_id ='" & EscapeSql(Trim(.Header_Id)) & "', InTransitCarrier ='" & EscapeSql(Trim(.InTransitCarrier)) & "', InTransitDate ='" & ToSqlDateText(.InTransitDate) &
                     "', InTransitUnloadDate ='" & ToSqlDateText(.InTransitUnloadDate) & "', InTransitUnloadMan ='" & EscapeSql(Trim(.InTransitUnloadMan)) &
                      "', InTransitUnloadImei ='" & EscapeSql(Trim(.InTransitUnloadImei)) & "', TransitCarrier ='" & EscapeSql(Trim(.TransitCarrier)) &
                              "', TransitStoreDate ='" & ToSqlDateText(.TransitStoreDate) & "', TransitStoreMan ='" & EscapeSql(Trim(.TransitStoreMan)) &
                               "', TransitStoreImei ='" & EscapeSql(Trim(.TransitStoreImei)) & "', OutTransitCarrier ='" & EscapeSql(Trim(.OutTransitCarrier)) &
                       "', OutTransitDate ='" & ToSqlDateText(.OutTransitDate) & "', OutTransitMan ='" & EscapeSql(Trim(.OutTransitMan)) &
                      "', OutTransitImei ='" & EscapeSql(Trim(.OutTransitImei)) & "', OutTransitVehicleNo='" & EscapeSql(Trim(.OutTransitVehicleNo)) &
                       "' ,OutTransitTerminalid='" & EscapeSql(Trim(.OutTransitTerminalid)) & "' , StationUnloadDate ='" & ToSqlDateText(.StationUnloadDate) &
                       "', StationUnloadMan ='" & EscapeSql(Trim(.StationUnloadMan)) & "', StationUnloadImei ='" & EscapeSql(Trim(.StationUnloadImei)) & "', CurrentState =" & .currentState &
                       ", TransitType =" & .TransitType & ", createDate ='" & ToSqlDateText(.createDate) & "',isTransitStart='" & .isTransitStart &
                       "' where sn=" & t.sn

                ' Returns whatever SqlExecuteNonQuery reports, or -1 after a logged exception.
                Return SqlExecuteNonQuery(sqlConn, cmdText)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ Update")
        End Try
        Return -1
    End Function



    ''' <summary>
    ''' Opens a connection for the filtered lookup below; failures give Nothing.
    ''' </summary>
    Public Function GetLoadOverFromTransit(dbStr As String, projName As String, bladeName As String, machineModel As String) As List(Of ClassZenriRenTransitCategory)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetLoadOverFromTransit(sqlConn, projName, bladeName, machineModel)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLoadOverFromTransit")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取在中转场装完，正等待装车的物件
    ''' </summary>
    ''' <param name="sqlConn">数据库连接</param>
    ''' <param name="projName">项目名</param>
    ''' <param name="bladeName">叶片型号</param>
    ''' <param name="machineModel">机型</param>
    Public Function GetLoadOverFromTransit(sqlConn As SqlClient.SqlConnection, projName As String, bladeName As String, machineModel As String) As List(Of ClassZenriRenTransitCategory)
        ' Returns detail lines of one project, blade model and machine model whose isTransitStart
        ' is true but whose state is no longer StationIsLoadOver. In this class only the dispatch
        ' updates set isTransitStart to true, so these are lines that passed a dispatch step and
        ' then changed state.
        Try
            ' This join matches FiveDetailData on line_id only, not also on Header_id as the other
            ' queries do. Project, blade and machine model are compared exactly rather than with
            ' LIKE, and the state number is sent inside quotes here.
            Dim cmdTxt As String = "SELECT     ZenriRenTransitCategory.*,FiveDetailData.* ,fiveData.* " &
                 "FROM         ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.line_id = FiveDetailData.line_id  " &
                 "INNER JOIN FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id " &
                 " where ZenriRenTransitCategory.rec_Name='" & EscapeSql(Trim(projName)) & "' and FiveDetailData.blade_model='" & EscapeSql(Trim(bladeName)) &
                "' and FiveDetailData.machine_model='" & EscapeSql(Trim(machineModel)) & "' and ZenriRenTransitCategory.isTransitStart='true' and ZenriRenTransitCategory.currentstate<>'" & EnumFiveDataState.StationIsLoadOver & "'"

            ' An empty list means no line qualifies, while Nothing means the query failed.
            Dim sl As New List(Of ClassZenriRenTransitCategory)
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetLoadOverFromTransit")
                Dim t As ClassZenriRenTransitCategory
                While reader.Read
                    t = GetClassFromReader(reader)
                    If Not t Is Nothing Then
                        sl.Add(t)
                    End If
                End While
            End Using
            ' Reached after the reader is closed, with unmappable rows already skipped.
            Return sl
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLoadOverFromTransit")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for the state update below; failures give -1.
    ''' </summary>
    Public Function UpdateStateByLineID(dbStr As String, currentState As EnumFiveDataState, lineID As String, oprMan As String, oprImei As String, carrierName As String) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateStateByLineID(sqlConn, currentState, lineID, oprMan, oprImei, carrierName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ UpdateStateByLineID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 根据line_id更新中转标识表的状态
    ''' </summary>
    ''' <param name="currentState">状态</param>
    ''' <param name="lineID">详表id</param>
    ''' <param name="carrierName">承运商</param>
    ''' <returns>0失败，！0成功</returns>
    Public Function UpdateStateByLineID(sqlConn As SqlClient.SqlConnection, currentState As EnumFiveDataState, lineID As String, oprMan As String, oprImei As String, carrierName As String) As Integer
        ' Updates by Line_Id alone, so every row with that line id changes, and it never inserts.
        ' For each state it writes one group of stamp columns with the current time plus the new
        ' state; states not listed write nothing and return -1.
        Try
            Dim cmdText As String = ""
            Select Case currentState
                ' InTransitIsSealed writes the same columns as the waiting states below.
                ' InTransitDate and InTransitUnloadDate both become the current time, and the
                ' in-transit carrier is replaced.
                Case EnumFiveDataState.InTransitIsSealed
                    cmdText = "UPDATE    ZenriRenTransitCategory  SET InTransitCarrier ='" & EscapeSql(Trim(carrierName)) &
                        "', InTransitDate ='" & ToSqlDateText(Now) & "', InTransitUnloadDate ='" & ToSqlDateText(Now) &
                        "', InTransitUnloadMan ='" & EscapeSql(Trim(oprMan)) &
                        "', InTransitUnloadImei ='" & EscapeSql(Trim(oprImei)) & "', CurrentState =" & currentState & " where Line_Id='" & EscapeSql(Trim(lineID)) & "'"
                    Return SqlExecuteNonQuery(sqlConn, cmdText)
                ' SystemArchive stamps only the store fields. Unlike UpdateObjectByHeaderID,
                ' TransitCarrier is not touched, and carrierName goes unused.
                Case EnumFiveDataState.SystemArchive
                    cmdText = "UPDATE    ZenriRenTransitCategory  SET TransitStoreDate ='" & ToSqlDateText(Now) &
                       "', TransitStoreMan ='" & EscapeSql(Trim(oprMan)) &
                       "', TransitStoreImei ='" & EscapeSql(Trim(oprImei)) & "', CurrentState =" & currentState & " where Line_Id='" & EscapeSql(Trim(lineID)) & "'"
                    Return SqlExecuteNonQuery(sqlConn, cmdText)
                Case EnumFiveDataState.InTransitWaitForSealing, EnumFiveDataState.InTransitWaitForOut
                    cmdText = "UPDATE    ZenriRenTransitCategory  SET InTransitCarrier ='" & EscapeSql(Trim(carrierName)) &
                      "', InTransitDate ='" & ToSqlDateText(Now) & "', InTransitUnloadDate ='" & ToSqlDateText(Now) &
                      "', InTransitUnloadMan ='" & EscapeSql(Trim(oprMan)) &
                      "', InTransitUnloadImei ='" & EscapeSql(Trim(oprImei)) & "', CurrentState =" & currentState & " where Line_Id='" & EscapeSql(Trim(lineID)) & "'"
                    Return SqlExecuteNonQuery(sqlConn, cmdText)
                ' StationIsLoading is handled here but not in UpdateObjectByHeaderID. The vehicle
                ' number and terminal id are not written by this method, so they keep their
                ' earlier values.
                Case EnumFiveDataState.StationIsLoadOver, EnumFiveDataState.StationIsLoading
                    cmdText = "UPDATE    ZenriRenTransitCategory  SET OutTransitCarrier ='" & EscapeSql(Trim(carrierName)) &
                     "', OutTransitDate ='" & ToSqlDateText(Now) & "', OutTransitMan ='" & EscapeSql(Trim(oprMan)) &
                     "', OutTransitImei ='" & EscapeSql(Trim(oprImei)) &
                     "',isTransitStart='" & True &
                      "', CurrentState =" & currentState & " where Line_Id='" & EscapeSql(Trim(lineID)) & "'"
                    Return SqlExecuteNonQuery(sqlConn, cmdText)
                ' Writes the same columns as SystemArchive, and carrierName is unused here too.
                Case EnumFiveDataState.StationIsUnloadOver, EnumFiveDataState.InTransitWaitForStore
                    cmdText = "UPDATE    ZenriRenTransitCategory  SET TransitStoreDate ='" & ToSqlDateText(Now) &
                        "', TransitStoreMan ='" & EscapeSql(Trim(oprMan)) &
                        "', TransitStoreImei ='" & EscapeSql(Trim(oprImei)) & "', CurrentState =" & currentState & " where Line_Id='" & EscapeSql(Trim(lineID)) & "'"
                    Return SqlExecuteNonQuery(sqlConn, cmdText)
                ' Stamps the station unload fields; carrierName is unused.
                Case EnumFiveDataState.StationIsUnloaded
                    cmdText = "UPDATE    ZenriRenTransitCategory  SET StationUnloadDate ='" & ToSqlDateText(Now) &
                        "', StationUnloadMan ='" & EscapeSql(Trim(oprMan)) &
                        "', StationUnloadImei ='" & EscapeSql(Trim(oprImei)) &
                        "', CurrentState =" & currentState & " where Line_Id='" & EscapeSql(Trim(lineID)) & "'"
                    Return SqlExecuteNonQuery(sqlConn, cmdText)
                ' An unlisted state leaves cmdText empty and nothing runs.
                Case Else
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ UpdateStateByLineID")
        End Try
        ' -1 here means either an unlisted state or a logged exception.
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for the serial lookup; failures give Nothing.
    ''' </summary>
    Public Function GetCategoryBySerialNumberExact(dbStr As String, serialNumber As String) As List(Of ClassZenriRenTransitCategory)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetCategoryBySerialNumberExact(sqlConn, serialNumber)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCategoryBySerialNumberExact")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 精确搜索序列号
    ''' </summary>
    Public Function GetCategoryBySerialNumberExact(sqlConn As SqlClient.SqlConnection, serialNumber As String) As List(Of ClassZenriRenTransitCategory)

        ' Compares serial numbers exactly after trimming. The result is a list because several
        ' category rows can join to detail lines sharing one serial.
        Try
            Dim cmdTxt As String = "SELECT ZenriRenTransitCategory.* ,FiveDetailData.* , fivedata.*  FROM  ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id" &
                " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                   " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id " &
                           " WHERE  " &
                           "(FiveDetailData.Serial_Number='" & EscapeSql(Trim(serialNumber)) & "')"


            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetCategoryBySerialNumberExact")
                Dim t As ClassZenriRenTransitCategory
                Dim list As New List(Of ClassZenriRenTransitCategory)
                While reader.Read
                    t = GetClassFromReader(reader)
                    If Not t Is Nothing Then list.Add(t)
                End While
                ' An empty list means no detail line carries that serial.
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCategoryBySerialNumberExact")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Opens a connection for the document lookup; failures give Nothing.
    ''' </summary>
    Public Function GetCategoryByDocNumExact(dbStr As String, docNum As String) As ClassZenriRenTransitCategory
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetCategoryByDocNumExact(sqlConn, docNum)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCategoryByDocNumExact")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' docNum has its quotes doubled but is not trimmed, so surrounding spaces are part of the
    ''' match.
    ''' </summary>
    Public Function GetCategoryByDocNumExact(sqlConn As SqlClient.SqlConnection, docNum As String) As ClassZenriRenTransitCategory
        Try
            Dim cmdTxt As String = "SELECT     ZenriRenTransitCategory.*  ,FiveDetailData.* , fivedata.*  FROM         ZenriRenTransitCategory   INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id " &
                               " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                                  " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id  where  ZenriRenTransitCategory.doc_number='" & EscapeSql(docNum) & "'"

            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetCategoryByCategoryVnoDocNumExact")
                ' The Return on the first pass means only the first matching row is ever read. An
                ' empty result, or a row that fails to map, gives Nothing.
                While reader.Read

                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCategoryByDocNumExact")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the vehicle and document lookup; failures give Nothing.
    ''' </summary>
    Public Function GetCategoryByCategoryVnoDocNumExact(dbStr As String, vno As String, docNum As String) As ClassZenriRenTransitCategory
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetCategoryByCategoryVnoDocNumExact(sqlConn, vno, docNum)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCategoryByCategoryVnoDocNumExact")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches the outgoing vehicle number stored in the category row. The inner join with Vehicle
    ''' on OutTransitTerminalid also requires a Vehicle row with that TerminalID, so records without
    ''' a matching terminal are never found, and Vehicle columns are not selected.
    ''' </summary>
    Public Function GetCategoryByCategoryVnoDocNumExact(sqlConn As SqlClient.SqlConnection, vno As String, docNum As String) As ClassZenriRenTransitCategory
        Try
            Dim cmdTxt As String = "SELECT     ZenriRenTransitCategory.*  ,FiveDetailData.* , fivedata.*  FROM         ZenriRenTransitCategory INNER JOIN  Vehicle ON ZenriRenTransitCategory.OutTransitTerminalid = Vehicle.TerminalID  " &
                " INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id " &
                               " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                  " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id  where ZenriRenTransitCategory.OutTransitVehicleNo='" & EscapeSql(vno) &
                                "' and ZenriRenTransitCategory.doc_number='" & EscapeSql(docNum) & "'"

            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetCategoryByCategoryVnoDocNumExact")
                While reader.Read

                    ' Only the first row is read; Nothing when none matches.
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCategoryByCategoryVnoDocNumExact")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取车辆车号点击收货中的标识对象通过车牌
    ''' </summary>
    ''' <param name="vno">车牌号</param>
    Public Function GetCategoryByVehicleVnoDocNumExact(dbStr As String, vno As String, docNum As String) As ClassZenriRenTransitCategory
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetCategoryByVehicleVnoDocNumExact(sqlConn, vno, docNum)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCategoryByVehicleVnoDocNumExact")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Here vno is compared with the vehicleno of the Vehicle row whose TerminalID equals the
    ''' record's OutTransitTerminalid, not with the OutTransitVehicleNo saved at dispatch.
    ''' </summary>
    Public Function GetCategoryByVehicleVnoDocNumExact(sqlConn As SqlClient.SqlConnection, vno As String, docNum As String) As ClassZenriRenTransitCategory
        Try
            Dim cmdTxt As String = "SELECT     ZenriRenTransitCategory.*  ,FiveDetailData.* , fivedata.*  FROM         ZenriRenTransitCategory INNER JOIN  Vehicle ON ZenriRenTransitCategory.OutTransitTerminalid = Vehicle.TerminalID  " &
                " INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id " &
                               " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                  " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id  where vehicle.vehicleno='" & EscapeSql(vno) &
                                "' and ZenriRenTransitCategory.doc_number='" & EscapeSql(docNum) & "'"
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetCategoryByVehicleVnoDocNumExact")
                While reader.Read
                    ' Returns on the first row, so at most one record comes back even if several
                    ' share the document number.
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCategoryByVehicleVnoDocNumExact")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the scanned-code lookup; failures give Nothing.
    ''' </summary>
    Public Function GetCategoryBySerialNumberForQRCode(dbStr As String, serialNumber As String) As List(Of ClassZenriRenTransitCategory)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetCategoryBySerialNumberForQRCode(sqlConn, serialNumber)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCategoryBySerialNumberForQRCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据序列号二维码查找
    ''' </summary>
    Public Function GetCategoryBySerialNumberForQRCode(sqlConn As SqlClient.SqlConnection, serialNumber As String) As List(Of ClassZenriRenTransitCategory)

        ' charindex(serial_number, scanned text) > 0 selects rows whose serial occurs anywhere
        ' inside the scanned text, so extra data around the serial still matches. For example,
        ' scanned text X-12345-Y matches serial 12345. The text is not trimmed.
        Try
            Dim cmdTxt As String = "SELECT ZenriRenTransitCategory.*  ,FiveDetailData.*, fivedata.* " &
                                  " FROM  ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id" &
                " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                   " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id " &
                 " WHERE   charindex( fivedetaildata.serial_number ,'" & EscapeSql(serialNumber) & "' )>0"

            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetCategoryBySerialNumberForQRCode")
                Dim t As ClassZenriRenTransitCategory
                Dim list As New List(Of ClassZenriRenTransitCategory)
                While reader.Read
                    t = GetClassFromReader(reader)
                    If Not t Is Nothing Then list.Add(t)
                End While
                ' A scan that contains several serials can return several lines.
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCategoryBySerialNumberForQRCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据projectName和状态查找全部,web专用，带入类型
    ''' </summary>
    Public Function GetListByProjectNameState(dbStr As String, projectName As String, currentState As EnumFiveDataState, TransitType As WindowsControlLibrary.Mapx.EnumMapxZoneType) As List(Of ClassZenriRenTransitCategory)
        ' Opens a connection for the project, state and type search; failures give Nothing.
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByProjectNameState(sqlConn, projectName, currentState, TransitType)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetListByProjectNameState")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches rec_Name by substring, and CurrentState and TransitType exactly, both as unquoted
    ''' numbers.
    ''' </summary>
    Public Function GetListByProjectNameState(sqlConn As SqlClient.SqlConnection, projectName As String, currentState As EnumFiveDataState, TransitType As WindowsControlLibrary.Mapx.EnumMapxZoneType) As List(Of ClassZenriRenTransitCategory)
        Try
            Dim cmdText As String = "SELECT ZenriRenTransitCategory.*  ,FiveDetailData.* , fivedata.*  FROM  ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id" &
                " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                   " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id " &
                 " WHERE   ZenriRenTransitCategory.rec_Name like '%" & EscapeSql(Trim(projectName)) & "%' and ZenriRenTransitCategory.CurrentState=" & currentState & " and ZenriRenTransitCategory.TransitType=" & TransitType

            ' The text passed to SqlGetReader reuses the GetListByRec_Name label, while exceptions
            ' here are still logged under this method's own name.
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdText, "GetListByRec_Name")
                Dim t As ClassZenriRenTransitCategory
                Dim list As New List(Of ClassZenriRenTransitCategory)
                While reader.Read
                    t = GetClassFromReader(reader)
                    If Not t Is Nothing Then list.Add(t)
                End While
                ' An empty list means nothing matched all three conditions.
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetListByProjectNameState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据projectName和状态查找全部,不带入类型
    ''' </summary>
    Public Function GetListByProjectNameState(dbStr As String, projectName As String, currentState As EnumFiveDataState) As List(Of ClassZenriRenTransitCategory)
        ' Opens a connection for the project and state search without type; failures give Nothing.
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByProjectNameState(sqlConn, projectName, currentState)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetListByProjectNameState")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Works like the overload above but without the TransitType condition, so rows of every
    ''' transit type in that state are returned.
    ''' </summary>
    Public Function GetListByProjectNameState(sqlConn As SqlClient.SqlConnection, projectName As String, currentState As EnumFiveDataState) As List(Of ClassZenriRenTransitCategory)

        Try
            Dim cmdText As String = "SELECT ZenriRenTransitCategory.*  ,FiveDetailData.* , fivedata.*  FROM  ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id" &
                " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                   " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id " &
                 " WHERE   ZenriRenTransitCategory.rec_Name like '%" & EscapeSql(Trim(projectName)) & "%' and ZenriRenTransitCategory.CurrentState=" & currentState

            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdText, "GetListByRec_Name")
                Dim t As ClassZenriRenTransitCategory
                Dim list As New List(Of ClassZenriRenTransitCategory)
                While reader.Read
                    t = GetClassFromReader(reader)
                    If Not t Is Nothing Then list.Add(t)
                End While
                ' Unmappable rows are skipped, as in every list reader here.
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetListByProjectNameState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据projectName和状态查找全部,带入类型和用户
    ''' </summary>
    Public Function GetListByProjectNameStateUsername(dbStr As String, projectName As String, currentState As EnumFiveDataState, TransitType As WindowsControlLibrary.Mapx.EnumMapxZoneType, userName As String) As List(Of ClassZenriRenTransitCategory)
        ' Opens a connection for the account-restricted search; failures give Nothing.
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByProjectNameStateUsername(sqlConn, projectName, currentState, TransitType, userName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetListByProjectNameStateUsername")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The extra join to ZenrirenTransitAccount keeps only projects linked to the given account by
    ''' projectName. Each matching account row yields its own copy of a record.
    ''' </summary>
    Public Function GetListByProjectNameStateUsername(sqlConn As SqlClient.SqlConnection, projectName As String, currentState As EnumFiveDataState, TransitType As WindowsControlLibrary.Mapx.EnumMapxZoneType, userName As String) As List(Of ClassZenriRenTransitCategory)
        Try
            Dim cmdText As String = "SELECT     ZenriRenTransitCategory.*  , FiveDetailData.*, FiveData.* " &
                                 " FROM         ZenriRenTransitCategory INNER JOIN  ZenrirenTransitAccount ON ZenriRenTransitCategory.rec_Name = ZenrirenTransitAccount.projectName " &
                                 " INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id" &
                                  " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  INNER JOIN" &
                                  " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id " &
                                  " where ZenrirenTransitAccount.account='" & EscapeSql(Trim(userName)) & "'  and ZenriRenTransitCategory.rec_Name like '%" & EscapeSql(Trim(projectName)) & "%' and ZenriRenTransitCategory.CurrentState=" & currentState
            ' When TransitType is Mapx.EnumMapxZoneType.默认, no type condition is added and rows of
            ' every type are returned.
            If Not TransitType = Mapx.EnumMapxZoneType.默认 Then
                cmdText += " and ZenriRenTransitCategory.TransitType=" & TransitType
            End If
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdText, "GetListByProjectNameStateUsername")
                Dim t As ClassZenriRenTransitCategory
                Dim list As New List(Of ClassZenriRenTransitCategory)
                While reader.Read
                    t = GetClassFromReader(reader)
                    If Not t Is Nothing Then list.Add(t)
                End While
                ' The list can hold repeated records when the account table links the same project
                ' more than once.
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetListByProjectNameState")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 根据projectName和搜索类型查找
    ''' </summary>
    Public Function GetListByProjectNameSearchType(dbStr As String, projectName As String, searchType As EnumZenriRenTransitCategorySearchType, searchTxt As String, TransitType As WindowsControlLibrary.Mapx.EnumMapxZoneType, Optional st As Date = Nothing, Optional et As Date = Nothing, Optional userName As String = "") As List(Of ClassZenriRenTransitCategory)
        ' Passes the optional dates and userName through unchanged, so their defaults are the same
        ' in both overloads.
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByProjectNameSearchType(sqlConn, projectName, searchType, searchTxt, TransitType, st, et, userName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetListByProjectNameSearchType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the query in three layers. First comes a base selection by project substring, with an
    ''' account join when userName is given. Then a state and type filter is chosen by TransitType,
    ''' and finally one search condition is chosen by searchType. st and et are read only for the
    ''' 卸货时间 search.
    ''' </summary>
    Public Function GetListByProjectNameSearchType(sqlConn As SqlClient.SqlConnection, projectName As String, searchType As EnumZenriRenTransitCategorySearchType, searchTxt As String, TransitType As WindowsControlLibrary.Mapx.EnumMapxZoneType, Optional st As Date = Nothing, Optional et As Date = Nothing, Optional userName As String = "") As List(Of ClassZenriRenTransitCategory)

        Try
            Dim cmdText As String = "SELECT     ZenriRenTransitCategory.*, FiveDetailData.*, FiveData.* " &
                 " FROM         ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id  " &
                " INNER JOIN" &
                     " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id where ZenriRenTransitCategory.rec_Name like '%" & EscapeSql(Trim(projectName)) & "%' "

            ' userName must not be Nothing, since its Length is read directly and the exception
            ' would end in the catch with Nothing. A non-empty userName replaces the base query
            ' with one that also requires a ZenrirenTransitAccount row for that account.
            If userName.Length > 0 Then
                cmdText = "SELECT     ZenriRenTransitCategory.*, FiveDetailData.*, FiveData.* " &
                 " FROM   ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id" &
                " INNER JOIN " &
                     " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id INNER JOIN " &
                     " ZenrirenTransitAccount ON ZenriRenTransitCategory.rec_Name = ZenrirenTransitAccount.projectName  WHERE     (ZenriRenTransitCategory.rec_Name LIKE '%" & EscapeSql(Trim(projectName)) & "%') and ZenrirenTransitAccount.account='" & EscapeSql(Trim(userName)) & "'"
            End If

            Select Case TransitType
                ' For 出库在途 the whole query is rebuilt and the base is discarded. It joins
                ' ZenriRenTransitReceiveParty by FiveData.unload_id and matches projectName,
                ' untrimmed, against UNLOAD_TYPE instead of rec_Name. It keeps SystemArchive and
                ' FiveDoc states of this transit type and re-adds the account join when userName
                ' is given.
                Case Mapx.EnumMapxZoneType.出库在途
                    cmdText = "SELECT     ZenriRenTransitCategory.*, FiveDetailData.*, FiveData.* " &
                        " FROM         ZenriRenTransitCategory INNER JOIN  FiveDetailData ON ZenriRenTransitCategory.Line_Id = FiveDetailData.Line_Id" &
                        " AND ZenriRenTransitCategory.Header_id = FiveDetailData.Header_Id INNER JOIN " &
                        " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id INNER JOIN " &
                        " ZenriRenTransitReceiveParty ON FiveData.unload_id = ZenriRenTransitReceiveParty.unload_id " &
                        If(userName.Length > 0, " INNER JOIN ZenrirenTransitAccount ON ZenriRenTransitCategory.rec_Name = ZenrirenTransitAccount.projectName ", "") &
                        " where ZenriRenTransitReceiveParty.UNLOAD_TYPE  like '%" & EscapeSql(projectName) & "%'" &
                        " and  ( ZenriRenTransitCategory.CurrentState=" & EnumFiveDataState.SystemArchive &
                            " or  ZenriRenTransitCategory.CurrentState=" & EnumFiveDataState.FiveDoc & ") AND (ZenriRenTransitCategory.TransitType = " & TransitType & ") "
                    ' The account condition is appended after the rebuilt WHERE so that the later
                    ' search condition still follows a complete clause.
                    If userName.Length > 0 Then cmdText += " and ZenrirenTransitAccount.account='" & EscapeSql(Trim(userName)) & "'"
                ' 库内中转 appends to the base query: the unload-over, load-over or FiveDoc states,
                ' limited to this transit type.
                Case Mapx.EnumMapxZoneType.库内中转
                    cmdText += " and ( ZenriRenTransitCategory.CurrentState=" & EnumFiveDataState.StationIsUnloadOver &
                            " or ZenriRenTransitCategory.CurrentState=" & EnumFiveDataState.StationIsLoadOver &
                            " or  ZenriRenTransitCategory.CurrentState=" & EnumFiveDataState.FiveDoc & ") " &
                            "AND (ZenriRenTransitCategory.TransitType = " & TransitType & ") "
                ' 默认 accepts four states and adds no type filter. Any other TransitType adds
                ' neither, leaving only the base project and account conditions.
                Case Mapx.EnumMapxZoneType.默认
                    cmdText += " and ( ZenriRenTransitCategory.CurrentState=" & EnumFiveDataState.StationIsUnloadOver &
                            " or ZenriRenTransitCategory.CurrentState=" & EnumFiveDataState.StationIsLoadOver &
                            " or ZenriRenTransitCategory.CurrentState=" & EnumFiveDataState.SystemArchive &
                            " or  ZenriRenTransitCategory.CurrentState=" & EnumFiveDataState.FiveDoc & ")"
            End Select
            ' At most one search condition is added; a searchType without a case leaves findText
            ' empty and appends nothing.
            Dim findText As String = ""
            Select Case searchType
                Case EnumZenriRenTransitCategorySearchType.批次号
                    findText = " and FiveDetailData.Batch_Number like '%" & EscapeSql(Trim(searchTxt)) & "%'"
                Case EnumZenriRenTransitCategorySearchType.发货方
                    findText = " and FiveData.Send_Name like '%" & EscapeSql(Trim(searchTxt)) & "%'"
                Case EnumZenriRenTransitCategorySearchType.物料类型
                    ' searchTxt must not be Nothing for this case, because its Length is read
                    ' before parsing.
                    If searchTxt.Length > 0 Then
                        Dim categroyType As Integer
                        ' Filters only when searchTxt parses as an EnumZenriRenCategoryType, by
                        ' member name or number. The parsed value is stored as an Integer and
                        ' matched as text with LIKE, so 1 also matches category_Type values such
                        ' as 10 or 21. Empty or unparsable text adds no filter.
                        If [Enum].TryParse(Of EnumZenriRenCategoryType)(searchTxt, categroyType) Then
                            findText = " and FiveDetailData.category_Type like '%" & Trim(categroyType) & "%'"
                        End If
                    End If
                Case EnumZenriRenTransitCategorySearchType.物料名称
                    findText = " and FiveDetailData.item_desc like '%" & EscapeSql(Trim(searchTxt)) & "%'"
                Case EnumZenriRenTransitCategorySearchType.序列号
                    findText = " and FiveDetailData.Serial_Number like '%" & EscapeSql(Trim(searchTxt)) & "%'"
                Case EnumZenriRenTransitCategorySearchType.卸货时间
                    ' Both ends are inclusive. Omitted st or et default to Date's minimum value,
                    ' so the caller must pass both for this search.
                    findText = " and ZenriRenTransitCategory.TransitStoreDate>='" & ToSqlDateText(st) & "' and ZenriRenTransitCategory.TransitStoreDate<='" & ToSqlDateText(et) & "'"
            End Select
            ' Each fragment starts with and, which is why it can be appended last after every
            ' other condition.
            If findText.Length > 0 Then
                cmdText += findText
            End If
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdText, "GetListByProjectNameSearchType")
                Dim t As ClassZenriRenTransitCategory
                Dim list As New List(Of ClassZenriRenTransitCategory)
                While reader.Read
                    t = GetClassFromReader(reader)
                    If Not t Is Nothing Then list.Add(t)
                End While
                ' An empty list means the combined filters matched no rows.
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetListByProjectNameSearchType")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据reader写一个对象文本
    ''' </summary>
    Public Function GetClassFromReader(r As SqlClient.SqlDataReader) As ClassZenriRenTransitCategory Implements InterfaceSqlCommon(Of ClassZenriRenTransitCategory).GetClassFromReader
        ' Maps one reader row to a new object, reading category columns plus detail and header
        ' columns such as Require_Quantity, Serial_Number and send_Name. Every query in this class
        ' selects all three tables, so these names exist. A missing column, or a value such as a
        ' database NULL that does not convert to its property's type, throws; the catch logs it
        ' and returns Nothing, and the list builders skip such rows.
        Try
            Dim t As New ClassZenriRenTransitCategory
            With t
                ' Columns are read by name, so the order of these assignments does not matter.
                ' Where selected tables share a name, the first selected column, the category
                ' table's, is read.
                .createDate = r("createDate")
                .currentState = r("CurrentState")
                .doc_number = r("doc_number")
                .Header_Id = r("Header_id")
                .InTransitCarrier = r("InTransitCarrier")
                .InTransitDate = r("InTransitDate")
                .InTransitUnloadDate = r("InTransitUnloadDate")
                .InTransitUnloadImei = r("InTransitUnloadImei")
                .InTransitUnloadMan = r("InTransitUnloadMan")
                .Line_Id = r("Line_Id")
                .OutTransitCarrier = r("OutTransitCarrier")
                .OutTransitDate = r("OutTransitDate")
                .OutTransitImei = r("OutTransitImei")
                .OutTransitMan = r("OutTransitMan")
                .OutTransitVehicleNo = r("OutTransitVehicleNo")
                .OutTransitTerminalid = r("OutTransitTerminalid")
                .rec_Name = r("rec_Name")
                .sn = r("sn")
                .StationUnloadDate = r("StationUnloadDate")
                .StationUnloadImei = r("StationUnloadImei")
                .StationUnloadMan = r("StationUnloadMan")
                .TransitCarrier = r("TransitCarrier")
                .TransitStoreDate = r("TransitStoreDate")
                .TransitStoreImei = r("TransitStoreImei")
                .TransitStoreMan = r("TransitStoreMan")
                .TransitType = r("TransitType")
                ' From here on the values come from the joined detail and header tables, not from
                ' ZenriRenTransitCategory.
                .Require_Quantity = r("Require_Quantity")
                .Load_Amount = r("Load_Amount")
                .isTransitStart = r("isTransitStart")
                .machine_model = r("machine_model")
                .Batch_Number = r("Batch_Number")
                .category_Type = r("category_Type")
                .category_description = r("category_description")
                .Serial_Number = r("Serial_Number")
                .item_num = r("item_num")
                .item_desc = r("item_desc")
                .Send_Site_Name = r("Send_Site_Name")
                .send_Name = r("send_Name")
            End With
            ' A fresh object per row, so callers may change it without affecting other rows in a
            ' list.
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitCategoryManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Doubles every single quote so that a value can sit inside a quoted SQL literal; for example,
    ''' O'Neil becomes O''Neil. Other characters pass through unchanged, so % and _ still act as
    ''' wildcards in the LIKE conditions above.
    ''' </summary>
    Private Shared Function EscapeSql(value As String) As String
        Return Replace(value, "'", "''")
    End Function

End Class
End Namespace
