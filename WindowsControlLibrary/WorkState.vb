''' <summary>
''' Reads and writes work-state records (a tid, a begin and end time, positions, distances, oil
''' levels, a run state and a power flag) that are stored in one database table per month, with the
''' table name coming from GetTableName. For a date range, GetMonthStr splits the range into month
''' slices, each slice is queried against its own table, and the results are merged or summed. Each
''' public operation has an overload that takes a connection string, opens a connection, and hands
''' off to the overload that takes an open SqlConnection. Exceptions are logged and never rethrown;
''' callers get Nothing or -1 instead. ClassWorkState holds one row.
''' </summary>
Public Class ClassWorkStateManager
    ''' <summary>
    ''' The Using block disposes the connection even though the inner call returns from inside it. A
    ''' failure to open the connection is logged and gives Nothing.
    ''' </summary>
    Public Function GetWorkStateList(ByVal tidList As List(Of String), ByVal beginDate As DateTime, ByVal endDate As DateTime, ByVal dbStr As String) As List(Of ClassWorkState)
        Try
            Using conn As New Data.SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return GetWorkStateList(tidList, beginDate, endDate, conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWorkStateList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing rather than an empty list when no month yields rows, so callers must check
    ''' for Nothing before using the result.
    ''' </summary>
    Public Function GetWorkStateList(ByVal tidList As List(Of String), ByVal beginDate As DateTime, ByVal endDate As DateTime, ByVal sqlConn As Data.SqlClient.SqlConnection) As List(Of ClassWorkState)
        Try
            Dim lstDateInMonth As New List(Of DateInMonth)
            ' GetMonthStr fills lstDateInMonth; each entry is then queried against its own month table.
            GetMonthStr(beginDate, endDate, lstDateInMonth)

            Dim resultList As New List(Of ClassWorkState)
            For Each dm As DateInMonth In lstDateInMonth
                Dim result As List(Of ClassWorkState) = Me.GetWorkStateListSingleMonth(tidList, dm, sqlConn)
                ' The single-month query returns Nothing both for an empty month and for a failed
                ' query. A month that fails is therefore skipped, and the other months are still
                ' returned.
                If result IsNot Nothing Then resultList.AddRange(result)
            Next
            If resultList.Count > 0 Then
                Return resultList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWorkStateList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Only rows whose whole interval lies inside the slice are returned (beginDate at or after the
    ''' slice start, endDate at or before the slice end). A record that starts before the slice or
    ''' ends after it is left out.
    ''' </summary>
    Public Function GetWorkStateListSingleMonth(ByVal tidList As List(Of String), ByVal dm As DateInMonth, ByVal sqlConn As Data.SqlClient.SqlConnection) As List(Of ClassWorkState)
        Try
            Dim monthTableName As String = GetTableName(dm.StartDate, EnumTableName.workState)
            Dim sqlstr As String = "SELECT *  FROM  " & monthTableName & " where beginDate>='" & ToSqlDateText(dm.StartDate) & "' and endDate<='" & ToSqlDateText(dm.EndDate) & "'"

            ' Empty tid strings are skipped and single quotes are doubled. If tidList is empty or
            ' holds only empty strings, no tid filter is added and every row in the slice comes
            ' back.
            If tidList.Count > 0 Then
                Dim tidstr As String = ""
                For Each tid As String In tidList
                    If tid.Length > 0 Then
                        tidstr = tidstr & " or tid='" & Replace(tid, "'", "''") & "'"
                    End If
                Next
                If tidstr.Length > 0 Then
                    ' Mid is 1-based, so starting at position 4 drops the leading " or". For
                    ' example, " or tid='A' or tid='B'" (22 chars) becomes " tid='A' or tid='B'",
                    ' which is the last 19 characters.
                    tidstr = Mid(tidstr, 4, tidstr.Length - 4 + 1)
                    sqlstr = sqlstr & " and (" & tidstr & ")"
                End If
            End If

            Using sqlrd As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetWorkStateList")
                Dim result As New List(Of ClassWorkState)
                While sqlrd.Read
                    ' A row that GetClassFromReader cannot map comes back as Nothing and is
                    ' dropped without stopping the read loop.
                    Dim t As ClassWorkState = GetClassFromReader(sqlrd)
                    If t IsNot Nothing Then
                        result.Add(t)
                    End If
                End While
                If result.Count > 0 Then
                    Return result
                Else
                    Return Nothing
                End If
            End Using



        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWorkStateListSingleMonth")
        End Try
        Return Nothing
    End Function


    Public Function Insert(ByVal ws As ClassWorkState, ByVal dbStr As String) As Integer
        Try
            Using conn As New Data.SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return Insert(ws, conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWorkStateManager_Insert")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' The target table is picked from the current time, not from ws.BeginDate, so a record lands
    ''' in the table for the month in which it is inserted. The sn and createDate properties are not
    ''' written. The result is whatever SqlExecuteNonQuery returns, or -1 after an exception.
    ''' </summary>
    Public Function Insert(ByVal ws As ClassWorkState, ByVal sqlConn As Data.SqlClient.SqlConnection) As Integer
        Try
            Dim tableName As String = GetTableName(Now, EnumTableName.workState)
            With ws
                ' Doubles are formatted with the invariant culture so the decimal separator is
                ' always '.', whatever the machine's culture. The enum values go through CStr,
                ' which writes their numeric values.
                Dim sqlstr As String = "INSERT INTO " & tableName & " (tid, beginDate, endDate, currentWorkState, speed, IsPowerOn, BeginLng, BeginLat, EndLng, EndLat, BeginDistance, EndDistance, BeginOil, EndOil)VALUES ('" & Replace(.Tid, "'", "''") & "','" & ToSqlDateText(.BeginDate) & "','" & ToSqlDateText(.EndDate) & "'," & CStr(.CurrentWorkState) & "," & .speed & "," & CStr(.IsPowerOn) & "," & .BeginLng.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .BeginLat.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .EndLng.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .EndLat.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .BeginDistance.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .EndDistance.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .BeginOil.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .EndOil.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
                Return SqlExecuteNonQuery(sqlConn, sqlstr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWorkStateManager_Insert")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Columns are read by name. A DBNull value cannot convert to Double, Date, Integer or String,
    ''' so a NULL in any mapped column throws, and the whole row comes back as Nothing.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassWorkState
        Try
            Dim t As New ClassWorkState
            With t

                .BeginDate = r.Item("BeginDate")
                .BeginDistance = r.Item("BeginDistance")
                .BeginLat = r.Item("BeginLat")
                .BeginLng = r.Item("BeginLng")
                .BeginOil = r.Item("BeginOil")
                .CurrentWorkState = r.Item("CurrentWorkState")
                .EndDate = r.Item("EndDate")
                .EndDistance = r.Item("EndDistance")
                .EndLat = r.Item("EndLat")
                .EndLng = r.Item("EndLng")
                .EndOil = r.Item("EndOil")
                .IsPowerOn = r.Item("IsPowerOn")
                .speed = r.Item("speed")
                .Tid = r.Item("Tid")
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassFromReader_ClassWorkState")
        End Try
        Return Nothing
    End Function

    Public Function GetWorkStateTimeByTid(ByVal dbStr As String, ByVal tid As String, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal workState As EnumCarRunState) As Integer
        Try
            Using conn As New Data.SqlClient.SqlConnection(dbStr)
                conn.Open()
                Return GetWorkStateTimeByTid(conn, tid, startTime, endTime, workState)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWorkStateTimeByTid")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns total seconds summed over the month slices. A slice giving 0 or -1 (an error) adds
    ''' nothing, so 0 can mean either no matching time or failed queries. -1 is returned only if
    ''' splitting the range or the loop itself throws.
    ''' </summary>
    Public Function GetWorkStateTimeByTid(ByVal sqlConn As Data.SqlClient.SqlConnection, ByVal tid As String, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal workState As EnumCarRunState) As Integer
        Try
            Dim lstDateInMonth As New List(Of DateInMonth)
            GetMonthStr(startTime, endTime, lstDateInMonth)
            Dim resultTotal As Integer = 0
            For Each dm As DateInMonth In lstDateInMonth
                Dim singelMonthTime As Integer = GetWorkStateTimeByTidInMonth(sqlConn, tid, dm.StartDate, dm.EndDate, workState, GetTableName(dm.StartDate, EnumTableName.workState))
                If singelMonthTime > 0 Then
                    resultTotal += singelMonthTime
                End If
            Next
            Return resultTotal
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWorkStateTimeByTid")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Unlike the list query, this one filters on createDate, with both bounds exclusive. It
    ''' returns the summed DATEDIFF in seconds; for example, rows lasting 60 s and 90 s give 150.
    ''' </summary>
    Private Function GetWorkStateTimeByTidInMonth(ByVal sqlConn As Data.SqlClient.SqlConnection, ByVal tid As String, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal workState As EnumCarRunState, ByVal monthTable As String) As Integer
        Try
            Dim sb As New System.Text.StringBuilder
            sb.Append(" with tmp as ( ")
            sb.Append(" select DATEDIFF(second,beginDate,endDate) as stateTime  from " & monthTable & "  where tid='" & Replace(tid, "'", "''") & "'  and currentWorkState=" & CStr(workState) & "  and createDate>'" & ToSqlDateText(startTime) & "' and createDate<'" & ToSqlDateText(endTime) & "' ")
            sb.Append(" ) ")
            sb.Append(" select  SUM(stateTime) from tmp ")
            Dim sqlCmd As New SqlClient.SqlCommand
            With sqlCmd
                .CommandText = sb.ToString
                .CommandType = CommandType.Text
                .Connection = sqlConn
                ' When no row matches, SUM gives NULL. CInt of DBNull throws, so the catch block
                ' logs it and returns -1, and the caller then treats that month as contributing no
                ' time.
                Return CInt(.ExecuteScalar)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWorkStateTimeByTidInMonth")
        End Try
        Return -1

    End Function


End Class

''' <summary>
''' One work-state row. The constructor sets BeginDate, EndDate and createDate to the current time,
''' so a new instance has a zero-length interval until those dates are assigned.
''' </summary>
Public Class ClassWorkState
    Public Sub New()
        Me.BeginDate = Now
        Me.EndDate = Now
        Me.createDate = Now
    End Sub
    ''' <summary>
    ''' sn and createDate are not filled by GetClassFromReader and are not sent by Insert.
    ''' </summary>
    Public Property sn As Integer

    Public Property createDate As DateTime

    Public Property EndOil As Double

    Public Property BeginOil As Double

    Public Property EndDistance As Double

    Public Property BeginDistance As Double

    Public Property EndLat As Double

    Public Property EndLng As Double

    Public Property BeginLat As Double

    Public Property BeginLng As Double

    Public Property IsPowerOn As EnumIsPowerOn

    Public Property speed As Integer

    ''' <summary>
    ''' The result is in minutes, whereas GetWorkStateTimeByTid works in seconds. It is negative
    ''' when EndDate is earlier than BeginDate.
    ''' </summary>
    Public ReadOnly Property WorkTime As Long
        Get
            Return DateDiff(DateInterval.Minute, Me.BeginDate, Me.EndDate)
        End Get
    End Property


    Public Property CurrentWorkState As EnumCarRunState
    Public Property EndDate As Date = Now
    Public Property BeginDate As Date = Now
    Public Property Tid As String


End Class
