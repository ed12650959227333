' Records delivery state changes for shipping documents and inserts new document headers into SQL
' Server, and also looks up groups tied to a project. Each operation builds its SQL text by
' concatenation, passing every text value through SqlQuote and every date through ToSqlDateText,
' then runs it with SqlExecuteNonQuery or ModuleSql.SqlGetReader. Each public operation comes in
' two overloads: one takes an open SqlConnection and does the work, the other takes a connection
' string, opens a connection for that single call and delegates. Failures are logged through
' My.Application.Log and reported as -1 or Nothing instead of being thrown.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.ServiceProcess
Imports System.Math
Imports WindowsControlLibrary.ZenriRen

Namespace ZenriRen

Partial Public Class ClassZenriRenManager

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Brien
    ''' becomes O''Brien. Nothing comes back as Nothing, and VB string concatenation turns that into
    ''' an empty string in the SQL text.
    ''' </summary>
    Private Shared Function SqlQuote(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Updates the FiveData header row, matched by Doc_Number, and one FiveDetailData line, matched
    ''' by Header_Id and Line_Id, according to workState. The result is the row count of the final
    ''' FiveDetailData update, not of the header update. For example, if the header update hits 1
    ''' row and the detail update hits 0, the function returns 0. It returns -1 for an unhandled
    ''' state or any exception.
    ''' </summary>
    Function UpdateFiveDataWorkStateByID(ByVal Doc_Number As String, ByVal workState As EnumFiveDataState, ByVal actionImei As String, ByVal actionDate As DateTime, ByVal sqlConn As SqlConnection, ByVal lineID As String, ByVal userName As String, ByVal memo As String, header_ID As String, ByVal oldRemarks As String) As Integer
        Try
            ' Enum.Parse yields the enum's numeric value, which is narrowed to Byte and spliced
            ' into the SQL unquoted. An underlying value above 255 throws here, and the function
            ' returns -1 through the Catch.
            Dim stateValue As Byte = System.Enum.Parse(GetType(EnumFiveDataState), workState)
            Dim iRet As Integer = 0
            Dim cmdTxt As String = ""
            ' Each branch that touches the header runs and logs that update immediately, then
            ' leaves the detail UPDATE in cmdTxt for the shared execute after End Select. A header
            ' update that affects no rows is only logged and does not stop the detail update.
            Select Case workState
                Case EnumFiveDataState.转移
                    ' Now and actionDate are embedded as invariant ISO 8601 text.
                    cmdTxt = "UPDATE FiveData set updateDate ='" & ToSqlDateText(Now) & "',currentState=" & stateValue & " , beginImei='" & SqlQuote(actionImei) & "', beginDate='" & ToSqlDateText(actionDate) & "' where Doc_Number='" & SqlQuote(Trim(Doc_Number)) & "'"
                    ' The row count is used only to choose between the success and failure log
                    ' entries. iRet is reassigned by the detail update below.
                    iRet = SqlExecuteNonQuery(sqlConn, cmdTxt)
                    If iRet > 0 Then
                        My.Application.Log.WriteEntry(String.Format("更新FiveData成功,Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
                    Else
                        My.Application.Log.WriteEntry(String.Format("更新FiveData失败,Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
                    End If
                    ' No remarks, date or IMEI columns are set on the detail line for this state,
                    ' only currentState. Header_Id is trimmed but Line_Id is matched exactly as
                    ' passed.
                    cmdTxt = "UPDATE FiveDetailData set currentState=" & stateValue & "  where Header_Id='" & SqlQuote(Trim(header_ID)) & "'  and Line_Id='" & SqlQuote(lineID) & "'"
                Case EnumFiveDataState.送达, EnumFiveDataState.预计送达, EnumFiveDataState.延期送达, EnumFiveDataState.延期预计送达
                    ' updateDate comes from the local clock (Now), while arriveAckDate comes from
                    ' the caller's actionDate. The two can differ when a device reports an action
                    ' late.
                    cmdTxt = "UPDATE FiveData set  updateDate ='" & ToSqlDateText(Now) & "',arriveAckDate ='" & ToSqlDateText(actionDate) & "',currentState=" & stateValue & " , arriveAckImei='" & SqlQuote(actionImei) & "' where Doc_Number='" & SqlQuote(Trim(Doc_Number)) & "'"
                    iRet = SqlExecuteNonQuery(sqlConn, cmdTxt)
                    If iRet > 0 Then
                        My.Application.Log.WriteEntry(String.Format("更新FiveData成功,Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
                    Else
                        My.Application.Log.WriteEntry(String.Format("更新FiveData失败,Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
                    End If
                    ' This is the only branch that keeps earlier remarks: the new value is
                    ' oldRemarks followed directly by memo, with no separator added. For example,
                    ' oldRemarks "A;" and memo "B" give "A;B". Each part is quoted separately
                    ' before joining.
                    cmdTxt = "UPDATE FiveDetailData set currentState=" & stateValue & ",remarks='" & SqlQuote(oldRemarks) & SqlQuote(memo) & "'  where Header_Id='" & SqlQuote(Trim(header_ID)) & "' and Line_Id='" & SqlQuote(lineID) & "'"
                ' These states build no header update. Only the detail line's currentState is set
                ' by the shared execute below.
                Case EnumFiveDataState.装车, EnumFiveDataState.未确认, EnumFiveDataState.配载
                    ' These states build no header update, so the caller's actionImei, actionDate,
                    ' userName and memo are not written anywhere.
                    cmdTxt = "UPDATE FiveDetailData set currentState=" & stateValue & "  where Header_Id='" & SqlQuote(Trim(header_ID)) & "'  and Line_Id='" & SqlQuote(lineID) & "'"
                Case EnumFiveDataState.完成卸货, EnumFiveDataState.延期完成卸货, EnumFiveDataState.拒收完成签收, EnumFiveDataState.延期完成签收
                    ' actionDate is written to endDate, Receipt_Date and Arrive_Date alike. The
                    ' detail line below also gets it as unLoadDate, so all four columns carry the
                    ' same timestamp.
                    cmdTxt = "UPDATE FiveData set updateDate ='" & ToSqlDateText(Now) & "' ,currentState=" & stateValue & " , endImei='" & SqlQuote(actionImei) & "', endDate='" & ToSqlDateText(actionDate) & "', Receipt_Date ='" & ToSqlDateText(actionDate) & "',Arrive_Date ='" & ToSqlDateText(actionDate) & "' where Doc_Number='" & SqlQuote(Trim(Doc_Number)) & "'"
                    iRet = SqlExecuteNonQuery(sqlConn, cmdTxt)
                    If iRet > 0 Then
                        My.Application.Log.WriteEntry(String.Format("更新FiveData成功,Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
                    Else
                        My.Application.Log.WriteEntry(String.Format("更新FiveData失败,Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
                    End If

                    ' remarks is overwritten with memo here, unlike the arrival branch, which
                    ' appends memo to oldRemarks.
                    cmdTxt = "UPDATE FiveDetailData set currentState=" & stateValue & " ,unLoadDate ='" & ToSqlDateText(actionDate) & "', unLoadImei ='" & SqlQuote(actionImei) & "',unLoadMan='" & SqlQuote(userName) & "' ,remarks='" & SqlQuote(memo) & "' where Header_Id='" & SqlQuote(Trim(header_ID)) & "' and Line_Id='" & SqlQuote(lineID) & "'"
                Case EnumFiveDataState.签收, EnumFiveDataState.拒收签收
                    ' The header gets only endDate and state here. The signer's IMEI and name go
                    ' to the detail line below.
                    cmdTxt = "UPDATE FiveData set updateDate ='" & ToSqlDateText(Now) & "',currentState=" & stateValue & " , endDate='" & ToSqlDateText(actionDate) & "' where Doc_Number='" & SqlQuote(Trim(Doc_Number)) & "'"
                    iRet = SqlExecuteNonQuery(sqlConn, cmdTxt)
                    If iRet > 0 Then
                        My.Application.Log.WriteEntry(String.Format("更新FiveData成功,Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
                    Else
                        My.Application.Log.WriteEntry(String.Format("更新FiveData失败,Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
                    End If
                    cmdTxt = "UPDATE FiveDetailData set signDate ='" & ToSqlDateText(actionDate) & "',currentState=" & stateValue & " , signImei='" & SqlQuote(actionImei) & "',signMan ='" & SqlQuote(userName) & "',remarks='" & SqlQuote(memo) & "' where Header_Id='" & SqlQuote(Trim(header_ID)) & "' and Line_Id='" & SqlQuote(lineID) & "'"
                Case EnumFiveDataState.拒收
                    ' Same header update as the signing branch, but the detail line below records
                    ' only state and remarks, with no sign date, IMEI or signer.
                    cmdTxt = "UPDATE FiveData set updateDate ='" & ToSqlDateText(Now) & "',currentState=" & stateValue & " , endDate='" & ToSqlDateText(actionDate) & "' where Doc_Number='" & SqlQuote(Trim(Doc_Number)) & "'"
                    iRet = SqlExecuteNonQuery(sqlConn, cmdTxt)
                    If iRet > 0 Then
                        My.Application.Log.WriteEntry(String.Format("更新FiveData成功,Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
                    Else
                        My.Application.Log.WriteEntry(String.Format("更新FiveData失败,Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
                    End If
                    cmdTxt = "UPDATE FiveDetailData set currentState=" & stateValue & ",remarks='" & SqlQuote(memo) & "' where Header_Id='" & SqlQuote(Trim(header_ID)) & "' and Line_Id='" & SqlQuote(lineID) & "'"
                Case Else
                    ' cmdTxt is still empty at this point, so the logged command text is blank. No
                    ' SQL is run for an unhandled state.
                    My.Application.Log.WriteEntry(String.Format("更新FiveData失败,未处理的类型，Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
                    Return -1
            End Select
            ' Runs the detail-line UPDATE chosen by whichever branch matched. Every handled branch
            ' reaches this point.
            iRet = SqlExecuteNonQuery(sqlConn, cmdTxt)
            If iRet > 0 Then
                My.Application.Log.WriteEntry(String.Format("更新FiveData成功,Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
            Else
                My.Application.Log.WriteEntry(String.Format("更新FiveData失败,Doc_Number:{0}, workState:{1}, actionImei:{2}, lineID:{3}, header_ID:{4},cmdtxt:{5}", Doc_Number, workState, actionImei, lineID, header_ID, cmdTxt))
            End If
            Return iRet
        Catch ex As Exception
            ' Any exception from parsing, SQL execution or logging ends up here. The function then
            ' falls through to return -1.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDataWorkStateByID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection from dbStr for this one call and delegates to the SqlConnection overload.
    ''' The Using block disposes the connection even when the Return inside it exits. A failure to
    ''' open is logged and gives -1, the same value the inner overload uses for its own failures.
    ''' </summary>
    Function UpdateFiveDataWorkStateByID(ByVal Doc_Number As String, ByVal WorkState As EnumFiveDataState, ByVal actionImei As String, ByVal actionDate As DateTime, ByVal dbStr As String, ByVal lineId As String, ByVal userName As String, ByVal memo As String, ByVal header_id As String, oldRemarks As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateFiveDataWorkStateByID(Doc_Number, WorkState, actionImei, actionDate, sqlConn, lineId, userName, memo, header_id, oldRemarks)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDataWorkStateByID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Inserts one FiveData row from fd and returns the affected-row count, normally 1, or -1 on
    ''' any exception. The column list and the VALUES list are positional, so any column added or
    ''' moved must be changed at the same place in both.
    ''' </summary>
    Function InsertFiveData(ByVal fd As ClassFiveData, ByVal sqlConn As SqlConnection) As Integer
        Try
            With (fd)
                ' Header_Id, Gps_Num, the IMEI fields and the contract and contact fields are
                ' quoted but not trimmed, while most other text fields are trimmed. beginDate,
                ' endDate and updateDate all take Now, not values from fd. currentState,
                ' dispatcher_Type and syncType are spliced in without quotes, so they enter the
                ' SQL as numeric literals. Req_Inway_Day is quoted but not passed through
                ' SqlQuote.
                Dim sqlText As String = "INSERT INTO FiveData (Header_Id, Doc_Number, Business_Mod, " &
                       "Sub_Business_Mod, Ld_Status_Code, Carrier_Number, Carrier_Name, " &
                       "Load_Date, Receipt_Date, Send_Type, Send_Name, Send_Site_Name, " &
                       "Send_Address, Receive_Type, Rcv_Name, Rcv_Site_Name, Rcv_Address, " &
                       "Req_Pick_Time, Req_Inway_Day, Driver_Name, Driver_Phone, Car_Card_Number, " &
                       "Arrive_Date, Gps_Num, beginDate, endDate, currentState, updateDate, " &
                        "beginImei, endImei, ContractNo, ContractInfo, Payer, SendContactInfo, " &
                       " Rcv_ContactInfo, Rcv_Info, DISPATCH_SITE,DISPATCHER_LONGIN_NAME " &
                       ",DISPATCHER_USER_NAME ,Header_Remark ,RCV_LINKMAN_OA_LOGIN " &
                       ",PROJECT_OA_LOGIN , SIGNIN_USER_NAME, dispatcher_Type, " &
                       " Dispatch_Site_Code , Rcv_Code , Rcv_Site_Code , Send_Code , Send_Site_Code , " &
                       "Lms_Rcv_Code, Lms_Rcv_Name, syncType, send_linkman ,send_linkphone " & _
                       ",rcv_linkphone ,po_order_num ,buyer ,charge_forward_name " & _
                       ",PCTZ_NUM ,FHTZ_NUM ,UNLOAD_TYPE ,UNLOAD_DESC " & _
                       ",FHTZ_CREATE_BY ,FHTZ_SUBMIT_DATE ,load_user " & _
                       ",PCTZ_SUBMIT_DATE ,unload_id ,pctz_created_by ,Dispatch_Site_Name " & _
                       ",Rcv_LinkMan, pm_phone) " & _
                       "VALUES ('" & SqlQuote(.Header_Id) & "','" & SqlQuote(Trim(.Doc_Number)) & "','" & SqlQuote(Trim(.Business_Mod)) & "','" & SqlQuote(Trim(.Sub_Business_Mod)) & "','" & SqlQuote(Trim(.Ld_Status_Code)) & "','" & SqlQuote(Trim(.Carrier_Number)) & "','" & SqlQuote(Trim(.Carrier_Name)) & "','" & ToSqlDateText(.Load_Date) & "','" & ToSqlDateText(.Receipt_Date) & "','" & SqlQuote(Trim(.Send_Type)) & "','" & SqlQuote(Trim(.Send_Name)) & "','" & SqlQuote(Trim(.Send_Site_Name)) & "','" & SqlQuote(Trim(.Send_Address)) & "','" & SqlQuote(Trim(.Receive_Type)) & "','" & SqlQuote(Trim(.Rcv_Name)) & "','" & SqlQuote(Trim(.Rcv_Site_Name)) & "','" & SqlQuote(Trim(.Rcv_Address)) & "','" & ToSqlDateText(.Req_Pick_Time) & "','" & .Req_Inway_Day & "','" & SqlQuote(Trim(.Driver_Name)) & "','" & SqlQuote(Trim(.Driver_Phone)) & "','" & SqlQuote(Trim(.Car_Card_Number)) & "','" & ToSqlDateText(.Arrive_Date) & "','" & SqlQuote(.Gps_Num) & "','" & ToSqlDateText(Now) & "','" & ToSqlDateText(Now) & "'," & .currentState & ",'" & ToSqlDateText(Now) & "','" & SqlQuote(.beginImei) & "','" & SqlQuote(.endImei) & "','" & SqlQuote(.ContractNo) & "' ,'" & SqlQuote(.ContractInfo) & "' ,'" & SqlQuote(.Payer) & "' ,'" & SqlQuote(.SendContactInfo) & "' ,'" & SqlQuote(.Rcv_ContactInfo) & "' ,'" & SqlQuote(.Rcv_Info) & "' , '" & SqlQuote(.dispatch_site) & "' , '" & SqlQuote(.dispatcher_longin_name) & "' , '" & SqlQuote(.dispatcher_user_name) & "' , '" & SqlQuote(.Header_Remark) & "', '" & SqlQuote(.RCV_LINKMAN_OA_LOGIN) & "' , '" & SqlQuote(.PROJECT_OA_LOGIN) & "' ,'" & SqlQuote(.SIGNIN_USER_NAME) & "', " & .dispatcher_Type & " ,'" & SqlQuote(Trim(.Dispatch_Site_Code)) & "' ,'" & SqlQuote(Trim(.Rcv_Code)) & "' ,'" & SqlQuote(Trim(.Rcv_Site_Code)) & "' ,'" & SqlQuote(Trim(.Send_Code)) & "' ,'" & SqlQuote(Trim(.Send_Site_Code)) & "','" & SqlQuote(Trim(.Lms_Rcv_Code)) & "','" & SqlQuote(Trim(.Lms_Rcv_Name)) & "'," & .syncType & ",'" & SqlQuote(Trim(.send_linkman)) & "','" & SqlQuote(Trim(.send_linkphone)) & "','" & SqlQuote(Trim(.rcv_linkphone)) & "','" & SqlQuote(Trim(.po_order_num)) & "','" & SqlQuote(Trim(.buyer)) & "','" & SqlQuote(Trim(.charge_forward_name)) & "','" & SqlQuote(Trim(.PCTZ_NUM)) & "','" & SqlQuote(Trim(.FHTZ_NUM)) & "','" & SqlQuote(Trim(.UNLOAD_TYPE)) & "','" & SqlQuote(Trim(.UNLOAD_DESC)) & "','" & SqlQuote(Trim(.FHTZ_CREATE_BY)) & "','" & ToSqlDateText(.FHTZ_SUBMIT_DATE) & "','" & SqlQuote(Trim(.load_user)) & "','" & ToSqlDateText(.PCTZ_SUBMIT_DATE) & "','" & SqlQuote(Trim(.unload_id)) & "','" & SqlQuote(Trim(.pctz_created_by)) & "','" & SqlQuote(Trim(.Dispatch_Site_Name)) & "','" & SqlQuote(Trim(.Rcv_LinkMan)) & "','" & SqlQuote(Trim(.pm_phone)) & "')"
                ' Run inside With so that the fd members above resolve. The Return leaves the With
                ' and Try blocks directly.
                Return SqlExecuteNonQuery(sqlConn, sqlText)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertFiveData")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper that opens a connection, delegates to the SqlConnection overload
    ''' and disposes the connection on return. It returns Nothing if opening fails.
    ''' </summary>
    Function GetGroupListByProjectName(ByVal projName As String, dbStr As String) As List(Of ClassGroup)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetGroupListByProjectName(projName, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupListByProjectName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the GroupInfo rows whose GroupName equals projName and that also match a
    ''' ZenriRenProject row on both GroupPhone = project_no and GroupName = project_name. A group
    ''' whose phone does not equal the project number is therefore left out.
    ''' </summary>
    Function GetGroupListByProjectName(ByVal projName As String, ByVal sqlConn As SqlConnection) As List(Of ClassGroup)
        Try
            Dim sqlText As String = "SELECT GroupInfo.*  FROM  GroupInfo " & _
                                    "INNER JOIN  ZenriRenProject ON GroupInfo.GroupPhone = ZenriRenProject.project_no " & _
                                "AND GroupInfo.GroupName = ZenriRenProject.project_name  " & _
                                "WHERE (GroupInfo.GroupName = '" + SqlQuote(projName) + "') "

            Dim lGroup As New List(Of ClassGroup)
            ' The Using block closes the reader before the list is returned, so every row is
            ' materialized into ClassGroup objects first.
            Using sdr As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sqlText, "GetGroupListByProjectName")
                While sdr.Read
                    ' Rows for which GetGroupInfoFromReader returns Nothing are skipped instead of
                    ' being added as empty entries.
                    Dim group As ClassGroup = groupManager.GetGroupInfoFromReader(sdr)
                    If group IsNot Nothing Then
                        lGroup.Add(group)
                    End If
                End While
            End Using
            ' An empty result is reported as Nothing rather than an empty list, the same value
            ' used for errors. Callers must check for Nothing and cannot tell "no groups" apart
            ' from a failure.
            If lGroup.Count > 0 Then
                Return lGroup
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupListByProjectName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload that opens a connection for a single insert and delegates to the
    ''' SqlConnection version. It returns -1 if the connection cannot be opened, and the inner
    ''' overload's count or -1 otherwise.
    ''' </summary>
    Function InsertFiveData(ByVal fd As ClassFiveData, ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertFiveData(fd, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertFiveData")
        End Try
        Return -1
    End Function
End Class
End Namespace
