Imports System.Linq.Expressions
Imports System.Management
Imports WindowsControlLibrary.ZenriRen
Imports ClosedXML
Imports ClosedXML.Excel
Imports System.Text
Namespace ZenriRen
Partial Public Class ClassZenriRenManager

    ''' <summary>
    ''' Copies one FiveData row into a new ClassFiveData. Most text and date columns go through the
    ''' isStrDbNullReturnEmpty, isDateDbNull, isByteDbNull and isStrDbNull helpers, and the rest are
    ''' read straight from the reader. Any exception while reading or assigning a column is logged,
    ''' and Nothing is returned, so the callers that check for Nothing drop that row instead of
    ''' failing the whole list.
    ''' </summary>
    Function GetFiveDataFromReader(r As SqlClient.SqlDataReader) As ClassFiveData
        Try
            Dim fiveData As New ClassFiveData
            With fiveData
                .Arrive_Date = isDateDbNull(r, "Arrive_Date")
                .Business_Mod = isStrDbNullReturnEmpty(r, "Business_Mod")
                .Car_Card_Number = isStrDbNullReturnEmpty(r, "Car_Card_Number")
                .Carrier_Name = isStrDbNullReturnEmpty(r, "Carrier_Name")
                .Carrier_Number = isStrDbNullReturnEmpty(r, "Carrier_Number")
                .Doc_Number = isStrDbNullReturnEmpty(r, "Doc_Number")
                .Driver_Name = isStrDbNullReturnEmpty(r, "Driver_Name")
                .Gps_Num = isStrDbNullReturnEmpty(r, "Gps_Num")
                ' Header_Id, Req_Inway_Day and sn are read directly, with no null helper around
                ' them. Header_Id is the key that UpdateFiveDataRunStateByDocNum later uses to
                ' reach the detail rows.
                .Header_Id = r("Header_Id")
                .Ld_Status_Code = isStrDbNullReturnEmpty(r, "Ld_Status_Code")
                .Load_Date = isDateDbNull(r, "Load_Date")
                .Rcv_Address = isStrDbNullReturnEmpty(r, "Rcv_Address")
                .Rcv_Name = isStrDbNullReturnEmpty(r, "Rcv_Name")
                .Rcv_Site_Name = isStrDbNullReturnEmpty(r, "Rcv_Site_Name")
                .Receipt_Date = isDateDbNull(r, "Receipt_Date")
                .Receive_Type = isStrDbNullReturnEmpty(r, "Receive_Type")
                .Req_Inway_Day = r("Req_Inway_Day")
                .Req_Pick_Time = isDateDbNull(r, "Req_Pick_Time")
                .Send_Address = isStrDbNullReturnEmpty(r, "Send_Address")
                .Send_Name = isStrDbNullReturnEmpty(r, "Send_Name")
                .Send_Site_Name = isStrDbNullReturnEmpty(r, "Send_Site_Name")
                .Send_Type = isStrDbNullReturnEmpty(r, "Send_Type")
                .sn = r("sn")
                .Sub_Business_Mod = isStrDbNullReturnEmpty(r, "Sub_Business_Mod")
                .Driver_Phone = isStrDbNullReturnEmpty(r, "Driver_phone")
                ' The four columns from BeginDate to updateDate and the two IMEI columns are state
                ' columns of this table, not order fields. beginImei and endImei use isStrDbNull,
                ' not the ReturnEmpty variant that the other text columns use.
                .beginDate = isDateDbNull(r, "BeginDate")
                .endDate = isDateDbNull(r, "EndDate")
                .currentState = isByteDbNull(r, "CurrentState")
                .updateDate = isDateDbNull(r, "updateDate")
                .beginImei = isStrDbNull(r, "BeginImei")
                .endImei = isStrDbNull(r, "EndImei")
                .ContractNo = isStrDbNullReturnEmpty(r, "ContractNo")
                .ContractInfo = isStrDbNullReturnEmpty(r, "ContractInfo")
                .Payer = isStrDbNullReturnEmpty(r, "Payer")
                .SendContactInfo = isStrDbNullReturnEmpty(r, "SendContactInfo")
                .Rcv_ContactInfo = isStrDbNullReturnEmpty(r, "Rcv_ContactInfo")
                .Rcv_Info = isStrDbNullReturnEmpty(r, "Rcv_Info")
                ' From this column to the end, every value is read directly by name. The row must
                ' therefore contain all of these columns, because SqlDataReader throws for an
                ' unknown column name, and the row then comes back as Nothing. A query that
                ' selects only some FiveData columns cannot be mapped here.
                .dispatch_site = r("DISPATCH_SITE")
                .dispatcher_longin_name = r("DISPATCHER_LONGIN_NAME")
                .dispatcher_user_name = r("DISPATCHER_USER_NAME")
                .arriveAckDate = r("arriveAckDate")
                .arriveAckImei = r("arriveAckImei")
                .PROJECT_OA_LOGIN = r("PROJECT_OA_LOGIN")
                .RCV_LINKMAN_OA_LOGIN = r("RCV_LINKMAN_OA_LOGIN")
                .dispatcher_Type = r("dispatcher_Type")
                .Header_Remark = r("Header_Remark")
                .SIGNIN_USER_NAME = r("SIGNIN_USER_NAME")
                .Send_Code = r("Send_Code")
                .Send_Site_Code = r("Send_Site_Code")
                .Rcv_Code = r("Rcv_Code")
                .Rcv_Site_Code = r("Rcv_Site_Code")
                .Dispatch_Site_Code = r("Dispatch_Site_Code")
                .Lms_Rcv_Code = r("Lms_Rcv_Code")
                .Lms_Rcv_Name = r("Lms_Rcv_Name")
                .syncType = r("syncType")
                .send_linkman = r("send_linkman")
                .send_linkphone = r("send_linkphone")
                .rcv_linkphone = r("rcv_linkphone")
                .po_order_num = r("po_order_num")
                .buyer = r("buyer")
                .charge_forward_name = r("charge_forward_name")
                .PCTZ_NUM = r("PCTZ_NUM")
                .FHTZ_NUM = r("FHTZ_NUM")
                .UNLOAD_TYPE = r("UNLOAD_TYPE")
                .UNLOAD_DESC = r("UNLOAD_DESC")
                .FHTZ_CREATE_BY = r("FHTZ_CREATE_BY")
                .FHTZ_SUBMIT_DATE = r("FHTZ_SUBMIT_DATE")
                .load_user = r("load_user")
                .PCTZ_SUBMIT_DATE = r("PCTZ_SUBMIT_DATE")
                .unload_id = r("unload_id")
                .pctz_created_by = r("pctz_created_by")
                .Rcv_LinkMan = r("Rcv_LinkMan")

                .Dispatch_Site_Name = r("Dispatch_Site_Name")
                .pm_phone = r("pm_phone")
            End With
            Return fiveData
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates to the overload that takes a connection. A failure to
    ''' open is logged and gives -1, the same value a failed update gives.
    ''' </summary>
    Public Function UpdateProject(proj As ClassZenriRenProject, dbStr As String) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateProject(proj, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateProject")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Finds the row by the trimmed project_no and rewrites name, region, status and person in
    ''' charge. Each of these is trimmed and has its single quotes doubled. createTime is set to the
    ''' current time on every update, so it records the last update, not the insert. The result is
    ''' whatever SqlExecuteNonQuery returns, or -1 if an exception is thrown.
    ''' </summary>
    Public Function UpdateProject(proj As ClassZenriRenProject, sqlConn As SqlClient.SqlConnection) As Integer
        Try
            With proj
                Dim sql As String = "UPDATE ZenriRenProject  SET  project_name ='" + Replace(Trim(.project_name), "'", "''") + "', region ='" + Replace(Trim(.region), "'", "''") + "', status ='" + Replace(Trim(.status), "'", "''") + "', person_cn_charge_account ='" + Replace(Trim(.person_cn_charge_account), "'", "''") + "', person_cn_charge_name = '" + Replace(Trim(.person_cn_charge_name), "'", "''") + "', createTime='" & ToSqlDateText(Now) & "'   WHERE (project_no = '" + Replace(Trim(proj.project_no), "'", "''") + "')"
                Return SqlExecuteNonQuery(sqlConn, sql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateProject")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Wrapper that opens a connection for the overload below. A connection failure is logged and
    ''' gives Nothing, which looks the same as finding no project.
    ''' </summary>
    Function GetProjectByPerson_cn_charge_account(person_cn_charge_account As String, dbStr As String) As ClassZenriRenProject
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetProjectByPerson_cn_charge_account(person_cn_charge_account, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByPerson_cn_charge_account")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The Return inside the loop ends the method at the first row. When several projects share the
    ''' account, which one comes back depends on the database's row order, because the query has no
    ''' ORDER BY. No row gives Nothing.
    ''' </summary>
    Function GetProjectByPerson_cn_charge_account(person_cn_charge_account As String, sqlConn As SqlClient.SqlConnection) As ClassZenriRenProject
        Try
            Dim cmdText As String = "select * from zenrirenProject where person_cn_charge_account='" + Replace(person_cn_charge_account, "'", "''") + "'"
            Using reader = SqlGetReader(sqlConn, cmdText, "GetProjectByPerson_cn_charge_account")
                While reader.Read
                    Return GetProjectFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByPerson_cn_charge_account")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and delegates. On a connection error it returns Nothing, while the inner
    ''' overload returns an empty list when nothing matches.
    ''' </summary>
    Function GetProjectByCentersn(csn As Integer, dbStr As String) As List(Of ClassZenriRenProject)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetProjectByCentersn(csn, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Projects are linked to a center by matching project_name to GroupInfo.GroupName. A project
    ''' whose name appears in several groups of the same center is returned once per group. No match
    ''' gives an empty list, not Nothing.
    ''' </summary>
    Function GetProjectByCentersn(csn As Integer, sqlConn As SqlClient.SqlConnection) As List(Of ClassZenriRenProject)
        Try
            Dim cmdText As String = "SELECT     zenrirenproject.* FROM  zenrirenproject INNER JOIN  GroupInfo ON zenrirenproject.project_name = GroupInfo.GroupName  where GroupInfo.CenterSN=" & csn
            Using reader = SqlGetReader(sqlConn, cmdText, "GetProjectByCentersn")
                Dim retLst As New List(Of ClassZenriRenProject)
                While reader.Read
                    Dim proj = GetProjectFromReader(reader)
                    If proj IsNot Nothing Then retLst.Add(proj)
                End While
                Return retLst
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper that opens its own connection. An open failure is logged and gives -1.
    ''' </summary>
    Public Function InsertProject(proj As ClassZenriRenProject, dbStr As String) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertProject(proj, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertProject")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts the six text fields, each trimmed and with its quotes doubled. Unlike UpdateProject,
    ''' this statement does not write createTime.
    ''' </summary>
    Public Function InsertProject(proj As ClassZenriRenProject, sqlConn As SqlClient.SqlConnection) As Integer
        Try
            With proj

                Dim sql As String = "INSERT INTO ZenriRenProject (project_no, project_name, region, status, person_cn_charge_account, person_cn_charge_name)VALUES ('" + Replace(Trim(.project_no), "'", "''") + "','" + Replace(Trim(.project_name), "'", "''") + "','" + Replace(Trim(.region), "'", "''") + "','" + Replace(Trim(.status), "'", "''") + "','" + Replace(Trim(.person_cn_charge_account), "'", "''") + "','" + Replace(Trim(.person_cn_charge_name), "'", "''") + "')"
                Return SqlExecuteNonQuery(sqlConn, sql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertProject")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for the parameterless-status overload, which lists every project.
    ''' </summary>
    Function GetProjectListByStatus(dbStr As String) As List(Of ClassZenriRenProject)

        Try
            Using SqlConn As New SqlClient.SqlConnection(dbStr)
                SqlConn.Open()
                Return GetProjectListByStatus(SqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectListByStatus")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Despite the name, this overload applies no status filter and reads the whole table. Rows
    ''' that GetProjectFromReader returns as Nothing are skipped. An empty result is turned into
    ''' Nothing.
    ''' </summary>
    Function GetProjectListByStatus(sqlConn As SqlClient.SqlConnection) As List(Of ClassZenriRenProject)
        Try
            Dim cmdText As String = "SELECT *  FROM  ZenriRenProject "
            Dim retList As New List(Of ClassZenriRenProject)
            Using reader = SqlGetReader(sqlConn, cmdText, "GetProjectListByStatus")
                While reader.Read
                    Dim proj = GetProjectFromReader(reader)
                    If proj IsNot Nothing Then retList.Add(proj)
                End While
            End Using

            If retList.Count > 0 Then
                Return retList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectListByStatus")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Wrapper that opens a connection and forwards the status enum.
    ''' </summary>
    Function GetProjectListByStatus(status As EnumZenriRenProjectStatus, dbStr As String) As List(Of ClassZenriRenProject)
        Try
            Using SqlConn As New SqlClient.SqlConnection(dbStr)
                SqlConn.Open()
                Return GetProjectListByStatus(status, SqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectListByStatus")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The enum member name, not its number, is matched as a substring of the status column. A
    ''' value that is not a defined member makes GetName return Nothing, so the pattern becomes
    ''' '%%'. That pattern matches every project with a non-NULL status.
    ''' </summary>
    Function GetProjectListByStatus(status As EnumZenriRenProjectStatus, sqlConn As SqlClient.SqlConnection) As List(Of ClassZenriRenProject)
        Try
            Dim statusName As String = System.Enum.GetName(GetType(EnumZenriRenProjectStatus), status)
            Dim cmdText As String = "SELECT *  FROM  ZenriRenProject where status like '%" & statusName & "%'"

            Dim retList As New List(Of ClassZenriRenProject)
            Using reader = SqlGetReader(sqlConn, cmdText, "GetProjectListByStatus")
                While reader.Read
                    Dim proj = GetProjectFromReader(reader)
                    If proj IsNot Nothing Then retList.Add(proj)
                End While
            End Using

            If retList.Count > 0 Then
                Return retList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectListByStatus")
        End Try
        Return Nothing
    End Function

    Function GetFiveDataListByProjectNameSendSiteDate(projName As String, sendSiteList As List(Of String), dbStr As String, beginDate As DateTime, endDate As DateTime) As List(Of ClassFiveData)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataListByProjectNameSendSiteDate(projName, sendSiteList, sqlConn, beginDate, endDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataListByProjectNameSendSiteDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The date range is inclusive at both ends. Each header returned then gets its detail rows
    ''' from a separate query by Doc_Number, so n headers cost n+1 queries on the same open
    ''' connection.
    ''' </summary>
    Function GetFiveDataListByProjectNameSendSiteDate(projName As String, sendSiteList As List(Of String), sqlConn As SqlClient.SqlConnection, beginDate As DateTime, endDate As DateTime) As List(Of ClassFiveData)
        Try
            Dim sendSiteCondition As String = ""
            Dim sb As New StringBuilder
            For Each site In sendSiteList
                sb.Append("or Send_Site_Name like '%" & Trim(site) & "%' ")
            Next
            ' Strips the leading "or " (3 characters) from the joined clauses. For sites A and B
            ' this turns "or Send_Site_Name like '%A%' or Send_Site_Name like '%B%' " into " and
            ' (Send_Site_Name like '%A%' or Send_Site_Name like '%B%' )". An empty sendSiteList
            ' leaves the condition as "".
            If sb.Length > 0 Then
                sendSiteCondition = sb.ToString
                sendSiteCondition = Right(sendSiteCondition, sendSiteCondition.Length - 3)
                sendSiteCondition = " and (" & sendSiteCondition & ")"
            End If
            '暂时屏蔽掉sendSite的条件
            Dim cmdText As String = "SELECT * FROM  FiveData  WHERE (Rcv_Name = '" + Replace(projName, "'", "''") + "') AND  beginDate>='" & ToSqlDateText(beginDate) & "' and beginDate<='" & ToSqlDateText(endDate) & "'"

            Dim retLst = GetFiveDataByCmdTxt(sqlConn, cmdText)
            For Each fiveData In retLst
                Dim fiveDetailDataList = GetFiveDetailDataByDocNumber(fiveData.Doc_Number, sqlConn)
                ' When the detail lookup gives Nothing, the header keeps whatever
                ' FiveDetailDataList it already had.
                If fiveDetailDataList IsNot Nothing Then fiveData.FiveDetailDataList = fiveDetailDataList
            Next

            Return retLst
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataListByProjectNameSendSiteDate")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Opens a connection for the overload below. A connection failure and an empty result both
    ''' give Nothing.
    ''' </summary>
    Function GetFiveDataListByProjectNameSendSite(projName As String, sendSite As String, dbStr As String, beginDate As DateTime) As List(Of ClassFiveData)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataListByProjectNameSendSite(projName, sendSite, sqlConn, beginDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataListByProjectNameSendSite")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Consignee and send site must match exactly, beginDate must be strictly later than the given
    ''' date, and only currentState 2 rows are taken. The other range query in this file uses &gt;=
    ''' instead.
    ''' </summary>
    Function GetFiveDataListByProjectNameSendSite(projName As String, sendSite As String, sqlConn As SqlClient.SqlConnection, beginDate As DateTime) As List(Of ClassFiveData)
        Try


            Dim cmdText As String = "SELECT * FROM  FiveData  WHERE (Rcv_Name = '" + Replace(projName, "'", "''") + "') AND (Send_Site_Name = '" + Replace(sendSite, "'", "''") + "') and beginDate>'" & ToSqlDateText(beginDate) & "' and currentState=2"

            Dim retLst As New List(Of ClassFiveData)
            Using reader = SqlGetReader(sqlConn, cmdText, "GetFiveDataListByProjectNameSendSite")
                While reader.Read
                    ' Rows that fail to map are dropped, so the list can be shorter than the
                    ' number of matching rows.
                    Dim fiveData = GetFiveDataFromReader(reader)
                    If fiveData IsNot Nothing Then retLst.Add(fiveData)
                End While
            End Using

            ' No surviving rows gives Nothing rather than an empty list, so callers test only for
            ' Nothing.
            If retLst.Count > 0 Then
                Return retLst
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataListByProjectNameSendSite")
        End Try
        Return Nothing
    End Function




    ''' <summary>
    ''' Opens a connection and delegates to the GetRegionList overload that takes a connection. Any
    ''' failure, including opening the connection, is logged and gives Nothing.
    ''' </summary>
    Function GetRegionList(dbStr As String) As List(Of String)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetRegionList(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRegionList")
        End Try
        Return Nothing
    End Function
End Class
End Namespace
