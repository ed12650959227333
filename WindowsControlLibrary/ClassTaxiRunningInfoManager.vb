''' <summary>
''' Reads, inserts and updates taxi trip records kept in per-month tables, choosing each table from
''' a date through GetTableName. Most operations come in pairs: the overload taking a connection
''' string opens a connection and delegates to the overload taking an open SqlConnection, which
''' builds SQL text, runs it through SqlGetReader or SqlExecuteNonQuery and maps rows with
''' GetClassFromReader. Date-range reads split the range into DateInMonth pieces with GetMonthStr
''' and query one table per piece, appending results in piece order. Exceptions are logged through
''' My.Application.Log and become Nothing or 0 instead of being thrown.
''' </summary>
Public Class ClassTaxiRunningInfoManager


    ''' <summary>
    ''' The Using block disposes the connection even though the inner call returns from inside it; a
    ''' failure to open is logged and yields Nothing.
    ''' </summary>
    Public Function GetListByDateForWangYue(ByVal dbStr As String, ByVal tid As String, ByVal beginDate As Date, ByVal endDate As Date) As List(Of ClassTaxiRunningInfo)
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetListByDateForWangYue(cn, tid, beginDate, endDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_GetListByDateForWangYue")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Each DateInMonth piece selects its own month table, and that table is joined to
    ''' taxiCallUserinfo twice: once as the driver, matched on vehicleNo = vno, and once as the
    ''' passenger, matched on zhiGeZheng = phone. Both joins are inner, so a trip without both a
    ''' matching driver row and a matching passenger row is left out.
    ''' </summary>
    Public Function GetListByDateForWangYue(ByVal sqlConn As SqlClient.SqlConnection, ByVal tid As String, ByVal beginDate As Date, ByVal endDate As Date) As List(Of ClassTaxiRunningInfo)
        Try
            Dim lstDateInMonth As New List(Of DateInMonth)
            GetMonthStr(beginDate, endDate, lstDateInMonth)
            Dim lst As New List(Of ClassTaxiRunningInfo)
            For Each item As DateInMonth In lstDateInMonth
                Dim tableName As String = GetTableName(item.StartDate, EnumTableName.TaxiRunningInfo)
                ' The date filter uses the caller's overall beginDate and endDate with inclusive
                ' bounds, not the piece's own StartDate and EndDate. Single quotes in tid are
                ' doubled so they stay inside the string literal.
                Dim sqlstr As String = "SELECT distinct taxiCallUserinfo_1.userName AS driverName, taxiCallUserinfo.userName AS passengerName, taxiCallUserinfo.phone AS passengerPhone, " & _
                             tableName & ".*  FROM " & tableName & " INNER JOIN " & _
                             " taxiCallUserinfo AS taxiCallUserinfo_1 ON " & tableName & ".vehicleNo = taxiCallUserinfo_1.vno INNER JOIN " & _
                             " taxiCallUserinfo ON  " & tableName & ".zhiGeZheng = taxiCallUserinfo.phone " & _
                            " WHERE     ( " & tableName & ".beginDate >= '" & ToSqlDateText(beginDate) & "') AND ( " & tableName & ".beginDate <= '" & ToSqlDateText(endDate) & "') AND ( " & tableName & ".terminalID = '" & Replace(tid, "'", "''") & "') " & _
 " ORDER BY  " & tableName & ".vehicleNo,  " & tableName & ".beginDate"
                Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassTaxiRunningInfoManager_GetListByDateForWangYue")
                    While r.Read
                        Dim t As ClassTaxiRunningInfo = GetClassFromReader(r)
                        ' GetClassFromReader returns Nothing when a row cannot be mapped, and such
                        ' rows are skipped rather than ending the loop.
                        If t IsNot Nothing Then
                            ' These aliased join columns are assigned through implicit conversion.
                            ' A DBNull value throws, and the Catch below then discards the whole
                            ' list and returns Nothing.
                            t.driverName = r("driverName")
                            t.passengerPhone = r("passengerPhone")
                            t.passengerName = r("passengerName")
                            lst.Add(t)
                        End If
                    End While
                End Using
            Next
            ' Rows are sorted by vehicleNo and then beginDate only within each month table. Across
            ' months the list runs month after month, so a vehicle's trips can appear in several
            ' separate runs.
            Return lst
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_GetListByDateForWangYue")
        End Try
        ' An exception in any later month also discards rows already collected from earlier
        ' months.
        Return Nothing
    End Function

    Public Function GetListByDate(ByVal dbStr As String, ByVal tid As String, ByVal beginDate As Date, ByVal endDate As Date) As List(Of ClassTaxiRunningInfo)
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetListByDate(cn, tid, beginDate, endDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_GetListByDate")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Unlike the WangYue variant, this query has no joins and filters each month table by the
    ''' piece's own StartDate and EndDate with strict comparisons. A trip whose beginDate equals a
    ''' piece boundary exactly is therefore not matched.
    ''' </summary>
    Public Function GetListByDate(ByVal sqlConn As SqlClient.SqlConnection, ByVal tid As String, ByVal beginDate As Date, ByVal endDate As Date) As List(Of ClassTaxiRunningInfo)
        Try
            Dim lstDateInMonth As New List(Of DateInMonth)
            GetMonthStr(beginDate, endDate, lstDateInMonth)
            Dim lst As New List(Of ClassTaxiRunningInfo)
            For Each item As DateInMonth In lstDateInMonth
                Dim tableName As String = GetTableName(item.StartDate, EnumTableName.TaxiRunningInfo)
                Dim sqlstr As String = "select * from " & tableName & " where (beginDate > '" & ToSqlDateText(item.StartDate) & "') AND (beginDate < '" & ToSqlDateText(item.EndDate) & "') AND (terminalID = '" & Replace(tid, "'", "''") & "') order by vehicleno asc ,begindate asc"
                Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassTaxiRunningInfoManager_GetListByDate")
                    While r.Read
                        Dim t As ClassTaxiRunningInfo = GetClassFromReader(r)
                        If t IsNot Nothing Then
                            lst.Add(t)
                        End If
                    End While
                End Using
            Next
            Return lst
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_GetListByDate")
        End Try
        Return Nothing
    End Function


    Public Function GetClass(ByVal dbStr As String, ByVal dianZhaoID As UInt32, ByVal zhiGeZheng As String, ByVal beginDate As Date, ByVal endDate As Date, ByVal yingYunZheng As String, ByVal yingYunID As Integer) As ClassTaxiRunningInfo
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetClass(cn, dianZhaoID, zhiGeZheng, beginDate, endDate, yingYunZheng, yingYunID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_ GetClass1")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Only the month table for beginDate is searched, even when endDate falls in a later month. A
    ''' row must match the inclusive date range and all four identifiers.
    ''' </summary>
    Public Function GetClass(ByVal sqlConn As SqlClient.SqlConnection, ByVal dianZhaoID As UInt32, ByVal zhiGeZheng As String, ByVal beginDate As Date, ByVal endDate As Date, ByVal yingYunZheng As String, ByVal yingYunID As Integer) As ClassTaxiRunningInfo
        Try
            Dim tableName As String = GetTableName(beginDate, EnumTableName.TaxiRunningInfo)
            ' dianZhaoID and yingYunID are numeric and are concatenated without quotes; the two
            ' string keys have their quotes doubled.
            Dim sqlstr As String = "select * from " & tableName & " where (beginDate >= '" & ToSqlDateText(beginDate) & "') AND (beginDate <= '" & ToSqlDateText(endDate) & "') AND (zhiGeZheng = '" & Replace(zhiGeZheng, "'", "''") & _
             "') and dianZhaoID=" & dianZhaoID & " and yingYunZheng='" & Replace(yingYunZheng, "'", "''") & "' and yingYunID=" & yingYunID
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassTaxiRunningInfoManager_ GetClass1")
                While r.Read
                    ' Returning inside the loop yields the first matching row, and the Using block
                    ' still closes the reader. When no row matches, execution falls through to
                    ' Return Nothing.
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_ GetClass1")
        End Try
        Return Nothing
    End Function

    Public Function Update(ByVal dbStr As String, ByVal dianZhaoID As UInt32, ByVal zhiGeZheng As String, ByVal beginDate As Date, ByVal endDate As Date, ByVal yingYunZheng As String, ByVal yingYunID As Integer, ByVal pingJia As EnumPingJiaQi) As Integer
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return Update(cn, dianZhaoID, zhiGeZheng, beginDate, endDate, yingYunZheng, yingYunID, pingJia)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_ Update")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Sets pingjia on every row in beginDate's month table that matches the same keys GetClass
    ''' uses. The result is SqlExecuteNonQuery's return value, or 0 when an exception is caught.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlClient.SqlConnection, ByVal dianZhaoID As UInt32, ByVal zhiGeZheng As String, ByVal beginDate As Date, ByVal endDate As Date, ByVal yingYunZheng As String, ByVal yingYunID As Integer, ByVal pingJia As EnumPingJiaQi) As Integer
        Try
            Dim tableName As String = GetTableName(beginDate, EnumTableName.TaxiRunningInfo)
            ' Concatenating the enum inserts its underlying numeric value into the SQL text.
            Dim sqlstr As String = "update " & tableName & " set pingjia=" & pingJia & " where (beginDate >= '" & ToSqlDateText(beginDate) & "') AND (beginDate <= '" & ToSqlDateText(endDate) & "') AND (zhiGeZheng = '" & Replace(zhiGeZheng, "'", "''") & _
             "') and dianZhaoID=" & dianZhaoID & " and yingYunZheng='" & Replace(yingYunZheng, "'", "''") & "' and yingYunID=" & yingYunID
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_ Update")
        End Try
        Return 0
    End Function

    Public Function GetClass(ByVal dbStr As String, ByVal dianZhaoID As UInt32, _
                             ByVal yingYunID As UInt32, ByVal zhiGeZheng As String, ByVal startDate As Date, ByVal endDate As Date) As ClassTaxiRunningInfo
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetClass(cn, dianZhaoID, yingYunID, zhiGeZheng, startDate, endDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_ GetClass")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches the month tables one piece at a time and returns the first row found, so earlier
    ''' months take priority. Each piece uses strict bounds on its own StartDate and EndDate, and
    ''' yingYunZheng is not part of the match here.
    ''' </summary>
    Public Function GetClass(ByVal sqlConn As SqlClient.SqlConnection, ByVal dianZhaoID As UInt32, _
                             ByVal yingYunID As UInt32, ByVal zhiGeZheng As String, ByVal startDate As Date, ByVal endDate As Date) As ClassTaxiRunningInfo
        Try
            Dim lstDateInMonth As New List(Of DateInMonth)
            GetMonthStr(startDate, endDate, lstDateInMonth)
            For Each item As DateInMonth In lstDateInMonth
                Dim tableName As String = GetTableName(item.StartDate, EnumTableName.TaxiRunningInfo)
                Dim sqlstr As String = "select * from " & tableName & " where (beginDate > '" & ToSqlDateText(item.StartDate) & "') AND (beginDate < '" & ToSqlDateText(item.EndDate) & "') AND (zhiGeZheng = '" & Replace(zhiGeZheng, "'", "''") & _
                    "') and dianZhaoID=" & dianZhaoID & " and yingYunID=" & yingYunID
                Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassTaxiRunningInfoManager_ GetClass")
                    While r.Read
                        ' Returns from inside both loops, so later month tables are never queried
                        ' once a row is found.
                        Return GetClassFromReader(r)
                    End While
                End Using
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_ GetClass")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Every column is read by name. A missing column, a DBNull going into a non-nullable field or
    ''' a failed conversion throws, and the method then logs and returns Nothing. The list readers
    ''' above skip such rows, while the GetClass lookups pass that Nothing straight back to their
    ''' caller.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassTaxiRunningInfo
        Try
            Dim t As New ClassTaxiRunningInfo
            With t
                .beginDate = r("beginDate")
                .countDistance = r("countDistance")
                .createDate = r("createDate")
                .currentCarNumber = r("currentCarNumber")
                .dianZhaoID = r("dianZhaoID")
                .endDate = r("endDate")
                .endLat = r("endLat")
                .endLng = r("endLng")
                .extendFei = r("extendFei")
                .loadOffDistance = r("loadOffDistance")
                .pingJia = r("pingJia")
                .pingJiaID = r("pingJiaID")
                .sn = r("sn")
                .startLat = r("startLat")
                .startLng = r("startLng")
                .terminalID = r("terminalID")
                .tradeFei = r("tradeFei")
                .tradeType = r("tradeType")
                .vehicleNo = r("vehicleNo")
                .weiTimeSecond = r("weiTimeSecond")
                .yingYunID = r("yingYunID")
                .yingYunZheng = r("yingYunZheng")
                .zhiGeZheng = r("zhiGeZheng")
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_GetClassFromReader")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' When the Catch runs, the function ends without an explicit Return, so it returns the Integer
    ''' default of 0.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiRunningInfo) As Integer
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return Insert(cn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_Insert")
        End Try
    End Function

    ''' <summary>
    ''' The target table comes from t.beginDate, which is the same month GetClass and Update with a
    ''' beginDate argument look in, so a record can be found again by its start date.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassTaxiRunningInfo) As Integer
        Try
            With t
                Dim tableName As String = GetTableName(.beginDate, EnumTableName.TaxiRunningInfo)
                Dim sqlstr As String = "INSERT INTO " & tableName & _
                    " (terminalID, startLng, startLat, endLng, endLat, yingYunID, pingJiaID, pingJia, dianZhaoID, vehicleNo, yingYunZheng, zhiGeZheng, beginDate, endDate, "
                ' Floating-point values are formatted with InvariantCulture so the decimal
                ' separator is always a dot. Under a culture that writes a comma, for example
                ' 113,25, the comma would split one value into two and break the VALUES list.
                sqlstr = sqlstr & " countDistance, loadOffDistance, extendFei, weiTimeSecond, tradeFei, currentCarNumber, tradeType, createDate) VALUES ('" & _
                    Replace(.terminalID, "'", "''") & "'," & Convert.ToString(.startLng, Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(.startLat, Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(.endLng, Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(.endLat, Globalization.CultureInfo.InvariantCulture) & "," & .yingYunID & "," & .pingJiaID & "," & .pingJia & "," & .dianZhaoID & ",'" & Replace(.vehicleNo, "'", "''") & "','" & Replace(.yingYunZheng, "'", "''") & "','" & Replace(.zhiGeZheng, "'", "''") & "','" & ToSqlDateText(.beginDate) & "','" & ToSqlDateText(.endDate) & "',"
                ' weiTimeSecond and tradeType are concatenated without explicit culture
                ' formatting, while the other numeric fields use InvariantCulture.
                sqlstr = sqlstr & Convert.ToString(.countDistance, Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(.loadOffDistance, Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(.extendFei, Globalization.CultureInfo.InvariantCulture) & "," & .weiTimeSecond & "," & Convert.ToString(.tradeFei, Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(.currentCarNumber, Globalization.CultureInfo.InvariantCulture) & "," & .tradeType & ",'" & ToSqlDateText(.createDate) & "')"
                Return SqlExecuteNonQuery(sqlConn, sqlstr)
            End With
        Catch ex As Exception
            ' As with the other overload, the function falls off the end after logging and returns
            ' 0.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiRunningInfoManager_Insert")
        End Try
    End Function

End Class
