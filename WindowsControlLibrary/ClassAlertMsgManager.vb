Imports System.Data.SqlClient
''' <summary>
''' Reads alert and operation-log rows from SQL Server into ClassAlertMsg lists and writes
''' batch-handling details back onto alert rows. Most public methods come in pairs. One takes a
''' connection string, opens its own connection and delegates to the overload that takes an open
''' SqlConnection. That overload builds the SQL text, runs it through SqlGetReader or
''' SqlExecuteNonQuery and maps each row with one of the row mappers below. Every method catches its
''' own exceptions, logs them as Critical and returns Nothing (or -1 for updates) instead of
''' throwing.
''' </summary>
Public Class ClassAlertMsgManager

#Region "for zenriren"
    ''' <summary>
    ''' Opens a connection just for this call. The Return inside Using hands back a list the inner
    ''' overload has already read in full, and only then is the connection disposed.
    ''' </summary>
    Public Function GetAlertListForZenriRen(ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String, ByVal cars As String, ByVal carriers As String) As List(Of ClassAlertMsg)
        Try
            Using conn As New System.Data.SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return GetAlertListForZenriRen(startTime, endTime, conn, cars, carriers)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertListForZenriRen")
        End Try
        ' Reached when creating, opening or closing the connection throws, since the inner
        ' overload logs and swallows its own errors; the caller cannot tell this apart from a
        ' query failure, which also yields Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Queries one alert table per month in the range, joining alerts to FiveData by TerminalID =
    ''' Gps_Num. It returns the rows with car card number, carrier and document number in place of
    ''' the usual vehicle fields.
    ''' </summary>
    Public Function GetAlertListForZenriRen(ByVal startTime As Date, ByVal endTime As Date, ByVal myConn As SqlConnection, cars As String, ByVal carriers As String) As List(Of ClassAlertMsg)

        Dim rResults As List(Of ClassAlertMsg)
        Try
            Dim MonthList As New List(Of DateInMonth)
            ' GetMonthStr fills MonthList, and each entry's StartDate picks the monthly alert
            ' table through GetTableName. A range spanning three months therefore runs three
            ' queries and appends their rows in MonthList order.
            GetMonthStr(startTime, endTime, MonthList)
            rResults = New List(Of ClassAlertMsg)
            For Each [dim] As DateInMonth In MonthList
                Dim alertTblName As String = GetTableName([dim].StartDate, EnumTableName.alert)
                Dim cmdStr As String = ""
                ' Unlike the other month-split queries, every month table is filtered with the
                ' caller's full startTime/endTime using inclusive >= and <=, not with the month
                ' entry's own bounds.
                cmdStr = " SELECT  FiveData.Doc_Number,   FiveData.Car_Card_Number, FiveData.Carrier_Name, " & alertTblName & ".*  FROM         " + alertTblName + " INNER JOIN                       FiveData ON " &
                    alertTblName & ".TerminalID = FiveData.Gps_Num   where " & _
                     alertTblName & ".date>='" & ToSqlDateText(startTime) & "' and " & _
                      alertTblName & ".date<='" & ToSqlDateText(endTime) & "' "
                ' cars and carriers go through GetSQLStatementsSplitWithComma to form IN lists. An
                ' empty result from it leaves that filter out, so an empty input means all cars or
                ' all carriers.
                Dim c As String = GetSQLStatementsSplitWithComma(cars)
                If c.Length > 0 Then cmdStr &= " and FiveData.Car_Card_Number in (" & c & ") "
                c = GetSQLStatementsSplitWithComma(carriers)
                If c.Length > 0 Then cmdStr &= " and FiveData.Carrier_Name in (" & c & ") "
                ' This ORDER BY applies within one month's query only, so the combined list is
                ' sorted per month block, not across the whole range.
                cmdStr &= " order by FiveData.Doc_Number,FiveData.Car_Card_Number,FiveData.Carrier_Name"


                Using reader As SqlDataReader = SqlGetReader(myConn, cmdStr, "GetAlertListForZenriRen")
                    '-----------------------------------
                    While reader.Read
                        ' The empty vehicle number and -1 are placeholders. Vno, GroupName and Tid
                        ' are overwritten from the joined FiveData columns right after, while Vsn
                        ' stays -1.
                        Dim msg As ClassAlertMsg = GetAlertClassFromDataReader(reader, "", -1)
                        If msg IsNot Nothing Then
                            msg.Vno = reader.Item("Car_Card_Number")
                            msg.GroupName = reader.Item("Carrier_Name")
                            ' Tid here holds Doc_Number rather than the TerminalID the row mapper
                            ' put there.
                            msg.Tid = reader.Item("Doc_Number")
                            rResults.Add(msg)
                        End If
                    End While

                End Using
            Next
            ' An empty month list or no matching rows gives an empty list, not Nothing; Nothing
            ' means an exception was logged.
            Return rResults
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertListForZenriRen")
        End Try
        Return Nothing
    End Function



#End Region
#Region "for oprLog"
    ''' <summary>
    ''' Opens its own connection for one call and delegates; the list is complete before the Using
    ''' disposes the connection.
    ''' </summary>
    Public Function GetOprLogList(ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String, csn As Integer) As List(Of ClassAlertMsg)
        Try
            Using conn As New System.Data.SqlClient.SqlConnection(dbStr)
                conn.Open()

                Return GetOprLogList(startTime, endTime, conn, csn)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOprLogList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the single oprlog table, with no per-month split, for one center between two times.
    ''' </summary>
    Public Function GetOprLogList(ByVal startTime As Date, ByVal endTime As Date, ByVal myConn As SqlConnection, csn As Integer) As List(Of ClassAlertMsg)

        Try
            Dim rResults As New List(Of ClassAlertMsg)
            Dim cmdStr As String
            '1-----------------------------------------oprLog表
            Dim alertTblName As String = "oprlog"
            ' Both time bounds are strict, so an entry stamped exactly at startTime or endTime is
            ' left out. Rows come back in ascending oprDate order.
            cmdStr = "SELECT * FROM " & alertTblName & " WHERE ( (oprDate > '" & ToSqlDateText(startTime) & "') and  (oprDate < '" & ToSqlDateText(endTime) & "') ) and  centersn=" & csn & "  order by oprDate asc"

            Using reader As SqlDataReader = SqlGetReader(myConn, cmdStr, "GetOprLogList")
                '-----------------------------------
                While reader.Read
                    ' Rows the mapper cannot convert come back as Nothing and are skipped rather
                    ' than ending the read.
                    Dim msg As ClassAlertMsg = GetOprLogFromDataReader(reader)
                    If msg IsNot Nothing Then
                        rResults.Add(msg)
                    End If
                End While
                Return rResults

            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOprLogList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one oprlog row onto ClassAlertMsg by reusing its alert fields: oprDate becomes
    ''' AlertTime, centersn becomes BatchCsn and the oprlog text becomes MsgContent.
    ''' </summary>
    Public Function GetOprLogFromDataReader(r As SqlDataReader) As ClassAlertMsg
        Try
            With r
                Dim rMsg As New ClassAlertMsg()
                With rMsg
                    .AlertTime = isDateDbNull(r, "oprDate")

                    ' A NULL centersn leaves BatchCsn at whatever ClassAlertMsg starts with
                    ' instead of failing.
                    If Not IsDBNull(r("centersn")) Then .BatchCsn = CInt(r("centersn"))
                    ' This column has no NULL check. A NULL log text makes CStr throw, the Catch
                    ' returns Nothing and the caller drops the row.
                    .MsgContent = Trim(CStr(r("oprlog")))
                End With
                Return rMsg
            End With
        Catch ex As Exception
            ' Errors here are logged under the GetAlertClassFromDataReader label, so log searches
            ' for this method's failures need that name.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertClassFromDataReader")
        End Try
        Return Nothing
    End Function



#End Region
#Region "for Alert"
    ''' <summary>
    ''' Same connection-per-call wrapper; it returns Nothing if the connection cannot be opened.
    ''' </summary>
    Public Function GetLastestAlertMsgListByVehiclesn(ByVal vehiclesn As Integer, ByVal dbStr As String, interval As Integer) As List(Of ClassAlertMsg)
        Try
            Using conn As New System.Data.SqlClient.SqlConnection(dbStr)
                conn.Open()

                Return GetLastestAlertMsgListByVehiclesn(vehiclesn, conn, interval)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastestAlertMsgListByVehiclesn")
        End Try
        Return Nothing
    End Function

    '获取给定时间之前最后半个小时的消息
    Public Function GetLastestAlertMsgListByVehiclesn(ByVal vehiclesn As Integer, ByVal sqlCon As SqlConnection, interval As Integer) As List(Of ClassAlertMsg)
        ' Reads the single Alert table, not the monthly ones, joined to Vehicle by TerminalID for
        ' one VehicleSN.
        Try
            ' interval is added in minutes to the server's GETDATE(), so looking back needs a
            ' negative value. With interval -30 at 10:00 server time, only alerts dated after
            ' 09:30 are kept. The window follows the database server's clock, not this machine's.
            Dim cmdTxt As String = "SELECT Alert.*, Vehicle.VehicleSN, Vehicle.VehicleNO  FROM  Vehicle INNER JOIN Alert ON Vehicle.TerminalID = Alert.TerminalID  WHERE (Alert.date > DATEADD(minute, " &
                interval & ", GETDATE())) AND (Vehicle.VehicleSN = " & vehiclesn & ")"


            Using reader As SqlDataReader = SqlGetReader(sqlCon, cmdTxt, "GetLastestAlertMsgListByVehiclesn")
                '-----------------------------------
                Dim rResults As New List(Of ClassAlertMsg)
                While reader.Read
                    ' Vehicle number and serial come from the joined Vehicle columns and are
                    ' converted to the mapper's String and Integer parameters.
                    Dim msg As ClassAlertMsg = GetAlertClassFromDataReader(reader, reader("vehicleno"), reader("vehiclesn"))
                    If msg IsNot Nothing Then
                        rResults.Add(msg)
                    End If
                End While
                ' No matching rows gives an empty list.
                Return rResults

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastestAlertMsgListByVehiclesn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper that opens a connection and delegates to the center-wide query.
    ''' </summary>
    Public Function GetLastestAlertMsgList(ByVal centersn As Integer, ByVal dbStr As String, interval As Integer) As List(Of ClassAlertMsg)
        Try
            Using conn As New System.Data.SqlClient.SqlConnection(dbStr)
                conn.Open()

                Return GetLastestAlertMsgList(centersn, conn, interval)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastestAlertMsgList")
        End Try
        Return Nothing
    End Function

    '获取给定时间之前最后半个小时的消息
    Public Function GetLastestAlertMsgList(ByVal centersn As Integer, ByVal sqlCon As SqlConnection, interval As Integer) As List(Of ClassAlertMsg)
        ' Uses the same time window as the per-vehicle query, but selects every vehicle whose
        ' _Grouping row has the given CenterSN.
        Try
            ' A vehicle with more than one _Grouping row for the same center has its alerts
            ' returned once per such row, because of the inner join.
            Dim cmdTxt As String = "SELECT _Grouping.CenterSN, Alert.*, Vehicle.VehicleSN, Vehicle.VehicleNO " & _
                " FROM  _Grouping INNER JOIN Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  Alert ON Vehicle.TerminalID = Alert.TerminalID WHERE (_Grouping.CenterSN = " &
                centersn & ") AND (Alert.date > DATEADD(minute, " & interval & ", GETDATE()))"


            Using reader As SqlDataReader = SqlGetReader(sqlCon, cmdTxt, "GetLastestAlertMsgList")
                '-----------------------------------
                Dim rResults As New List(Of ClassAlertMsg)
                While reader.Read
                    Dim msg As ClassAlertMsg = GetAlertClassFromDataReader(reader, reader("vehicleno"), reader("vehiclesn"))
                    If msg IsNot Nothing Then
                        rResults.Add(msg)
                    End If
                End While
                Return rResults

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastestAlertMsgList")
        End Try
        Return Nothing
    End Function

    '获取所有车辆的最新报警 对于车辆到达指定地点，注意，必须准确知道目的地的名称，因为我们的报警信息来自于轨迹的处理，所以在司机到达目的地后就不会有到达地名称的目的地了
    Public Function GetAllVehiclesLastestAlertListByType(ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String, ByVal alertType As EnumAlertBit, ByVal zoneName As String) As List(Of ClassAlertMsg)
        Try
            Using conn As New System.Data.SqlClient.SqlConnection(dbStr)
                conn.Open()

                Return GetAllVehiclesLastestAlertListByType(startTime, endTime, conn, alertType, zoneName)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesLastestAlertListByType")
        End Try
        Return Nothing
    End Function

    '获取所有车辆的最新报警 对于车辆到达指定地点，注意，必须准确知道目的地的名称，因为我们的报警信息来自于轨迹的处理，所以在司机到达目的地后就不会有到达地名称的目的地了
    Public Function GetAllVehiclesLastestAlertListByType(ByVal startTime As Date, ByVal endTime As Date, ByVal myConn As SqlConnection, ByVal alertType As EnumAlertBit, ByVal zoneName As String) As List(Of ClassAlertMsg)

        ' For each month table, returns each terminal's latest alert whose message contains both
        ' the alert type's name and zoneName.
        Try
            Dim MonthList As New List(Of DateInMonth)
            ' startTime and endTime only choose which monthly tables are read. The query has no
            ' date condition, so each table is searched in full.
            GetMonthStr(startTime, endTime, MonthList)
            Dim rResult As New List(Of ClassAlertMsg)
            For Each [dim] As DateInMonth In MonthList
                Dim alertTblName As String = GetTableName([dim].StartDate, EnumTableName.alert)
                '1-----------------------------------------alert表
                Dim typeN As String = [Enum].GetName(GetType(EnumAlertBit), alertType)
                ' The CTE takes, per terminal, the latest date among matching rows, and the outer
                ' query joins back on that date to fetch the full row plus vehicle number and
                ' serial. Two matching rows sharing that date both come back. Because each month
                ' is queried separately, a two-month range can give one row per terminal per
                ' month. zoneName has its single quotes doubled so it stays inside the literal.
                Dim cmdStr As String = "with tmp as  (select terminalid,max(date) as alertTime from " & alertTblName & " as b where message like '%" & typeN & "%' and message like '%" & Replace(zoneName, "'", "''") & "%'  group by terminalid) " & _
                    "select * ,c.vehicleno,c.vehiclesn from " & alertTblName & " as a,tmp as b, vehicle as c  where a.terminalid=b.terminalid and b.terminalid=c.terminalid  and a.date=b.alerttime and message like '%" & typeN & "%' and message like '%" & Replace(zoneName, "'", "''") & "%'  order by a.terminalid asc"

                Using reader As SqlDataReader = SqlGetReader(myConn, cmdStr, "GetAllVehiclesLastestAlertListByType")
                    '-----------------------------------
                    While reader.Read
                        ' This mapper takes vehicle number and serial from the row, which is why
                        ' the query selects them from vehicle.
                        Dim msg As ClassAlertMsg = GetAlertClassFromDataReaderWithVnoVsn(reader)
                        If msg IsNot Nothing Then
                            rResult.Add(msg)
                        End If
                    End While

                End Using
            Next
            Return rResult
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesLastestAlertListByType")
        End Try
        Return Nothing
    End Function

    '按地点名称获取到达、离开报警信息的列表 由于就是为了一个指定地点而做的查询，所以肯定是要跨月查询的.....
    Public Function GetAlertListMutiTypeByZoneName(ByVal startTime As Date, ByVal endTime As Date, ByVal sqlTxt As String, ByVal dbStr As String, ByVal zoneName As String, hasRight As Boolean, Optional ByVal alertStr As String = "", Optional tid As String = "") As List(Of ClassAlertMsg)
        ' sqlTxt is ByVal here, so the SQL text built by the inner overload is not passed back to
        ' this method's caller.
        Try
            Using conn As New System.Data.SqlClient.SqlConnection(dbStr)
                conn.Open()

                Return GetAlertListMutiTypeByZoneName(startTime, endTime, sqlTxt, conn, zoneName, hasRight, alertStr, tid)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertListMutiTypeByZoneName")
        End Try
        Return Nothing
    End Function

    '根据报警类型列表获取指定地点的所有报警信息
    Public Function GetAlertListMutiTypeByZoneName(ByVal startTime As Date, ByVal endTime As Date, ByRef sqlTxt As String, ByVal myConn As SqlConnection, ByVal zoneName As String, hasRight As Boolean, Optional ByVal alertStr As String = "", Optional tid As String = "") As List(Of ClassAlertMsg)

        ' Returns every alert whose message contains zoneName, month by month, optionally limited
        ' to a set of alert types and to one terminal. sqlTxt receives the command of the last
        ' month queried.
        Try
            Dim MonthList As New List(Of DateInMonth)
            GetMonthStr(startTime, endTime, MonthList)
            Dim rResult As New List(Of ClassAlertMsg)

            For Each [dim] As DateInMonth In MonthList

                Dim alertTblName As String = GetTableName([dim].StartDate, EnumTableName.alert)
                Dim cmdStr As String = ""
                Dim orderStr As String
                Dim alertBitS As String = ""
                ' alertStr is a comma list of EnumAlertBit numbers, and each number is turned into
                ' its member name for a LIKE test. Non-numeric entries are skipped and Int rounds
                ' decimals down, so "3,x,5.9" yields 3 and 5.
                If alertStr.Length > 0 Then
                    Dim typeArr() As String = alertStr.Split(",")
                    Dim typeList As New List(Of Integer)
                    For Each typeStr As String In typeArr
                        If IsNumeric(typeStr) Then typeList.Add(Int(typeStr))
                    Next
                    Dim typeN As String
                    ' The loop variable is Int16, so each Integer is narrowed. A value above 32767
                    ' overflows and the Catch returns Nothing.
                    For Each typeVal As Int16 In typeList
                        typeN = [Enum].GetName(GetType(EnumAlertBit), typeVal)
                        alertBitS &= " or a.message like '%" & typeN & "%'"
                    Next
                    ' Every piece starts with " or", so Mid from position 4 drops those three
                    ' characters. For two types the result is " and ( a.message like '%T1%' or
                    ' a.message like '%T2%')", where T1 and T2 are the member names. If no entry
                    ' was numeric, alertBitS stays empty and no type filter is added.
                    If alertBitS.Length > 4 Then
                        alertBitS = Mid(alertBitS, 4, alertBitS.Length - 3)
                        alertBitS = " and (" & alertBitS & ")"
                    End If
                End If


                ' Each table is bounded by its month entry's StartDate and EndDate with strict
                ' comparisons. How closely the result follows the caller's startTime and endTime
                ' therefore depends on the dates GetMonthStr stores.
                cmdStr = "SELECT a.*,b.vehicleno,b.vehiclesn FROM " & alertTblName & " as a,vehicle as b WHERE a.terminalid=b.terminalid and  a.message like '%" & Replace(zoneName, "'", "''") & "%' and ( (a.date > '" & ToSqlDateText([dim].StartDate) & "') and  (a.date < '" & ToSqlDateText([dim].EndDate) & "') ) " & alertBitS
                ' An empty tid means all terminals; otherwise its quotes are doubled and it must
                ' match TerminalID exactly.
                If tid.Length > 0 Then cmdStr &= " and a.terminalid='" & Replace(tid, "'", "''") & "'"

                orderStr = "  order by a.terminalid,a.date asc"

                cmdStr &= orderStr
                ' sqlTxt is overwritten each month, so after a multi-month call it holds only the
                ' last month's command.
                sqlTxt = cmdStr

                '1-----------------------------------------alert表

                Using reader As SqlDataReader = SqlGetReader(myConn, cmdStr, "GetAlertListMutiTypeByZoneName")
                    '-----------------------------------
                    While reader.Read
                        Dim msg As ClassAlertMsg = GetAlertClassFromDataReaderWithVnoVsn(reader)
                        If msg IsNot Nothing Then
                            rResult.Add(msg)
                        End If
                    End While

                End Using
            Next
            Return rResult
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertListMutiTypeByZoneName")
        End Try
        Return Nothing
    End Function

    '根据报警类型列表获取报警信息列表 跨月时使用
    Public Function GetAlertListMutiType(ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String, ByVal vi As ClassVehicleInfo, hasRight As Boolean, ByRef rCmdTxt As String, Optional ByVal alertStr As String = "") As List(Of ClassAlertMsg)
        ' Unlike the zone-name wrapper, rCmdTxt is ByRef here as well, so the caller receives the
        ' last month's SQL text.
        Try
            Using conn As New System.Data.SqlClient.SqlConnection(dbStr)
                conn.Open()

                Return GetAlertListMutiType(startTime, endTime, conn, vi, hasRight, rCmdTxt, alertStr)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertListMutiType")
        End Try
        Return Nothing
    End Function

    '根据报警类型列表获取报警信息列表 跨月时使用
    Public Function GetAlertListMutiType(ByVal startTime As Date, ByVal endTime As Date, ByVal myConn As SqlConnection, ByVal vi As ClassVehicleInfo, hasRight As Boolean, ByRef rCmdTxt As String, Optional ByVal alertStr As String = "") As List(Of ClassAlertMsg)

        ' Returns one vehicle's alerts, month by month, optionally limited to the alert types
        ' listed in alertStr. The type list is parsed and turned into LIKE tests as in
        ' GetAlertListMutiTypeByZoneName, without the table alias.
        Try
            Dim MonthList As New List(Of DateInMonth)
            GetMonthStr(startTime, endTime, MonthList)
            Dim rResults As New List(Of ClassAlertMsg)

            For Each [dim] As DateInMonth In MonthList

                Dim alertTblName As String = GetTableName([dim].StartDate, EnumTableName.alert)
                Dim cmdStr As String = ""
                Dim alertBitS As String = ""
                If alertStr.Length > 0 Then
                    Dim typeArr() As String = alertStr.Split(",")
                    Dim typeList As New List(Of Integer)
                    For Each typeStr As String In typeArr
                        If IsNumeric(typeStr) Then typeList.Add(Int(typeStr))
                    Next
                    Dim typeN As String
                    For Each typeVal As Int16 In typeList
                        typeN = [Enum].GetName(GetType(EnumAlertBit), typeVal)
                        alertBitS &= " or message like '%" & typeN & "%'"
                    Next
                    If alertBitS.Length > 4 Then
                        alertBitS = Mid(alertBitS, 4, alertBitS.Length - 3)
                        alertBitS = " and (" & alertBitS & ")"
                    End If
                End If

                ' vi must not be Nothing: its TId is read here without a check, and a null vi ends
                ' in the Catch with a Nothing result. Rows come back in date order within each
                ' month.
                cmdStr = "SELECT * FROM " & alertTblName & " WHERE (TerminalID = '" & Replace(vi.TId, "'", "''") & "') AND ( (date > '" & ToSqlDateText([dim].StartDate) & "') and  (date < '" & ToSqlDateText([dim].EndDate) & "') ) " & alertBitS & "  order by date asc"
                rCmdTxt = cmdStr

                '1-----------------------------------------alert表

                Using reader As SqlDataReader = SqlGetReader(myConn, cmdStr, "GetAlertListMutiType")
                    '-----------------------------------
                    While reader.Read
                        ' Vehicle number and serial come from vi rather than from the row, since
                        ' this query does not join vehicle.
                        Dim msg As ClassAlertMsg = GetAlertClassFromDataReader(reader, vi.VehicleNO, vi.Vsn)
                        If msg IsNot Nothing Then
                            rResults.Add(msg)
                        End If
                    End While

                End Using
            Next
            Return rResults
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertListMutiType")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper that opens a connection for one call; alertStr is forwarded as the inner overload's
    ''' alertTypeStr.
    ''' </summary>
    Public Function GetAlertList(ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String, ByVal vi As ClassVehicleInfo, Optional ByVal alertStr As String = "") As List(Of ClassAlertMsg)
        Try
            Using conn As New System.Data.SqlClient.SqlConnection(dbStr)
                conn.Open()

                Return GetAlertList(startTime, endTime, conn, vi, alertStr)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns one vehicle's alerts across the monthly tables, optionally keeping only messages
    ''' that contain alertTypeStr.
    ''' </summary>
    Public Function GetAlertList(ByVal startTime As Date, ByVal endTime As Date, ByVal myConn As SqlConnection, ByVal vi As ClassVehicleInfo, Optional ByVal alertTypeStr As String = "") As List(Of ClassAlertMsg)
        Dim rResults As List(Of ClassAlertMsg)
        Try
            ' A missing vehicle returns Nothing straight away, the same result a logged failure
            ' gives.
            If vi Is Nothing Then Return Nothing
            Dim MonthList As New List(Of DateInMonth)
            GetMonthStr(startTime, endTime, MonthList)

            rResults = New List(Of ClassAlertMsg)
            For Each [dim] As DateInMonth In MonthList
                Dim alertTblName As String = GetTableName([dim].StartDate, EnumTableName.alert)
                Dim cmdStr As String = ""
                ' Unlike the multi-type methods, alertTypeStr is matched literally rather than
                ' parsed as enum numbers. cmdStr holds only this clause until the next statement
                ' wraps it into the full query.
                If alertTypeStr.Length > 0 Then cmdStr = " and message like '%" & Replace(alertTypeStr, "'", "''") & "%'"

                ' Month bounds are strict, so a row dated exactly at a month entry's StartDate or
                ' EndDate is not returned.
                cmdStr = "SELECT * FROM " & alertTblName & " WHERE (TerminalID = '" & Replace(vi.TId, "'", "''") & "') AND ( (date > '" & ToSqlDateText([dim].StartDate) & "') and  (date < '" & ToSqlDateText([dim].EndDate) & "') ) " & cmdStr & "  order by date asc"

                Using reader As SqlDataReader = SqlGetReader(myConn, cmdStr, "GetAlertList")
                    '-----------------------------------
                    While reader.Read
                        Dim msg As ClassAlertMsg = GetAlertClassFromDataReader(reader, vi.VehicleNO, vi.Vsn)
                        If msg IsNot Nothing Then
                            rResults.Add(msg)
                        End If
                    End While

                End Using
            Next
            ' No months or no rows gives an empty list.
            Return rResults
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one alert row that also carries vehicleNo and vehicleSn columns, for queries that join
    ''' the vehicle table.
    ''' </summary>
    Public Function GetAlertClassFromDataReaderWithVnoVsn(r As SqlDataReader) As ClassAlertMsg
        Try
            With r
                Dim rMsg As New ClassAlertMsg()
                ' message has no NULL check. A NULL message makes CStr throw, the whole row maps
                ' to Nothing and callers skip it.
                Dim msgstr As String = Trim(CStr(r("message")))

                ' Nullable columns fall back to defaults: 0 for coordinates, False for isBatched,
                ' empty text for whoBatch, batchDetails and whyAlert, and -1 for csn.
                Dim longi As Single = 0.0F
                If Not IsDBNull(r("longititude")) Then longi = Convert.ToSingle(r("longititude"))
                Dim lati As Single = 0.0F
                If Not IsDBNull(r("latitude")) Then lati = Convert.ToSingle(r("latitude"))

                Dim isBatched As Boolean = False
                If Not IsDBNull(r("isBatched")) Then isBatched = r("isBatched")

                Dim whoBatch As String = String.Empty
                If Not IsDBNull(r("whoBatch")) Then whoBatch = r("whoBatch")

                Dim batchCsn As Integer = -1
                If Not IsDBNull(r("csn")) Then batchCsn = CInt(r("csn"))

                Dim batchDetail As String = String.Empty
                If Not IsDBNull(r("batchDetails")) Then batchDetail = Trim(CStr(r("batchDetails")))
                Dim whyAlert As String = String.Empty
                If Not IsDBNull(r("whyAlert")) Then whyAlert = Trim(CStr(r("whyAlert")))


                With rMsg
                    .AlertTime = isDateDbNull(r, "date")
                    .BatchCsn = batchCsn
                    .BatchDate = isDateDbNull(r, "batchDate")
                    .BatchDetails = batchDetail
                    .IsBatched = isBatched
                    .Latitude = lati
                    .Longtitude = longi
                    .MsgContent = msgstr
                    ' vehicleNo and vehicleSn are read without NULL checks, so a row missing them
                    ' also maps to Nothing.
                    .Vno = CStr(r("vehicleNo"))
                    .Vsn = CInt(r("vehicleSn"))
                    .WhoBatch = whoBatch
                    .WhyAlert = whyAlert
                    ' speed and TerminalID are assigned as read, leaving any conversion to the
                    ' property types of ClassAlertMsg.
                    .speed = (r("speed"))
                    .Tid = r("TerminalID")
                End With
                Return rMsg
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertClassFromDataReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same mapping as GetAlertClassFromDataReaderWithVnoVsn, except that vehicle number and serial
    ''' come from the caller, so the query need not select them.
    ''' </summary>
    Public Function GetAlertClassFromDataReader(r As SqlDataReader, vno As String, vsn As Integer) As ClassAlertMsg
        Try
            With r
                Dim rMsg As New ClassAlertMsg()
                Dim msgstr As String = Trim(CStr(r("message")))

                Dim longi As Single = 0.0F
                If Not IsDBNull(r("longititude")) Then longi = Convert.ToSingle(r("longititude"))
                Dim lati As Single = 0.0F
                If Not IsDBNull(r("latitude")) Then lati = Convert.ToSingle(r("latitude"))

                Dim isBatched As Boolean = False
                If Not IsDBNull(r("isBatched")) Then isBatched = r("isBatched")

                Dim whoBatch As String = String.Empty
                If Not IsDBNull(r("whoBatch")) Then whoBatch = r("whoBatch")

                ' csn stays -1 when NULL; UpdateAlertMsgByTidDate is the method here that writes
                ' it.
                Dim batchCsn As Integer = -1
                If Not IsDBNull(r("csn")) Then batchCsn = CInt(r("csn"))

                Dim batchDetail As String = String.Empty
                If Not IsDBNull(r("batchDetails")) Then batchDetail = Trim(CStr(r("batchDetails")))
                Dim whyAlert As String = String.Empty
                If Not IsDBNull(r("whyAlert")) Then whyAlert = Trim(CStr(r("whyAlert")))


                With rMsg
                    .AlertTime = isDateDbNull(r, "date")
                    .BatchCsn = batchCsn
                    .BatchDate = isDateDbNull(r, "batchDate")
                    .BatchDetails = batchDetail
                    .IsBatched = isBatched
                    .Latitude = lati
                    .Longtitude = longi
                    .MsgContent = msgstr
                    ' vno and vsn are copied unchecked. GetAlertListForZenriRen passes an empty
                    ' string and -1 here and overwrites them afterwards.
                    .Vno = vno
                    .Vsn = vsn
                    .WhoBatch = whoBatch
                    .WhyAlert = whyAlert
                    .speed = (r("speed"))
                    .Tid = r("TerminalID")
                End With
                Return rMsg
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertClassFromDataReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper that opens a connection; -1 from here means the connection step threw.
    ''' </summary>
    Public Function UpdateAlertMsgByTidDate(ByVal dbStr As String, ByVal tid As String, alertTime As Date, csn As Integer, whoBatch As String, batchDetails As String, whyAlert As String) As Integer
        Try
            Using conn As New System.Data.SqlClient.SqlConnection(dbStr)
                conn.Open()

                Return UpdateAlertMsgByTidDate(conn, tid, alertTime, csn, whoBatch, batchDetails, whyAlert)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateAlertMsgByTidDate")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Marks one alert as handled, stamping who handled it, which center, the details, the reason
    ''' and the time.
    ''' </summary>
    Public Function UpdateAlertMsgByTidDate(ByVal sqlConn As SqlConnection, ByVal tid As String, alertTime As Date, csn As Integer, whoBatch As String, batchDetails As String, whyAlert As String) As Integer
        Try
            ' The table is picked from alertTime's month, so the update goes to the same monthly
            ' table that GetAlertMsgByTidDate reads for that time.
            Dim alertTblName As String = GetTableName(alertTime, EnumTableName.alert)

            ' True is concatenated as the text 'True', which SQL Server converts to 1 when the
            ' column is bit. batchDate uses this machine's Now(), not the server clock. The row is
            ' matched on the trimmed TerminalID and the exact date text from ToSqlDateText, so
            ' alertTime must equal the stored value at the precision that function writes.
            Dim cmdTxt As String = "UPDATE  " & alertTblName & " SET isBatched ='" & True & "', whoBatch ='" & Replace(Trim(whoBatch), "'", "''") & "', csn =" & csn & ", batchDate ='" & ToSqlDateText(Now()) & "', batchDetails ='" & Replace(Trim(batchDetails), "'", "''") & "', whyAlert ='" & Replace(Trim(whyAlert), "'", "''") & "' where TerminalID ='" & Replace(Trim(tid), "'", "''") & "' and  date ='" & ToSqlDateText(alertTime) & "'"
            ' Returns whatever SqlExecuteNonQuery reports; -1 from the Catch marks an exception.
            Return SqlExecuteNonQuery(sqlConn, cmdTxt)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateAlertMsgByTidDate")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Wrapper that opens a connection for a single-alert lookup.
    ''' </summary>
    Public Function GetAlertMsgByTidDate(ByVal dbStr As String, ByVal tid As String, alertTime As Date, ByVal vi As ClassVehicleInfo) As ClassAlertMsg
        Try
            Using conn As New System.Data.SqlClient.SqlConnection(dbStr)
                conn.Open()

                Return GetAlertMsgByTidDate(conn, tid, alertTime, vi)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertMsgByTidDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Fetches one alert by terminal and exact time from that time's monthly table.
    ''' </summary>
    Public Function GetAlertMsgByTidDate(ByVal sqlConn As SqlConnection, ByVal tid As String, alertTime As Date, ByVal vi As ClassVehicleInfo) As ClassAlertMsg

        Try
            Dim alertTblName As String = GetTableName(alertTime, EnumTableName.alert)

            Dim cmdTxt As String = "select * from " & alertTblName & " where TerminalID ='" & Replace(Trim(tid), "'", "''") & "' and date ='" & ToSqlDateText(alertTime) & "'"

            Using reader As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetAlertMsgByTidDate")
                '-----------------------------------
                While reader.Read
                    ' Returning inside the loop takes only the first row, so further rows with the
                    ' same terminal and date are ignored. No row at all falls through to Nothing,
                    ' and vi must not be Nothing or the Catch returns Nothing.
                    Return GetAlertClassFromDataReader(reader, vi.VehicleNO, vi.Vsn)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertMsgByTidDate")
        End Try
        Return Nothing
    End Function
#End Region

End Class
