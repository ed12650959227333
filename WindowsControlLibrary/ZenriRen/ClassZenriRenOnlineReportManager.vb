' Reads and writes rows of the ZenriRenOnlineReport table as ClassZenriRenOnlineReport objects.
' Most lookups come in pairs. One overload runs a parameterised SELECT on a connection the caller
' has already opened. The other opens a connection from a connection string, delegates to the
' first and disposes the connection. Every reader loop converts each row through
' GetZenriRenOnlineReportFromReader and drops rows it returns Nothing for. WriteDb inserts a list
' one row at a time over one shared connection.
Imports System.Data.SqlClient
Namespace ZenriRen
''' <summary>
''' Holds no fields, so one instance can serve any number of calls; all state lives in the
''' connection or list passed in.
''' </summary>
Public Class ClassZenriRenOnlineReportManager
#Region "获取ZenriRenOnlineReport"

    ''' <summary>
    ''' 从指定数据获取计划单信息列表
    ''' </summary>
    ''' <param name="fiveDataID">需要获取的计划单编号</param>
    ''' <param name="sqlConn">打开的数据库链接</param>
    ''' <returns>成功返回计划单列表，不成功返回空</returns>
    Public Function GetReportByFiveDataIDMachineBlade(ByVal fiveDataID As String, ByVal blade_model As String, ByVal machine_model As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassZenriRenOnlineReport)
        ' Any exception is logged as critical and the method falls through to return Nothing, so
        ' callers must tell Nothing (failure) apart from an empty list (query ran, no rows
        ' matched).
        Try
            ' All three filters must match exactly, and rows come back oldest first by createDate.
            Dim Sql As String = "SELECT * FROM ZenriRenOnlineReport WHERE (Doc_number = @Doc_number) and (blade_model = @blade_model) AND (machine_model = @machine_model) order by createDate asc "
            Dim glList As New List(Of ClassZenriRenOnlineReport)
            Using cmd As New SqlCommand(Sql, sqlConn)
                ' A Nothing argument is sent as an empty string rather than dropping that filter,
                ' so it matches only rows whose column holds empty text.
                cmd.Parameters.AddWithValue("@Doc_number", If(fiveDataID, ""))
                cmd.Parameters.AddWithValue("@blade_model", If(blade_model, ""))
                cmd.Parameters.AddWithValue("@machine_model", If(machine_model, ""))
                ' The command runs on the caller's connection, which must already be open; this
                ' method never closes it.
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    Dim gl As ClassZenriRenOnlineReport
                    Do While reader.Read
                        gl = GetZenriRenOnlineReportFromReader(reader)
                        ' Rows the mapper could not convert are silently left out, so the list can
                        ' be shorter than the number of matching rows.
                        If (Not gl Is Nothing) Then
                            glList.Add(gl)
                        End If
                    Loop
                End Using
            End Using
            Return glList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetReportByFiveDataIDMachineBlade")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 从指定数据获取计划单信息列表
    ''' </summary>
    ''' <param name="fiveDataID">需要获取的计划单编号</param>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <returns>成功返回计划单列表，不成功返回空</returns>
    Public Function GetReportByFiveDataIDMachineBlade(ByVal fiveDataID As String, ByVal blade_model As String, ByVal machine_model As String, ByVal dbStr As String) As List(Of ClassZenriRenOnlineReport)
        Try
            ' The Using block disposes the connection only after the inner overload has read every
            ' row into objects, so the returned list does not need the connection afterwards.
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                ' The inner overload catches its own errors and returns Nothing, so this Catch
                ' mainly sees failures from creating or opening the connection.
                Return GetReportByFiveDataIDMachineBlade(fiveDataID, blade_model, machine_model, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetReportByFiveDataIDMachineBlade")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 从指定数据获取计划单信息列表
    ''' </summary>
    ''' <param name="fiveDataID">需要获取的计划单编号</param>
    ''' <param name="sqlConn">打开的数据库链接</param>
    ''' <param name="endDate">截至什么时间</param>
    ''' <returns>成功返回计划单列表，不成功返回空</returns>
    Public Function GetReportByFiveDataID(ByVal fiveDataID As String, ByVal sqlConn As SqlClient.SqlConnection, ByVal endDate As Date) As List(Of ClassZenriRenOnlineReport)
        Try
            ' Same shape as the unfiltered lookup by document number plus an upper bound on
            ' createDate; for example, passing midnight of a day returns only rows created before
            ' that day began.
            Dim Sql As String = "SELECT * FROM ZenriRenOnlineReport WHERE (Doc_number = @Doc_number) and createDate<@endDate order by createDate asc "
            Dim glList As New List(Of ClassZenriRenOnlineReport)
            Using cmd As New SqlCommand(Sql, sqlConn)
                cmd.Parameters.AddWithValue("@Doc_number", If(fiveDataID, ""))
                ' The cut-off is sent as a date value. Rows created exactly at endDate are
                ' excluded by the strict less-than.
                cmd.Parameters.AddWithValue("@endDate", endDate)
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    Dim gl As ClassZenriRenOnlineReport
                    Do While reader.Read
                        gl = GetZenriRenOnlineReportFromReader(reader)
                        If (Not gl Is Nothing) Then
                            glList.Add(gl)
                        End If
                    Loop
                End Using
            End Using
            Return glList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetReportByFiveDataID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 从指定数据获取计划单信息列表
    ''' </summary>
    ''' <param name="fiveDataID">需要获取的计划单编号</param>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <param name="endDate">截至什么时间</param>
    ''' <returns>成功返回计划单列表，不成功返回空</returns>
    Public Function GetReportByFiveDataID(ByVal fiveDataID As String, ByVal dbStr As String, ByVal endDate As Date) As List(Of ClassZenriRenOnlineReport)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                ' Opens its own connection and hands over to the overload taking an open
                ' connection, which does the query and the error handling for the read.
                Return GetReportByFiveDataID(fiveDataID, sqlConn, endDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetReportByFiveDataID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 从指定数据获取计划单信息列表
    ''' </summary>
    ''' <param name="fiveDataID">需要获取的计划单编号</param>
    ''' <param name="sqlConn">打开的数据库链接</param>
    ''' <returns>成功返回计划单列表，不成功返回空</returns>
    Public Function GetReportByFiveDataID(ByVal fiveDataID As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassZenriRenOnlineReport)
        Try
            ' No date bound: every row with this document number, oldest first.
            Dim Sql As String = "SELECT * FROM ZenriRenOnlineReport WHERE (Doc_number = @Doc_number) order by createDate asc "
            Dim glList As New List(Of ClassZenriRenOnlineReport)
            Using cmd As New SqlCommand(Sql, sqlConn)
                cmd.Parameters.AddWithValue("@Doc_number", If(fiveDataID, ""))
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    Dim gl As ClassZenriRenOnlineReport
                    Do While reader.Read
                        gl = GetZenriRenOnlineReportFromReader(reader)
                        If (Not gl Is Nothing) Then
                            glList.Add(gl)
                        End If
                    Loop
                End Using
            End Using
            Return glList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetReportByFiveDataID")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 从指定数据获取计划单信息列表
    ''' </summary>
    ''' <param name="fiveDataID">需要获取的计划单编号</param>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <returns>成功返回计划单列表，不成功返回空</returns>
    Public Function GetReportByFiveDataID(ByVal fiveDataID As String, ByVal dbStr As String) As List(Of ClassZenriRenOnlineReport)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                ' The connection must be opened before delegating, because the inner overload runs
                ' its command without opening it.
                sqlConn.Open()
                Return GetReportByFiveDataID(fiveDataID, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetReportByFiveDataID")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 写入数据库
    ''' </summary>
    Public Function WriteDb(ByVal glList As List(Of ClassZenriRenOnlineReport), ByVal dbStr As String) As Boolean
        ' The outer Try covers opening the connection and iterating the list; the inner Try covers
        ' each single insert.
        Try
            Using dbConn As New SqlConnection(dbStr)
                dbConn.Open()
                ' Starts True and is cleared by any failed insert; a failure does not stop the
                ' loop, and there is no transaction, so rows inserted before and after a failed
                ' one stay written.
                Dim allWritten As Boolean = True
                For Each currentReport As ClassZenriRenOnlineReport In glList
                    Try
                        With currentReport
                            ' createDate, memo, area and currentState are not in the column list,
                            ' so those object values are never stored by this method.
                            Dim sqlStr As String = "INSERT INTO ZenriRenOnlineReport (rowIndex, Rcv_Name, blade_model, Batch_Number, Serial_Number, item_desc, Load_Amount, Carrier_Name, Car_Card_Number, Driver_Phone, Arrive_Date, Rcv_Address, Load_Date, beginDate, Arrive_Address, Req_Pick_Time, gpsDate, gpsAddr, is_Normal, abnormal_explain, is_solve, measure_plan, act_arrival_time, act_discharge_time, act_on_way_time, press_time, reportNo, dischargeMan, Doc_number, category_type, machine_model) VALUES (@rowIndex, @Rcv_Name, @blade_model, @Batch_Number, @Serial_Number, @item_desc, @Load_Amount, @Carrier_Name, @Car_Card_Number, @Driver_Phone, @Arrive_Date, @Rcv_Address, @Load_Date, @beginDate, @Arrive_Address, @Req_Pick_Time, @gpsDate, @gpsAddr, @is_Normal, @abnormal_explain, @is_solve, @measure_plan, @act_arrival_time, @act_discharge_time, @act_on_way_time, @press_time, @reportNo, @dischargeMan, @Doc_number, @category_type, @machine_model) "
                            Using cmd As New SqlCommand(sqlStr, dbConn)
                                ' rowIndex, Load_Amount, act_on_way_time, press_time and
                                ' category_type are Integers and are passed as they are; only the
                                ' String properties get the Nothing-to-empty-string guard.
                                cmd.Parameters.AddWithValue("@rowIndex", .rowIndex)
                                cmd.Parameters.AddWithValue("@Rcv_Name", If(.Rcv_Name, ""))
                                cmd.Parameters.AddWithValue("@blade_model", If(.blade_model, ""))
                                cmd.Parameters.AddWithValue("@Batch_Number", If(.Batch_Number, ""))
                                cmd.Parameters.AddWithValue("@Serial_Number", If(.Serial_Number, ""))
                                cmd.Parameters.AddWithValue("@item_desc", If(.item_desc, ""))
                                cmd.Parameters.AddWithValue("@Load_Amount", .Load_Amount)
                                cmd.Parameters.AddWithValue("@Carrier_Name", If(.Carrier_Name, ""))
                                cmd.Parameters.AddWithValue("@Car_Card_Number", If(.Car_Card_Number, ""))
                                cmd.Parameters.AddWithValue("@Driver_Phone", If(.Driver_Phone, ""))
                                cmd.Parameters.AddWithValue("@Arrive_Date", ToSqlDateText(.Arrive_Date))
                                cmd.Parameters.AddWithValue("@Rcv_Address", If(.Rcv_Address, ""))
                                cmd.Parameters.AddWithValue("@Load_Date", ToSqlDateText(.Load_Date))
                                cmd.Parameters.AddWithValue("@beginDate", ToSqlDateText(.beginDate))
                                cmd.Parameters.AddWithValue("@Arrive_Address", If(.Arrive_Address, ""))
                                cmd.Parameters.AddWithValue("@Req_Pick_Time", ToSqlDateText(.Req_Pick_Time))
                                cmd.Parameters.AddWithValue("@gpsDate", ToSqlDateText(.gpsDate))
                                cmd.Parameters.AddWithValue("@gpsAddr", If(.gpsAddr, ""))
                                ' The Boolean flags are sent as their CStr text, "True" or
                                ' "False".
                                cmd.Parameters.AddWithValue("@is_Normal", CStr(.is_Normal))
                                cmd.Parameters.AddWithValue("@abnormal_explain", If(.abnormal_explain, ""))
                                cmd.Parameters.AddWithValue("@is_solve", CStr(.is_solve))
                                cmd.Parameters.AddWithValue("@measure_plan", If(.measure_plan, ""))
                                cmd.Parameters.AddWithValue("@act_arrival_time", ToSqlDateText(.act_arrival_time))
                                cmd.Parameters.AddWithValue("@act_discharge_time", ToSqlDateText(.act_discharge_time))
                                cmd.Parameters.AddWithValue("@act_on_way_time", .act_on_way_time)
                                cmd.Parameters.AddWithValue("@press_time", .press_time)
                                cmd.Parameters.AddWithValue("@reportNo", If(.reportNo, ""))
                                cmd.Parameters.AddWithValue("@dischargeMan", If(.dischargeMan, ""))
                                cmd.Parameters.AddWithValue("@Doc_number", If(.Doc_number, ""))
                                cmd.Parameters.AddWithValue("@category_type", .category_type)
                                cmd.Parameters.AddWithValue("@machine_model", If(.machine_model, ""))
                                ' One round trip per report, so a list of 50 reports runs 50
                                ' separate INSERT commands on the same open connection.
                                cmd.ExecuteNonQuery()
                            End Using
                        End With
                    Catch ex As Exception
                        ' Tagged WriteDB1 so per-row failures can be told apart in the log from
                        ' connection-level failures tagged WriteDB.
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenOnlineReportManager_WriteDB1")
                        allWritten = False
                    End Try
                Next
                ' True only when every row inserted; an empty list returns True once the
                ' connection has opened.
                Return allWritten
            End Using
        Catch ex As Exception
            ' Reached when the connection string is invalid, opening fails, or glList is Nothing,
            ' since For Each over Nothing throws.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenOnlineReportManager_WriteDB")
        End Try
        Return False
    End Function


    ''' <summary>
    ''' 根据日报日期，获取当日的日报信息
    ''' </summary>
    Public Function GetReportByReportDate(ByVal reportDate As Date, ByVal dbStr As String) As List(Of ClassZenriRenOnlineReport)
        ' reportNo is compared with the report day as eight digits in yyyyMMdd order; for example,
        ' the 5th of March gives text ending in 0305.
        Dim reportDateStr As String = reportDate.ToString("yyyyMMdd")
        ' The pattern holds no % or _ characters, so only reportNo values equal to that
        ' eight-digit text match.
        Dim strSql As String = "SELECT * FROM ZenriRenOnlineReport WHERE reportNo like '" & reportDateStr & "'"
        Dim glList As New List(Of ClassZenriRenOnlineReport)
        ' Unlike the other lookups there is no Try here, so a failure to open the connection
        ' reaches the caller as an exception instead of a Nothing result.
        Using sqlConn As New SqlConnection(dbStr)
            sqlConn.Open()
            Using sqlReader As SqlDataReader = SqlGetReader(sqlConn, strSql, "GetReportByReportDate")
                Dim currentReport As ClassZenriRenOnlineReport
                ' Rows are not ordered by the query, and rows the mapper rejects are skipped as in
                ' the other loops.
                Do While sqlReader.Read
                    currentReport = GetZenriRenOnlineReportFromReader(sqlReader)
                    If Not currentReport Is Nothing Then
                        glList.Add(currentReport)
                    End If
                Loop
            End Using
        End Using
        Return glList
    End Function


#End Region

#Region "ZenriRenOnlineReportFromRow"
    ''' <summary>
    ''' 从表格中获取ZenriRenOnlineReport的信息
    ''' </summary>
    Public Function GetZenriRenOnlineReportFromReader(ByVal r As SqlClient.SqlDataReader) As ClassZenriRenOnlineReport
        Try
            ' A new object starts with the constructor's defaults, and every column read below
            ' overwrites one of them; currentState, memo and area keep their defaults.
            Dim gl As New ClassZenriRenOnlineReport
            With gl
                ' Most columns go through the DbNull helpers, while rowIndex and the five columns
                ' from dischargeMan onward are converted directly from the reader.
                .abnormal_explain = isStrDbNullReturnEmpty(r, "abnormal_explain")
                .act_arrival_time = isDateDbNull(r, "act_arrival_time")
                .act_discharge_time = isDateDbNull(r, "act_discharge_time")
                .act_on_way_time = isIntDbNull(r, "act_on_way_time")
                .Arrive_Address = isStrDbNullReturnEmpty(r, "Arrive_Address")
                .Arrive_Date = isDateDbNull(r, "Arrive_Date")
                .Batch_Number = isStrDbNullReturnEmpty(r, "Batch_Number")
                .beginDate = isDateDbNull(r, "beginDate")
                .blade_model = isStrDbNullReturnEmpty(r, "blade_model")
                .Car_Card_Number = isStrDbNullReturnEmpty(r, "Car_Card_Number")
                .Carrier_Name = isStrDbNullReturnEmpty(r, "Carrier_Name")
                .Driver_Phone = isStrDbNullReturnEmpty(r, "Driver_Phone")
                .gpsAddr = isStrDbNullReturnEmpty(r, "gpsAddr")
                .gpsDate = isDateDbNull(r, "gpsDate")
                .is_Normal = isBooleanDbNull(r, "is_Normal")
                .is_solve = isBooleanDbNull(r, "is_solve")
                .item_desc = isStrDbNullReturnEmpty(r, "item_desc")
                .Load_Amount = isIntDbNull(r, "Load_Amount")
                .Load_Date = isDateDbNull(r, "Load_Date")
                .measure_plan = isStrDbNullReturnEmpty(r, "measure_plan")
                .press_time = isIntDbNull(r, "press_time")
                .Rcv_Address = isStrDbNullReturnEmpty(r, "Rcv_Address")
                .Rcv_Name = isStrDbNullReturnEmpty(r, "Rcv_Name")
                .reportNo = isStrDbNullReturnEmpty(r, "reportNo")
                .Req_Pick_Time = isDateDbNull(r, "Req_Pick_Time")
                ' A DBNull in any directly converted column makes the cast throw, so the whole row
                ' is logged and returned as Nothing, and the calling loops leave it out.
                .rowIndex = CInt(r.Item("rowIndex"))
                .Serial_Number = isStrDbNullReturnEmpty(r, "Serial_Number")
                .dischargeMan = CStr(r.Item("dischargeMan"))
                .Doc_number = CStr(r.Item("Doc_number"))
                .category_type = CInt(r.Item("category_type"))
                ' This stored value is what every lookup sorts on and what the endDate overload
                ' filters on, not the constructor's Now default.
                .createDate = CDate(r.Item("createDate"))
                .machine_model = CStr(r.Item("machine_model"))
            End With
            Return gl
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZenriRenOnlineReportFromReader")
        End Try
        ' Only reached after the Catch, so Nothing always means this row failed to convert.
        Return Nothing
    End Function
#End Region
End Class

''' <summary>
''' Plain data holder for one report row; nothing here checks or limits the values it carries.
''' </summary>
Public Class ClassZenriRenOnlineReport
    ''' <summary>
    ''' Strings start empty and dates start at the moment of construction, so an unfilled date holds
    ''' that time. Rcv_Name, memo and area are not set and stay Nothing.
    ''' </summary>
    Public Sub New()
        abnormal_explain = ""
        ' This runs after the property initializers, so Now replaces the Nothing
        ' (DateTime.MinValue) written on the date property declarations.
        act_arrival_time = Now
        act_discharge_time = Now
        Arrive_Address = ""
        Arrive_Date = Now
        Batch_Number = ""
        beginDate = Now
        blade_model = ""
        Car_Card_Number = ""
        Carrier_Name = ""
        Doc_number = ""
        Driver_Phone = ""
        gpsAddr = ""
        gpsDate = Now
        item_desc = ""
        Load_Date = Now
        machine_model = ""
        measure_plan = ""
        Rcv_Address = ""
        reportNo = ""
        Req_Pick_Time = Now
        Serial_Number = ""
        dischargeMan = ""
        ' Set only here; the manager neither reads nor writes this state from the table.
        currentState = EnumFiveDataState.未知
    End Sub

    ''' <summary>
    ''' 当前状态
    ''' </summary>
    Public Property currentState As EnumFiveDataState
    ''' <summary>
    ''' 机型
    ''' </summary>
    Public Property machine_model As String

    ''' <summary>
    ''' 编号
    ''' </summary>
    Public Property Doc_number As String

    ''' <summary>
    ''' 备注
    ''' </summary>
    Public Property memo As String
    ''' <summary>
    ''' 数据创建时间
    ''' </summary>
    Public Property createDate As DateTime = Now

    Public Property category_type As Integer

    ''' <summary>
    ''' GetReportByReportDate matches this against the yyyyMMdd text of a day.
    ''' </summary>
    Public Property reportNo As String

    ''' <summary>
    ''' Inserted as given and read back with a direct Integer cast, so a NULL in this column makes
    ''' the row unreadable.
    ''' </summary>
    Public Property rowIndex As Integer

    Public Property Rcv_Name As String

    Public Property blade_model As String

    Public Property Batch_Number As String

    Public Property Serial_Number As String

    ''' <summary>
    ''' 送电人
    ''' </summary>
    Public Property dischargeMan As String

    ''' <summary>
    ''' The manager never reads or writes this property, so it only carries values set in memory.
    ''' </summary>
    Public Property area As String

    Public Property item_desc As String

    Public Property Load_Amount As Integer

    Public Property Carrier_Name As String

    Public Property Car_Card_Number As String

    Public Property Driver_Phone As String

    ''' <summary>
    ''' The Nothing initializer is overwritten by the constructor's Now before any caller sees the
    ''' object; the same holds for the other date properties initialized to Nothing.
    ''' </summary>
    Public Property Arrive_Date As Date = Nothing

    Public Property Rcv_Address As String

    Public Property Load_Date As Date = Nothing

    Public Property beginDate As DateTime = Nothing

    Public Property Arrive_Address As String

    Public Property Req_Pick_Time As Date = Nothing

    Public Property gpsDate As Date = Nothing

    ''' <summary>
    ''' Stored and read as text with the same empty-string handling as the other string columns.
    ''' </summary>
    Public Property gpsAddr As String
    ''' <summary>
    ''' GPS状态
    ''' </summary>
    Public Property is_Normal As Boolean

    Public Property abnormal_explain As String

    ''' <summary>
    ''' Like is_Normal, written as "True"/"False" text and read back through the Boolean helper.
    ''' </summary>
    Public Property is_solve As Boolean

    Public Property measure_plan As String

    ''' <summary>
    ''' Overwritten by the constructor's Now like the other date defaults, and replaced by the
    ''' stored column value on read.
    ''' </summary>
    Public Property act_arrival_time As DateTime = Nothing

    Public Property act_discharge_time As DateTime = Nothing
    ''' <summary>
    ''' 司机期望在用多长时间到指定点
    ''' </summary>
    Public Property act_on_way_time As Integer
    ''' <summary>
    ''' 预期送货时间,单位秒
    ''' </summary>
    Public Property press_time As Integer
End Class
End Namespace
