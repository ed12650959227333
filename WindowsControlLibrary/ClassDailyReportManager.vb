' Reads daily-report rows from SQL Server tables that are split by month. Each lookup has three
' overloads. The connection-string overload opens a connection and calls the date-range overload.
' That one splits the range into DateInMonth slices with GetMonthStr and calls the per-slice
' overload, which queries that month's table and maps each row with GetDailyReportFromReader.
' Vehicle-serial lookups join Vehicle and filter on currentTime; terminal-id lookups read one
' table and filter on systemtime. Every method logs exceptions and returns Nothing instead of
' throwing.
Imports System.Data.SqlClient
Public Class ClassDailyReportManager
    Public Function GetDailyReportByVsnList(ByVal vsnList As String, ByVal startDate As Date, ByVal endDate As Date, ByVal dbStr As String) As List(Of ClassDailyReport)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                ' Returning inside Using disposes the connection afterward; the list has been
                ' fully read by then.
                Return GetDailyReportByVsnList(vsnList, startDate, endDate, sqlConn)
            End Using
        Catch ex As Exception
            ' Errors from opening the connection land here too, so a bad connection string also
            ' yields Nothing.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDailyReportByVsnList")
        End Try
        Return Nothing
    End Function
    Public Function GetDailyReportByVsnList(ByVal vsnList As String, ByVal startDate As Date, ByVal endDate As Date, ByVal sqlConn As SqlConnection) As List(Of ClassDailyReport)
        Try
            Dim ListDateInMonth As New List(Of DateInMonth)
            ' GetMonthStr fills the list in place; each slice gets its own table, named from its
            ' start date.
            GetMonthStr(startDate, endDate, ListDateInMonth)
            Dim myList As New List(Of ClassDailyReport)
            For Each dm As DateInMonth In ListDateInMonth
                Dim myInMonthList As List(Of ClassDailyReport) = GetDailyReportByVsnList(vsnList, sqlConn, dm)
                ' A slice whose query failed returns Nothing and is skipped, so the result holds
                ' only the slices that succeeded.
                If myInMonthList Is Nothing = False Then myList.AddRange(myInMonthList)
            Next
            Return myList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDailyReportByTid")
        End Try
        Return Nothing
    End Function
    Public Function GetDailyReportByVsnList(ByVal VsnList As String, ByVal dbConn As SqlConnection, ByVal dm As DateInMonth) As List(Of ClassDailyReport)
        Try
            Dim tableName As String = GetTableName(dm.StartDate, EnumTableName.dailyReport)
            ' The time bounds are half-open: rows from StartDate up to but not including EndDate.
            Dim strSql As String = "select " & tableName & ".*,vehicle.vehicleno from " & tableName & " INNER Join Vehicle ON " & tableName & _
            ".terminalid=vehicle.terminalid WHERE " & _
             tableName & ".currentTime >= '" & ToSqlDateText(dm.StartDate) & "' AND " & tableName & ".currentTime < '" & ToSqlDateText(dm.EndDate) & "'"
            ' A comma-separated list becomes an OR of serial matches; single quotes are doubled so
            ' they stay inside the SQL literals.
            If VsnList.Contains(",") Then
                Dim tList() As String = VsnList.Split(",")
                Dim strWhere As String = String.Empty
                For Each str As String In tList
                    strWhere &= " or vehicle.vehiclesn='" & str.Replace("'", "''") & "'"
                Next
                ' Mid from position 4 drops the leading " or": for "a,b" the text becomes "
                ' vehicle.vehiclesn='a' or vehicle.vehiclesn='b'".
                strWhere = Mid(strWhere, 4)
                strSql &= " and (" & strWhere & ")"
            Else
                strSql &= " and vehicle.vehiclesn='" & VsnList.Replace("'", "''") & "'"
            End If
            Dim myList As New List(Of ClassDailyReport)
            Using dr As SqlDataReader = SqlGetReader(dbConn, strSql, "GetDailyReportByVsnList")
                Do While dr.Read
                    Dim d As ClassDailyReport = GetDailyReportFromReader(dr)
                    If d Is Nothing = False Then
                        ' Vno comes from the joined vehicleno column, which
                        ' GetDailyReportFromReader does not set.
                        d.Vno = dr("vehicleno")
                        myList.Add(d)
                    End If
                Loop
            End Using
            Return myList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDailyReportByVsnList")
        End Try
        Return Nothing
    End Function
    Public Function GetDailyReportByTid(ByVal tid As String, ByVal startDate As Date, ByVal endDate As Date, ByVal dbStr As String) As List(Of ClassDailyReport)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetDailyReportByTid(tid, startDate, endDate, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDailyReportByTid")
        End Try
        Return Nothing
    End Function
    Public Function GetDailyReportByTid(ByVal tid As String, ByVal startDate As Date, ByVal endDate As Date, ByVal sqlConn As SqlConnection) As List(Of ClassDailyReport)
        Try
            Dim ListDateInMonth As New List(Of DateInMonth)
            GetMonthStr(startDate, endDate, ListDateInMonth)
            Dim myList As New List(Of ClassDailyReport)
            For Each dm As DateInMonth In ListDateInMonth
                Dim myInMonthList As List(Of ClassDailyReport) = GetDailyReportByTid(tid, sqlConn, dm)
                If myInMonthList Is Nothing = False Then myList.AddRange(myInMonthList)
            Next
            Return myList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDailyReportByTid")
        End Try
        Return Nothing
    End Function
    Public Function GetDailyReportByTid(ByVal tid As String, ByVal dbConn As SqlConnection, ByVal dm As DateInMonth) As List(Of ClassDailyReport)
        Try
            Dim tableName As String = GetTableName(dm.StartDate, EnumTableName.dailyReport)
            ' There is no Vehicle join here, so Vno stays unset on the returned reports.
            Dim strSql As String = "select * from " & tableName & " WHERE systemtime >= '" & ToSqlDateText(dm.StartDate) & "' AND systemtime < '" & ToSqlDateText(dm.EndDate) & "'"
            If tid.Contains(",") Then
                Dim tList() As String = tid.Split(",")
                Dim strWhere As String = String.Empty
                For Each str As String In tList
                    strWhere &= "or terminalid='" & str.Replace("'", "''") & "' "
                Next
                ' Starting at position 3 skips "or", and taking Length-3 characters drops the
                ' trailing space: "a,b" gives " terminalid='a' or terminalid='b'".
                strWhere = Mid(strWhere, 3, strWhere.Length - 3)
                strSql &= " and (" & strWhere & ")"
            Else
                strSql &= " and terminalid='" & tid.Replace("'", "''") & "'"
            End If
            ' Logs the full SQL text on every call.
            My.Application.Log.WriteEntry(strSql)
            Dim myList As New List(Of ClassDailyReport)
            Using dr As SqlDataReader = SqlGetReader(dbConn, strSql, "GetDailyReportByTid")
                Do While dr.Read
                    Dim d As ClassDailyReport = GetDailyReportFromReader(dr)
                    If d Is Nothing = False Then myList.Add(d)
                Loop
            End Using
            Return myList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDailyReportByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies fourteen columns into a new report using implicit conversions. A missing column, or a
    ''' DBNull in a numeric or date field, throws, is logged and yields Nothing, which both callers
    ''' skip. Vno, the address fields and maxLat/maxLng are left unset.
    ''' </summary>
    Public Function GetDailyReportFromReader(ByVal r As SqlClient.SqlDataReader) As ClassDailyReport
        Try
            Dim report As New ClassDailyReport
            With report
                .accCount = r("accCount")
                .angle = r("angle")
                .currentTime = r("currentTime")
                .dataUsage = r("dataUsage")
                .dayDistance = r("dayDistance")
                .latitude = r("latitude")
                .longititude = r("longititude")
                .speed = r("speed")
                .systemTime = r("systemTime")
                .terminalid = r("terminalid")
                .totalDistance = r("totalDistance")
                .endDate = r("endDate")
                .endLng = r("endLng")
                .endLat = r("endLat")
            End With
            Return report
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDailyReportFromReader")
        End Try
        Return Nothing
    End Function
End Class
