' Reads, deletes and updates FiveData rows, selecting them by terminal Gps_Num, Doc_Number or sn,
' and builds every SQL statement by string concatenation with single quotes doubled by
' QuoteSqlText. Each operation comes as a pair of overloads: the one taking a connection string
' opens a new SqlConnection, calls the overload taking an open SqlConnection, and disposes the
' connection when that call returns. Exceptions are logged as Critical through My.Application.Log
' and reported to the caller as a sentinel: Nothing for the queries and -1 for delete and update.
' Query rows are materialised by GetFivedataListFilterd or GetFiveDataByCmdTxt, and the
' last-record lookup also attaches detail rows from GetFiveDetailDataByDocNumber.
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Namespace ZenriRen
Partial Public Class ClassZenriRenManager



    ''' <param name="id">gps_number</param>
    ''' <param name="workState">EnumFiveDataState</param>
    ''' <param name="dbStr">SqlConnect str</param>
    Public Function GetFiveDataByTIdWorkState(ByVal id As String, ByVal workState As EnumFiveDataState, ByVal dbStr As String) As List(Of ClassFiveData)
        ' The inner overload catches its own errors, so this handler mainly sees failures while
        ' constructing or opening the connection.
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                ' Returning inside Using still disposes the connection once the inner call has
                ' finished, so the returned list cannot rely on the connection staying open.
                Return GetFiveDataByTIdWorkState(id, workState, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByTIdWorkState")
        End Try
        ' Reached only after an exception, so Nothing here means the connection could not be
        ' opened.
        Return Nothing
    End Function


    ''' <summary>
    ''' get fivedatalist
    ''' </summary>
    ''' <param name="tid">tid is gps_num</param>
    ''' <param name="workState">workstate</param>
    ''' <param name="sqlConn">sqlconnection</param>
    ''' <returns>fivedatalist</returns>
    Public Function GetFiveDataByTIdWorkState(ByVal tid As String, ByVal workState As EnumFiveDataState, ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)

        Try
            Dim cmdTxt As String
            ' This Gps_Num-only query is kept for any state the Select Case below does not list,
            ' which returns every FiveData row for the terminal without a state filter.
            cmdTxt = "select * from FiveData  where Gps_Num='" & QuoteSqlText(tid) & "'"
            ' Parsing yields the same value as workState. CByte(e) is the numeric code placed in
            ' the SQL, so an underlying value above 255 throws OverflowException, which ends in
            ' the Nothing return.
            Dim e As EnumFiveDataState = [Enum].Parse(GetType(EnumFiveDataState), workState)

            ' The first group filters on the header's own currentState, while the other cases join
            ' to FiveDetailData and filter on detail states. A join returns one header row per
            ' matching detail, so a header with three matching details appears three times in the
            ' result set.
            Select Case workState
                Case EnumFiveDataState.分线出站, EnumFiveDataState.在站, EnumFiveDataState.转厂, EnumFiveDataState.成功
                    cmdTxt &= " and currentState=" & CByte(e)
                Case EnumFiveDataState.分线入站, EnumFiveDataState.待转派, EnumFiveDataState.问题件入站
                    cmdTxt = "SELECT FiveData.*  FROM  FiveData INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id  WHERE (FiveData.Gps_Num = '" & QuoteSqlText(tid) & "') AND (FiveDetailData.currentState = " & CByte(e) & ")"
                ' For 在途, a header matches when at least one of its detail rows is in any state
                ' other than 分线入站 or 问题件出站.
                Case EnumFiveDataState.在途
                    cmdTxt = "SELECT FiveData.*  FROM  FiveData INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id  WHERE (FiveData.Gps_Num = '" & QuoteSqlText(tid) & "') AND (FiveDetailData.currentState<>" & CByte(EnumFiveDataState.分线入站) & " and FiveDetailData.currentState<>" & CByte(EnumFiveDataState.问题件出站) & ")"
                ' For 通提返回, a header matches when at least one of its detail rows is in none of
                ' the nine excluded states listed here.
                Case EnumFiveDataState.通提返回
                    cmdTxt = "SELECT FiveData.*  FROM  FiveData INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id  WHERE (FiveData.Gps_Num = '" & QuoteSqlText(tid) & "') AND (FiveDetailData.currentState<>" & CByte(EnumFiveDataState.分线入站) & " and FiveDetailData.currentState<>" & CByte(EnumFiveDataState.问题件出站) & " and FiveDetailData.currentState<>" & CByte(EnumFiveDataState.配送中) & " and FiveDetailData.currentState<>" & CByte(EnumFiveDataState.通提已完成) & " and FiveDetailData.currentState<>" & CByte(EnumFiveDataState.问题件返货出库) & " and FiveDetailData.currentState<>" & CByte(EnumFiveDataState.问题件返货入库) & " and FiveDetailData.currentState<>" & CByte(EnumFiveDataState.配载路由) & " and FiveDetailData.currentState<>" & CByte(EnumFiveDataState.问题件) & " and FiveDetailData.currentState<>" & CByte(EnumFiveDataState.问题件入站) & ")"
            End Select
            ' The complete statement, including the terminal number, is written to the application
            ' log before it runs.
            My.Application.Log.WriteEntry(cmdTxt)
            Return GetFivedataListFilterd(sqlConn, cmdTxt)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByTIdWorkState")
        End Try
        ' Covers any failure while building or running the query, including the CByte overflow.
        Return Nothing
    End Function


    ''' <summary>
    ''' 获取最后一条入库的FiveData记录,用于手机端入库判拒,返回FiveData表的第一条为最后一条
    ''' </summary>
    ''' <param name="tid">GPS_NUM</param>
    ''' <param name="dbStr">数据库字符串</param>
    ''' <returns>一个FiveData集合</returns>
    Public Function GetLastFiveDataByTId(ByVal tid As String, ByVal dbStr As String) As List(Of ClassFiveData)
        ' Same wrapper pattern as the connection-string overload of GetFiveDataByTIdWorkState:
        ' open, delegate, dispose.
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetLastFiveDataByTId(tid, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastFiveDataByTId")
        End Try
        ' Nothing here means the connection could not be opened.
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取最后一条入库的FiveData记录,用于手机端入库判拒,返回FiveData表的第一条为最后一条
    ''' </summary>
    ''' <param name="tid">GPS_NUM</param>
    ''' <param name="sqlConn">数据连接</param>
    ''' <returns>一个FiveData集合</returns>
    Public Function GetLastFiveDataByTId(ByVal tid As String, ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)
        Try
            Dim cmdTxt As String
            ' Top 1 ordered by createdate descending gives a list of at most one element, the
            ' newest row for the terminal. When several rows share the latest createdate, the
            ' query does not fix which one is returned.
            cmdTxt = "select top 1 * from FiveData  where Gps_Num='" & QuoteSqlText(tid) & "' order by createdate desc"
            Dim fivedatalist As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            ' Details are loaded on the same open connection, keyed by the header's Doc_Number.
            For Each fivedata As ClassFiveData In fivedatalist
                Dim fivedetaildatalist As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fivedata.Doc_Number, sqlConn)
                ' When the detail lookup returns Nothing, FiveDetailDataList is left as
                ' GetFiveDataByCmdTxt set it.
                If fivedetaildatalist IsNot Nothing Then fivedata.FiveDetailDataList = fivedetaildatalist
            Next
            Return fivedatalist
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastFiveDataByTId")
        End Try
        ' Nothing signals failure, whereas a terminal with no rows comes back from the query step
        ' as whatever GetFiveDataByCmdTxt returns.
        Return Nothing
    End Function


    ''' <summary>
    ''' delete FiveData
    ''' </summary>
    ''' <param name="fd">ClassFiveData object</param>
    ''' <param name="sqlConn">SqlConnection object</param>
    ''' <returns>influence count</returns>
    Public Function DeleteFiveData(ByVal fd As ClassFiveData, ByVal sqlConn As SqlConnection) As Integer
        Try
            With fd

                Dim cmdTxt As String
                ' The delete is keyed by the trimmed Doc_Number rather than sn, so it removes
                ' every FiveData row that shares that document number. Detail rows are not touched
                ' here.
                cmdTxt = "delete from FiveData  where Doc_Number='" & QuoteSqlText(Trim(.Doc_Number)) & "'"

                ' The result of SqlExecuteNonQuery is returned as the affected count, so 0 means
                ' no row had that Doc_Number.
                Return SqlExecuteNonQuery(sqlConn, cmdTxt)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFiveData")
        End Try
        ' -1 lets callers tell a failed delete apart from one that matched no rows.
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string overload that opens a connection and delegates. The With block adds
    ''' nothing to the call.
    ''' </summary>
    Public Function DeleteFiveData(ByVal fd As ClassFiveData, ByVal dbStr As String) As Integer
        Try
            With fd
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return DeleteFiveData(fd, sqlConn)
                End Using
            End With

        Catch ex As Exception
            ' Logged under the same label as the inner overload, so the log does not show which
            ' overload failed.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFiveData")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' update FiveData
    ''' </summary>
    ''' <param name="fd">ClassFiveData object</param>
    ''' <param name="sqlConn">SqlConnection object</param>
    ''' <returns>influence count</returns>
    Public Function UpdateFiveData(ByVal fd As ClassFiveData, ByVal sqlConn As SqlConnection) As Integer
        Try
            With fd

                Dim cmdTxt As String
                ' Every listed column is overwritten from fd, keyed by sn, so fd must be fully
                ' populated; an unset text property is written as an empty string. Doc_Number can
                ' change because it is not the key. Numeric fields (Req_Inway_Day, currentState,
                ' dispatcher_Type, syncType, sn) are inserted unquoted, dates go through
                ' ToSqlDateText, and some text fields such as ContractNo, Payer and rcv_linkphone
                ' are stored without trimming.
                cmdTxt = "UPDATE FiveData SET " _
                    & "Doc_Number ='" & QuoteSqlText(Trim(fd.Doc_Number)) & "', " _
                    & "Business_Mod ='" & QuoteSqlText(Trim(.Business_Mod)) & "', " _
                    & "Sub_Business_Mod ='" & QuoteSqlText(Trim(.Sub_Business_Mod)) & "', " _
                    & "Ld_Status_Code ='" & QuoteSqlText(Trim(.Ld_Status_Code)) & "', " _
                    & "Carrier_Number ='" & QuoteSqlText(Trim(.Carrier_Number)) & "', " _
                    & "Carrier_Name ='" & QuoteSqlText(Trim(.Carrier_Name)) & "', " _
                    & "Load_Date ='" & ToSqlDateText(.Load_Date) & "', " _
                    & "Send_Type ='" & QuoteSqlText(Trim(.Send_Type)) & "', " _
                    & "Send_Name ='" & QuoteSqlText(Trim(.Send_Name)) & "', " _
                    & "Send_Site_Name ='" & QuoteSqlText(Trim(.Send_Site_Name)) & "', " _
                    & "Send_Address ='" & QuoteSqlText(Trim(.Send_Address)) & "', " _
                    & "Receive_Type ='" & QuoteSqlText(Trim(.Receive_Type)) & "', " _
                    & "Rcv_Name ='" & QuoteSqlText(Trim(.Rcv_Name)) & "', " _
                    & "Rcv_Site_Name = '" & QuoteSqlText(Trim(.Rcv_Site_Name)) & "', " _
                    & "Rcv_Address ='" & QuoteSqlText(Trim(.Rcv_Address)) & "', " _
                    & "Req_Pick_Time ='" & ToSqlDateText(.Req_Pick_Time) & "', " _
                    & "Req_Inway_Day =" & .Req_Inway_Day & ", " _
                    & "Driver_Name ='" & QuoteSqlText(Trim(.Driver_Name)) & "', " _
                    & "Driver_Phone ='" & QuoteSqlText(Trim(.Driver_Phone)) & "', " _
                    & "Car_Card_Number ='" & QuoteSqlText(Trim(.Car_Card_Number)) & "', " _
                    & " Gps_Num ='" & QuoteSqlText(Trim(.Gps_Num)) & "', " _
                    & " currentState =" & Trim(CByte(.currentState)) & ", " _
                    & "updateDate ='" & ToSqlDateText(.updateDate) & "', " _
                    & "ContractNo='" & QuoteSqlText(.ContractNo) & "', " _
                    & "ContractInfo='" & QuoteSqlText(.ContractInfo) & "', " _
                    & "Payer='" & QuoteSqlText(.Payer) & "', " _
                    & "SendContactInfo='" & QuoteSqlText(.SendContactInfo) & "', " _
                    & "Rcv_ContactInfo='" & QuoteSqlText(.Rcv_ContactInfo) & "', " _
                    & "Rcv_Info='" & QuoteSqlText(.Rcv_Info) & "'," _
                    & "DISPATCH_SITE='" & QuoteSqlText(Trim(.dispatch_site)) & "' ," _
                    & "DISPATCHER_LONGIN_NAME= '" & QuoteSqlText(Trim(.dispatcher_longin_name)) & "' ," _
                    & "DISPATCHER_USER_NAME= '" & QuoteSqlText(Trim(.dispatcher_user_name)) & "' , " _
                    & "Header_Remark='" & QuoteSqlText(Trim(.Header_Remark)) & "' , " _
                    & " RCV_LINKMAN_OA_LOGIN='" & QuoteSqlText(Trim(.RCV_LINKMAN_OA_LOGIN)) & "' ," _
                    & "PROJECT_OA_LOGIN='" & QuoteSqlText(.PROJECT_OA_LOGIN) & "' ," _
                    & "SIGNIN_USER_NAME='" & QuoteSqlText(.SIGNIN_USER_NAME) & "', " _
                    & "dispatcher_Type=" & CByte(fd.dispatcher_Type) & " ," _
                    & " Dispatch_Site_Code='" & QuoteSqlText(Trim(.Dispatch_Site_Code)) & "', " _
                    & "Rcv_Code='" & QuoteSqlText(Trim(.Rcv_Code)) & "', " _
                    & "Rcv_Site_Code='" & QuoteSqlText(Trim(.Rcv_Site_Code)) & "', " _
                    & "Send_Code='" & QuoteSqlText(Trim(.Send_Code)) & "', " _
                    & "Send_Site_Code='" & QuoteSqlText(Trim(.Send_Site_Code)) & "', " _
                    & "Lms_Rcv_Code='" & QuoteSqlText(Trim(.Lms_Rcv_Code)) & "', " _
                    & "Lms_Rcv_Name='" & QuoteSqlText(Trim(.Lms_Rcv_Name)) & "', " _
                    & "syncType=" & CByte(.syncType) & ", " _
                    & "send_linkman='" & QuoteSqlText(Trim(.send_linkman)) & "', " _
                    & "send_linkphone='" & QuoteSqlText(Trim(.send_linkphone)) & "', " _
                    & "rcv_linkphone='" & QuoteSqlText(.rcv_linkphone) & "', " _
                    & "po_order_num='" & QuoteSqlText(Trim(.po_order_num)) & "', " _
                    & "buyer='" & QuoteSqlText(Trim(.buyer)) & "', " _
                    & "charge_forward_name='" & QuoteSqlText(.charge_forward_name) & "', " _
                    & "PCTZ_NUM='" & QuoteSqlText(Trim(.PCTZ_NUM)) & "', " _
                    & "FHTZ_NUM='" & QuoteSqlText(Trim(.FHTZ_NUM)) & "', " _
                    & "UNLOAD_TYPE='" & QuoteSqlText(.UNLOAD_TYPE) & "', " _
                    & "UNLOAD_DESC='" & QuoteSqlText(Trim(.UNLOAD_DESC)) & "', " _
                    & "FHTZ_CREATE_BY='" & QuoteSqlText(Trim(.FHTZ_CREATE_BY)) & "', " _
                    & "FHTZ_SUBMIT_DATE='" & ToSqlDateText(.FHTZ_SUBMIT_DATE) & "', " _
                    & "load_user='" & QuoteSqlText(Trim(.load_user)) & "', " _
                    & "PCTZ_SUBMIT_DATE='" & ToSqlDateText(.PCTZ_SUBMIT_DATE) & "'," _
                     & "unload_id='" & QuoteSqlText(Trim(.unload_id)) & "'," _
                     & "pctz_created_by='" & QuoteSqlText(Trim(.pctz_created_by)) & "'," _
                     & "Dispatch_Site_Name='" & QuoteSqlText(Trim(.Dispatch_Site_Name)) & "'," _
                     & "Rcv_LinkMan='" & QuoteSqlText(Trim(.Rcv_LinkMan)) & "'," _
                   & "pm_phone='" & QuoteSqlText(fd.pm_phone) & "'" _
                    & "  where sn=" & fd.sn & ""

                ' Returns the affected-row count, which is 0 when no row has fd.sn.
                Return SqlExecuteNonQuery(sqlConn, cmdTxt)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveData")
        End Try
        ' -1 distinguishes an exception from an update that matched nothing.
        Return -1
    End Function


    ''' <summary>
    ''' Opens its own connection for a single update and disposes it afterwards. The With block is
    ''' unused.
    ''' </summary>
    Public Function UpdateFiveData(ByVal fd As ClassFiveData, ByVal dbStr As String) As Integer
        Try
            With fd
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return UpdateFiveData(fd, sqlConn)
                End Using
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveData")
        End Try
        ' -1 here means the connection could not be opened.
        Return -1
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can stand inside a SQL string literal.
    ''' </summary>
    Private Shared Function QuoteSqlText(ByVal value As String) As String
        ' Nothing is passed through unchanged; concatenating Nothing in Visual Basic adds no
        ' characters, so the column receives an empty literal.
        If value Is Nothing Then Return value
        ' Doubling turns a value such as O'Brien into O''Brien, which SQL Server reads back as the
        ' original single apostrophe inside the quoted literal.
        Return value.Replace("'", "''")
    End Function



End Class
End Namespace
