' Reads and updates shipment document rows (FiveData headers with FiveDetailData details), vehicle
' rows and daily-report sample rows in a SQL Server database, by building SQL text and running it
' through SqlGetReader, SqlExecuteNonQuery and GetFivedataListFilterd. Operations come in pairs:
' the overload taking a connection string opens a SqlConnection in a Using block and hands it to
' the overload taking an open connection, which does the work, so batch callers can reuse one
' connection. Text inputs are embedded as literals with single quotes doubled. Failures are logged
' through My.Application.Log and turned into a sentinel, Nothing for lists and -1 for counts, so
' callers must test the result rather than catch exceptions.
Imports System.Data.SqlClient


Namespace ZenriRen
Partial Public Class ClassZenriRenManager
    ''' <summary>
    ''' Used by GetFiveDataCountReport to look up contracts whose receiver name equals a project
    ''' name.
    ''' </summary>
    Private contractManager As ClassZenriRenContractManager = New ClassZenriRenContractManager
    Private groupManager As ClassGroupManager = New ClassGroupManager


#Region " ZenriRen Five Data"
    ''' <summary>
    ''' The inner overload catches its own query errors, so this Catch mainly sees failures to
    ''' construct or open the connection; either way the caller gets Nothing.
    ''' </summary>
    Public Function GetRcvNameListByCarrierUserName(ByVal dbStr As String, ByVal carrierUserName As String) As List(Of String)
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetRcvNameListByCarrierUserName(sqlConn, carrierUserName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRcvNameListByCarrierUserName")
        End Try



        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the distinct receiver names of headers whose Carrier_Name belongs to a carrier
    ''' linked to the given carrier user, leaving out headers with currentState 2. The user name is
    ''' trimmed and its quotes doubled, so " a'b " is matched as the literal 'a''b'.
    ''' </summary>
    Public Function GetRcvNameListByCarrierUserName(ByVal sqlConn As SqlClient.SqlConnection, ByVal carrierUserName As String) As List(Of String)
        Try
            Dim lst As List(Of String) = New List(Of String)
            Dim strSql As String = " SELECT DISTINCT FiveData.Rcv_Name " & _
            " FROM         FiveData INNER JOIN  " & _
            "  ZenrirenCarrier ON ZenrirenCarrier.carrier_name = FiveData.Carrier_Name INNER JOIN  " & _
            "  ZenrirenCarrierUser ON ZenrirenCarrierUser.Carrier_Id = ZenrirenCarrier.carrier_id " & _
            " WHERE     (FiveData.currentState <> 2) AND (ZenrirenCarrierUser.User_Name = '" & Replace(Trim(carrierUserName), "'", "''") & "')"

            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, strSql, "GetRcvNameListByCarrierUserName")
                Do While reader.Read()
                    ' The column value is converted implicitly to String; a NULL Rcv_Name throws,
                    ' and the whole call returns Nothing instead of a partial list.
                    lst.Add(reader("Rcv_Name"))
                Loop

            End Using
            ' No matching rows gives an empty list; Nothing means the query failed.
            Return lst
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRcvNameListByCarrierUserName")

        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' 更新五联单的开始时间，开始时间为五联单创建的时间
    ''' </summary>
    ''' <param name="docNum"></param>
    ''' <param name="dbStr"></param>
    ''' <remarks></remarks>
    Public Function UpdateFiveDataBeginDateByDocNum(ByVal dbStr As String, ByVal docNum As String) As Integer
        ' Returns the affected row count from the inner overload, or -1 when the connection cannot
        ' be opened.
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateFiveDataBeginDateByDocNum(sqlConn, docNum)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDataBeginDateByDocNum")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 更新五联单的开始时间，开始时间为五联单创建的时间
    ''' </summary>
    ''' <param name="docNum"></param>
    ''' <param name="sqlConn"></param>
    ''' <remarks></remarks>
    Public Function UpdateFiveDataBeginDateByDocNum(ByVal sqlConn As SqlClient.SqlConnection, ByVal docNum As String) As Integer
        Try
            ' Copies createDate into beginDate on every header with this document number; the
            ' result is the affected row count, so 0 means no header matched.
            Dim strSql As String = "update FiveData set beginDate=createDate where Doc_Number='" & Replace(Trim(docNum), "'", "''") & "'"
            Return SqlExecuteNonQuery(sqlConn, strSql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDataBeginDateByDocNum")
        End Try

        Return -1
    End Function
    Public Function UpdateFiveDataRunStateByDocNum(ByVal dbStr As String, ByVal docNum As String, ByVal runState As EnumFiveDataState) As Integer
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateFiveDataRunStateByDocNum(sqlConn, docNum, runState)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDataRunStateByDocNum")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Looks the document up first so its Header_Id is known, sets the header state, and only when
    ''' that update touched at least one row applies the same state to the detail rows. The return
    ''' is the detail row count; -1 covers no matching header, a header update that affected
    ''' nothing, and errors, while 0 means the header changed but it had no detail rows.
    ''' </summary>
    Public Function UpdateFiveDataRunStateByDocNum(ByVal sqlConn As SqlClient.SqlConnection, ByVal docNum As String, ByVal runState As EnumFiveDataState) As Integer
        Try
            Dim lsts As List(Of ClassFiveData) = GetFiveDataByDocNumberExact(docNum, sqlConn)
            If lsts IsNot Nothing Then
                If lsts.Count > 0 Then
                    ' When several headers share the document number, only the first match's
                    ' Header_Id is used for the detail update, although the header update above
                    ' touches all of them.
                    Dim fd As ClassFiveData = lsts.Item(0)
                    ' CByte writes the enum's numeric value; a value outside 0 to 255 throws
                    ' OverflowException, which the Catch turns into -1.
                    Dim strSql As String = "update FiveData set currentState=" & CByte(runState) & " where Doc_Number='" & Replace(Trim(docNum), "'", "''") & "'"
                    Dim eft As Integer = SqlExecuteNonQuery(sqlConn, strSql)
                    If eft > 0 Then
                        Dim strSqldetail As String = "update FiveDetailData set currentState=" & CByte(runState) & " where Header_Id='" & Replace(fd.Header_Id, "'", "''") & "'"
                        Return SqlExecuteNonQuery(sqlConn, strSqldetail)
                    End If
                End If
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDataRunStateByDocNum")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 获取所有"运输中"的五联单
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllUnXieHuoFiveDataListByUnloadTypeUnloadSite(ByVal sqlConn As SqlClient.SqlConnection, ByVal categoryType As EnumZenriRenCategoryType, ByVal unloadType As Mapx.EnumMapxZoneType _
                                                                     , ByVal projectName As String, ByRef sqlTxt As String) As List(Of ClassFiveData)
        ' Selects headers joined to their detail rows where the detail is in one of six
        ' in-progress states and UNLOAD_DESC equals the name of the unloadType enum member, then
        ' narrows by receiver and category. Because of the join, a header can appear once per
        ' matching detail row in the text handed to GetFivedataListFilterd.
        Try
            ' The stored UNLOAD_DESC must match the enum member's name exactly. Enum.GetName
            ' returns Nothing for a value with no named member, and VB concatenation turns that
            ' into an empty literal.
            Dim unloadSiteStr As String = System.Enum.GetName(GetType(Mapx.EnumMapxZoneType), unloadType)
            Dim sqlStr As String = "SELECT     FiveData.*" & _
            " FROM   FiveData INNER JOIN " & _
            "  FiveDetailData" & _
            " ON FiveData.Header_Id = FiveDetailData.Header_Id " & _
            " where FiveData.UNLOAD_DESC='" & unloadSiteStr & "'" & _
            " and ( FiveDetailData.currentState =" & EnumFiveDataState.AlreadySign & " or FiveDetailData.currentState =" & EnumFiveDataState.ReadyToRun & " or FiveDetailData.currentState =" & EnumFiveDataState.AlreadyUpload & " or FiveDetailData.currentState =" & EnumFiveDataState.AlreadySignInField & " or FiveDetailData.currentState =" & EnumFiveDataState.AlreadySignOutField & " or FiveDetailData.currentState =" & EnumFiveDataState.AlreadySignInStore & " )"
            ' For 港口 no receiver filter is added, so documents of every project unloading at that
            ' zone type are returned; for any other type projectName must equal Rcv_Name exactly.
            ' projectName is not trimmed here.
            If unloadType <> Mapx.EnumMapxZoneType.港口 Then
                sqlStr &= " and FiveData.Rcv_Name='" & Replace(projectName, "'", "''") & "'"
            End If
            ' 未定义 and 全部 add no category filter. Any other value is appended as its numeric
            ' value.
            Select Case categoryType
                Case EnumZenriRenCategoryType.未定义, EnumZenriRenCategoryType.全部
                Case Else
                    sqlStr &= " and  FiveDetailData.category_Type=" & categoryType
            End Select
            ' The final SQL text is handed back through sqlTxt before execution, so the caller has
            ' it even when GetFivedataListFilterd fails; if an exception is thrown before this
            ' line, sqlTxt keeps the caller's value.
            sqlTxt = sqlStr
            Return GetFivedataListFilterd(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnXieHuoFiveDataListByUnloadTypeUnloadSite")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据项目名称获取处于运输状态的，但是还没有卸货的五联单列表
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="projectName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllUnXieHuoFiveDataListByUnloadTypeUnloadSite(ByVal dbStr As String, ByVal categoryType As EnumZenriRenCategoryType, ByVal unloadType As Mapx.EnumMapxZoneType _
                                                                     , ByVal projectName As String, ByRef sqlTxt As String) As List(Of ClassFiveData)
        ' sqlTxt is passed through ByRef, so the caller receives the text built by the inner
        ' overload.
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetAllUnXieHuoFiveDataListByUnloadTypeUnloadSite(sqlConn, categoryType, unloadType, projectName, sqlTxt)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnXieHuoFiveDataListByUnloadTypeUnloadSite")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same six-state and category filters, but scoped to one user: UserInfo.Centersn links to
    ''' _Grouping.CenterSN, _Grouping lists VehicleSN values, and a vehicle's TerminalID is matched
    ''' to FiveData.Gps_Num. The result is the in-progress documents of every vehicle grouped under
    ''' that user's center. oa is not trimmed.
    ''' </summary>
    Public Function GetAllUnXieHuoFiveDataListByOa(ByVal sqlConn As SqlClient.SqlConnection, ByVal oa As String, ByVal categoryType As EnumZenriRenCategoryType, ByRef sqlTxt As String) As List(Of ClassFiveData)
        Try
            Dim strSql As String = "SELECT     fivedata.* " & _
            " FROM  Vehicle INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN  UserInfo ON _Grouping.CenterSN = UserInfo.Centersn INNER JOIN  FiveData ON Vehicle.TerminalID = FiveData.Gps_Num INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id " & _
            " WHERE     (UserInfo.UserName = '" & Replace(oa, "'", "''") & "')" & _
             " and ( FiveDetailData.currentState =" & EnumFiveDataState.AlreadySign & " or FiveDetailData.currentState =" & EnumFiveDataState.ReadyToRun & " or FiveDetailData.currentState =" & EnumFiveDataState.AlreadyUpload & " or FiveDetailData.currentState =" & EnumFiveDataState.AlreadySignInField & " or FiveDetailData.currentState =" & EnumFiveDataState.AlreadySignOutField & " or FiveDetailData.currentState =" & EnumFiveDataState.AlreadySignInStore & " )"
            Select Case categoryType
                Case EnumZenriRenCategoryType.未定义, EnumZenriRenCategoryType.全部
                Case Else
                    strSql &= " and  FiveDetailData.category_Type=" & categoryType
            End Select
            sqlTxt = strSql
            Return GetFivedataListFilterd(sqlConn, strSql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnXieHuoFiveDataListByOa")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The connection-string form of the query above; on a connection failure sqlTxt is left
    ''' unchanged and Nothing is returned.
    ''' </summary>
    Public Function GetAllUnXieHuoFiveDataListByOa(ByVal dbStr As String, ByVal oa As String, ByVal categoryType As EnumZenriRenCategoryType, ByRef sqlTxt As String) As List(Of ClassFiveData)
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetAllUnXieHuoFiveDataListByOa(sqlConn, oa, categoryType, sqlTxt)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnXieHuoFiveDataListByOa")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取还未签五联单的车辆
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUnsignedLingDan(ByVal dbStr As String) As List(Of ClassVehicleInfo)
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                ' Returns the inner overload's list, which is empty rather than Nothing when every
                ' qualifying vehicle already has a document.
                Return GetUnsignedLingDan(sqlConn)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUnsignedLingDan")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取还未签五联单的车辆
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUnsignedLingDan(ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassVehicleInfo)
        ' Returns vehicles whose vehicleno starts with ZXD and differs from terminalid, and whose
        ' vehicleno is not used as any FiveData doc_number, so linking a vehicle happens by
        ' storing its vehicleno as the document number.
        Try
            Dim strSql As String = "select * from vehicle where terminalid<>vehicleno and vehicleno like 'ZXD%' and " & _
            "vehicleno not in " & _
            " (select doc_number from fivedata)"
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, strSql, "GetUnsignedLingDan")
                Dim lst As List(Of ClassVehicleInfo) = New List(Of ClassVehicleInfo)
                Dim vehicleInfo As ClassVehicleInfo
                Do While reader.Read()
                    ' Rows that GetVehicleInfoFromReader maps to Nothing are dropped, so the list
                    ' can be shorter than the number of rows read.
                    vehicleInfo = ClassVehicleInfoManager.GetVehicleInfoFromReader(reader, False)
                    If vehicleInfo IsNot Nothing Then
                        lst.Add(vehicleInfo)
                    End If
                Loop
                Return lst
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUnsignedLingDan")
        End Try
        Return Nothing
    End Function
#End Region

#Region " ZenriRen Daily Report"
    ''' <summary>
    ''' 移除所有的每日报表样本
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ZenriRenDailyReportSampleRemoveAll(ByVal dbStr As String) As Integer
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                ' Returns whatever the inner overload returns, with -1 also standing for a failed
                ' connection.
                Return ZenriRenDailyReportSampleRemoveAll(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenriRenDailyReportSampleRemoveAll")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 移除所有的每日报表样本
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ZenriRenDailyReportSampleRemoveAll(ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            Dim strSql As String = "truncate table ZenriRenDailySample"
            ' TRUNCATE removes every sample row at once. If SqlExecuteNonQuery returns
            ' SqlCommand.ExecuteNonQuery's count, this statement reports -1 even on success, which
            ' matches the failure sentinel, so the return cannot tell the two apart.
            Return SqlExecuteNonQuery(sqlConn, strSql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenriRenDailyReportSampleRemoveAll")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 添加由客户编辑的每日报表的样本到数据库
    ''' </summary>
    ''' <param name="gwd"></param>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ZenriRenDailyReportSampleAdd(ByVal dbStr As String, ByVal gwd As ClassZenriRenDailyReport) As Integer
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                ' The connection is opened only for this single insert, so loading many samples
                ' this way opens one connection per row.
                Return ZenriRenDailyReportSampleAdd(sqlConn, gwd)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenriRenDailyReportSampleAdd")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 添加由客户编辑的每日报表的样本到数据库
    ''' </summary>
    ''' <param name="gwd"></param>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ZenriRenDailyReportSampleAdd(ByVal sqlConn As SqlClient.SqlConnection, ByVal gwd As ClassZenriRenDailyReport) As Integer
        Try
            With gwd
                ' rowIndex is written as a bare number and the four text fields are trimmed and
                ' quote-doubled. For example, a project_no of " P'1 " is sent as 'P''1' and stored
                ' as P'1. The result is the affected row count, 1 on success.
                Dim strSql As String = "INSERT INTO ZenriRenDailySample (rowIndex, project_no, Rcv_name, machine_model, blade_model) VALUES (" & .rowIndex & ",'" & Replace(Trim(.project_no), "'", "''") & "','" & Replace(Trim(.Rcv_Name), "'", "''") & "','" & Replace(Trim(.machine_model), "'", "''") & "','" & Replace(Trim(.blade_model), "'", "''") & "')"
                Return SqlExecuteNonQuery(sqlConn, strSql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenriRenDailyReportSampleAdd")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 根据项目编号获取样本
    ''' </summary>
    ''' <param name="projNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ZenrirenDailyReportSampleGetListByProjectNo(ByVal dbStr As String, ByVal projNo As String) As List(Of ClassZenriRenDailyReport)
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                ' Nothing comes back both when the connection fails and when the inner query
                ' fails; an empty list means no sample matched.
                Return ZenrirenDailyReportSampleGetListByProjectNo(sqlConn, projNo)

            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenrirenDailyReportSampleGetListByProjectNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据项目编号获取样本
    ''' </summary>
    ''' <param name="projNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ZenrirenDailyReportSampleGetListByProjectNo(ByVal sqlConn As SqlClient.SqlConnection, ByVal projNo As String) As List(Of ClassZenriRenDailyReport)
        Try
            ' LIKE with % on both sides does a substring match, so "P1" also returns "P10" and
            ' "AP1". A blank projNo becomes '%%', which returns every row with a non-NULL
            ' project_no, and % or _ typed in projNo act as wildcards because only quotes are
            ' escaped.
            Dim strSql As String = "select * from ZenriRenDailySample where project_no like '%" & Replace(Trim(projNo), "'", "''") & "%'"
            Dim lst As List(Of ClassZenriRenDailyReport) = New List(Of ClassZenriRenDailyReport)
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, strSql, "ZenrirenDailyReportSampleGetListByProjectNo")
                Do While reader.Read()
                    Dim sample As ClassZenriRenDailyReport = New ClassZenriRenDailyReport
                    With sample
                        ' Each column is converted implicitly to its property type; a NULL in any
                        ' of them throws, and the call returns Nothing instead of the rows read so
                        ' far.
                        .rowIndex = reader("rowIndex")
                        .project_no = reader("project_no")
                        .Rcv_Name = reader("Rcv_Name")
                        .machine_model = reader("machine_model")
                        .blade_model = reader("blade_model")
                    End With
                    lst.Add(sample)
                Loop
            End Using
            Return lst

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenrirenDailyReportSampleGetListByProjectNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取所有的每日报表样本
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ZenrirenDailyReportSampleGetList(ByVal dbStr As String) As List(Of ClassZenriRenDailyReport)
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                ' Returns the inner overload's full list, or Nothing when the connection cannot be
                ' opened.
                Return ZenrirenDailyReportSampleGetList(sqlConn)

            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenrirenDailyReportSampleGetList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取所有的每日报表样本
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ZenrirenDailyReportSampleGetList(ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassZenriRenDailyReport)
        Try
            ' No ORDER BY is given, so the rows arrive in whatever order the server returns them;
            ' rowIndex is loaded but not used for sorting here.
            Dim strSql As String = "select * from ZenriRenDailySample"
            Dim lst As List(Of ClassZenriRenDailyReport) = New List(Of ClassZenriRenDailyReport)
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, strSql, "ZenrirenDailyReportSampleGetList")
                Do While reader.Read()
                    Dim sample As ClassZenriRenDailyReport = New ClassZenriRenDailyReport
                    With sample
                        .rowIndex = reader("rowIndex")
                        .project_no = reader("project_no")
                        .Rcv_Name = reader("Rcv_Name")
                        .machine_model = reader("machine_model")
                        .blade_model = reader("blade_model")
                    End With
                    lst.Add(sample)
                Loop
            End Using
            Return lst

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenrirenDailyReportSampleGetList")
        End Try
        Return Nothing
    End Function
#End Region

#Region " Emport 五联单 for daily report"
    ''' <summary>
    ''' 获取五联单的统计信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFiveDataCountReport(ByVal projName As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDataCountReport)
        ' Builds one report entry per project whose name matches projName exactly. Each entry
        ' holds the project name, the first contract whose receiver name equals that project name,
        ' and the documents whose receiver is that project. A failure on one project is logged
        ' under GetFiveDataCountReport1 and only that project is skipped, so the loop continues
        ' with the rest.
        Try
            Dim lst As List(Of ClassFiveDataCountReport) = New List(Of ClassFiveDataCountReport)
            Dim projList As List(Of ClassZenriRenProject) = GetProjectByProjectNameExact(projName, sqlConn)

            If Not projList Is Nothing Then
                For Each proj As ClassZenriRenProject In projList
                    Try
                        Dim ctm As ClassFiveDataCountReport = New ClassFiveDataCountReport
                        ctm.ProjName = proj.project_name
                        ' The project name doubles as the receiver name, and it is the key that
                        ' links projects to both contracts and documents.
                        Dim Cta As List(Of ClassZenriRenContract) = contractManager.GetClassListByRcv_Name(sqlConn, proj.project_name)

                        If Not Cta Is Nothing Then
                            ' Only the first contract is kept. An empty but non-Nothing list makes
                            ' Cta(0) throw, which the inner Catch handles by skipping this
                            ' project.
                            ctm.Contract = Cta(0)
                        End If

                        ctm.FiveDataList = GetFiveDataByRcvName(proj.project_name, sqlConn)

                        lst.Add(ctm)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataCountReport1")
                    End Try

                Next
                ' An empty result becomes Nothing, so callers see Nothing for no projects, for all
                ' projects failing, and for errors alike.
                If lst.Count > 0 Then
                    Return lst
                Else
                    Return Nothing
                End If

            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataCountReport")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取五联单的统计信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFiveDataCountReport(ByVal projName As String, ByVal dbStr As String) As List(Of ClassFiveDataCountReport)
        ' projName comes first in both overloads, unlike the other pairs here, which take the
        ' connection or connection string first.
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataCountReport(projName, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataCountReport")
        End Try
        Return Nothing
    End Function
#End Region
End Class
End Namespace
