' Reads and writes SQL Server rows for client login events (ClientEvent), operation logs (oprLog)
' and a staging table (oprLogTmp), returning them as ClassClientEventLog and ClassOprLog objects.
' Most public operations come in pairs: the connection-string overload opens and disposes its own
' connection, then delegates to the overload that takes an open SqlConnection, so a caller holding
' a connection can run several calls on it. Every method catches its exceptions, logs them and
' returns Nothing or False, so callers must test for those values. Private mappers turn one row
' into an object or Nothing, and the list builders skip the Nothing rows.
Option Strict On
Option Explicit On
Imports System.Data.SqlClient

Public Class ClassOprEventLogManager
    ''' <summary>
    ''' The connection overload's result is returned from inside the Using, so the connection closes
    ''' only after the list has been fully read. A failed Open is logged and yields Nothing.
    ''' </summary>
    Public Function GetLoginCountInfo(dbStr As String, st As Date, et As Date) As List(Of ClassOprLog)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetLoginCountInfo(sqlConn, st, et)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLoginCountInfo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Counts ClientEvent logins per user between st and et, inclusive at both ends, unlike
    ''' GetClientEventLog and GetOprLog. The inner join to UserInfo drops logins whose name has no
    ''' UserInfo row. Each item reuses ClassOprLog fields: userName holds the name, oprNum the count
    ''' and tag the contactuser. Example: logins at 09:00, 12:00 and 18:00 with st 09:00 and et
    ''' 12:00 give oprNum 2.
    ''' </summary>
    Public Function GetLoginCountInfo(sqlConn As SqlConnection, st As Date, et As Date) As List(Of ClassOprLog)
        Try
            ' st and et are written as ISO 8601 text, which SQL Server reads under any settings.
            Dim sqlstr As String = "select UserInfo.UserName,count(userinfo.username) as loginCount,userinfo.contactuser  from  ClientEvent INNER Join" & _
                                 "   UserInfo ON ClientEvent.ClientUserName = UserInfo.UserName  where ClientEvent.logintime>='" & ToSqlDateText(st) & _
                                 "'  and ClientEvent.logintime<='" & ToSqlDateText(et) & "' group by userinfo.username ,userinfo.contactuser "
            Dim list As New List(Of ClassOprLog)
            Using reader As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetLoginCountInfo")
                Dim t As ClassOprLog
                Do While reader.Read
                    t = New ClassOprLog
                    With t
                        .userName = CStr(reader("UserName"))
                        .oprNum = CInt(reader("loginCount"))
                        ' A NULL contactuser makes CStr throw, so the whole call logs the error
                        ' and returns Nothing rather than a partial list.
                        .tag = CStr(reader("contactuser"))
                    End With
                    list.Add(t)
                Loop
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLoginCountInfo")
        End Try
        Return Nothing
    End Function
    Public Function ClearOprlogTmp(dbStr As String) As Boolean
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return ClearOprlogTmp(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOprEventLogManager_ClearOprlogTmp")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Empties oprLogTmp in one statement. The result is True whenever the helper returns anything
    ''' but zero, so a negative value also counts as success.
    ''' </summary>
    Public Function ClearOprlogTmp(sqlConn As SqlConnection) As Boolean
        Try
            Dim sqlstr As String = "truncate table oprlogtmp"
            Return SqlExecuteNonQuery(sqlConn, sqlstr) <> 0
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOprEventLogManager_ClearOprlogTmp")
        End Try
        Return False
    End Function
    Public Function GetOprLogTmp(dbStr As String) As List(Of ClassOprLog)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetOprLogTmp(sqlConn)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOprEventLogManager_GetOprLogTmp")
        End Try
        Return Nothing
    End Function
    Public Function GetOprLogTmp(sqlConn As SqlConnection) As List(Of ClassOprLog)
        Try
            ' The mapper reads columns by name, so oprLogTmp must have centersn, oprDate, oprlog,
            ' oprNum and oprState; any other columns are ignored.
            Dim sqlstr As String = "select * from oprLogTmp"
            Using reader As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassOprEventLogManager_GetOprLogTmp")
                Dim re As New List(Of ClassOprLog)
                Dim t As ClassOprLog
                Do While reader.Read
                    ' Rows that fail conversion come back as Nothing and are dropped, so the list
                    ' can be shorter than the table.
                    t = GetClassOprlogTmpFromReader(reader)
                    If t IsNot Nothing Then
                        re.Add(t)
                    End If
                Loop
                Return re
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOprEventLogManager_GetOprLogTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' This query has no open-connection overload and opens its own connection on every call. Both
    ''' date bounds are exclusive: a login exactly at startDate or endDate is left out.
    ''' </summary>
    Public Function GetClientEventLog(csn As Integer, startDate As Date, endDate As Date, dbStr As String) As List(Of ClassClientEventLog)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Dim sqlstr As String = "SELECT SN, ClientUserName, ClientIP, ClientPort, LoginTime, LogoutTime, IsOnLine, centersn  FROM ClientEvent " & _
                               " WHERE (centersn = " & csn & ") AND (LoginTime > '" & ToSqlDateText(startDate) & "' AND LoginTime < '" & ToSqlDateText(endDate) & "')"
                Dim list As New List(Of ClassClientEventLog)
                Using reader As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetClientEventLog")
                    Dim t As ClassClientEventLog
                    Do While reader.Read
                        t = GetClientEventLogFromReader(reader)
                        If t IsNot Nothing Then
                            list.Add(t)
                        End If
                    Loop
                End Using
                ' The list is returned inside both Using blocks, so the reader closes before the
                ' connection does.
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClientEventLog")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' centersn, ClientPort and ClientUserName go through the helper functions, while ClientIP,
    ''' IsOnLine, LoginTime and SN use direct conversions. A NULL in any of those four makes the
    ''' conversion throw, so the row is logged and returned as Nothing for the caller to skip.
    ''' </summary>
    Private Function GetClientEventLogFromReader(r As SqlDataReader) As ClassClientEventLog
        Try
            Dim t As New ClassClientEventLog
            With t
                .centersn = isIntDbNull(r, "centersn")
                .ClientIP = CStr(r("ClientIP"))
                .ClientPort = isIntDbNull(r, "ClientPort")
                .ClientUserName = isStrDbNullReturnEmpty(r, "ClientUserName")
                .IsOnLine = CBool(r("IsOnLine"))
                .LoginTime = CDate(r("LoginTime"))
                .SN = CInt(r("SN"))
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClientEventLogFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Follows the same connection-owning wrapper pattern as the other string overloads; a failed
    ''' Open returns False.
    ''' </summary>
    Public Function InsertEventLog(csn As Integer, isLogin As Boolean, userName As String, clientIP As String, clientPort As Integer, dbStr As String) As Boolean
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertEventLog(csn, isLogin, userName, clientIP, clientPort, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertEventLog")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Writes one ClientEvent row with LoginTime and LogoutTime both set to the current local time.
    ''' Now is read twice, so the two values can differ slightly. isLogin becomes IsOnLine as the
    ''' text True or False, which SQL Server converts to a bit. Returns True only when the insert
    ''' reports at least one affected row.
    ''' </summary>
    Public Function InsertEventLog(csn As Integer, isLogin As Boolean, userName As String, clientIP As String, clientPort As Integer, sqlconn As SqlConnection) As Boolean
        Try
            Dim sqlStr As String = "INSERT INTO ClientEvent (centersn,ClientUserName, ClientIP, ClientPort, LoginTime, LogoutTime, IsOnLine) " & _
              "  VALUES (" & csn & ",@userName,@clientIP," & clientPort & ",'" & ToSqlDateText(Now) & "','" & ToSqlDateText(Now) & "','" & isLogin & "')"
            Dim tmp As Integer
            Using cmd As New SqlCommand(sqlStr, sqlconn)
                ' AddWithValue infers an nvarchar type from the string. A Nothing argument is
                ' replaced by an empty string so the parameter always has a value.
                cmd.Parameters.AddWithValue("@userName", If(userName, String.Empty))
                cmd.Parameters.AddWithValue("@clientIP", If(clientIP, String.Empty))
                tmp = cmd.ExecuteNonQuery()
            End Using
            If tmp > 0 Then
                Return True
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertEventLog")
        End Try
        Return False
    End Function

    Public Function InsertOprLog(csn As Integer, oprLog As String, dbStr As String) As Boolean
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertOprLog(csn, oprLog, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertOprLog")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Only centersn, oprlog and oprDate are written, with oprDate set to the current local time. A
    ''' Nothing log text is stored as an empty string. Returns True only when a row is reported
    ''' inserted.
    ''' </summary>
    Public Function InsertOprLog(csn As Integer, oprLog As String, sqlconn As SqlConnection) As Boolean
        Try
            Dim sqlStr As String = "INSERT INTO oprLog (centersn, oprlog,oprDate) " & _
               " VALUES (" & csn & ",@oprLog,'" & ToSqlDateText(Now) & "')"

            Dim tmp As Integer
            Using cmd As New SqlCommand(sqlStr, sqlconn)
                cmd.Parameters.AddWithValue("@oprLog", If(oprLog, String.Empty))
                tmp = cmd.ExecuteNonQuery()
            End Using
            If tmp > 0 Then
                Return True
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertOprLog")
        End Try
        Return False
    End Function
    Public Function GetOprLog(csn As Integer, startDate As Date, endDate As Date, dbStr As String) As List(Of ClassOprLog)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetOprLog(csn, startDate, endDate, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOprLog")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same exclusive date bounds as GetClientEventLog, with the dates passed as ISO 8601 text.
    ''' </summary>
    Public Function GetOprLog(csn As Integer, startDate As Date, endDate As Date, sqlConn As SqlConnection) As List(Of ClassOprLog)
        Try
            Dim list As New List(Of ClassOprLog)
            Dim sqlstr As String = "SELECT centersn, oprDate, oprlog, oprNum FROM oprLog " & _
                                "WHERE (centersn = " & csn & ") AND (oprDate > '" & ToSqlDateText(startDate) & "' AND oprDate < '" & ToSqlDateText(endDate) & "')"
            ' Rows the mapper cannot convert are skipped, so a bad row shortens the list instead
            ' of failing the call.
            Using reader As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetOprLog")
                Dim t As ClassOprLog
                Do While reader.Read
                    t = GetClassOprlogFromReader(reader)
                    If t IsNot Nothing Then
                        list.Add(t)
                    End If
                Loop
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOprLog")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' oprlog is read through the helper function, but centersn, oprDate and oprNum use direct
    ''' conversions, so a NULL in any of them makes the row come back as Nothing. userName, tag and
    ''' oprState keep their default values.
    ''' </summary>
    Private Function GetClassOprlogFromReader(r As SqlClient.SqlDataReader) As ClassOprLog
        Try
            Dim t As New ClassOprLog
            With t
                .centersn = CInt(r("centersn"))
                .oprDate = CDate(r("oprDate"))
                .oprlog = isStrDbNullReturnEmpty(r, "oprlog")
                .oprNum = CInt(r("oprNum"))
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassOprlogFromReader")
        End Try
        Return Nothing
    End Function
    Private Function GetClassOprlogTmpFromReader(r As SqlClient.SqlDataReader) As ClassOprLog
        Try
            Dim t As New ClassOprLog
            With t
                .centersn = CInt(r("centersn"))
                .oprDate = CDate(r("oprDate"))
                .oprlog = isStrDbNullReturnEmpty(r, "oprlog")
                .oprNum = CInt(r("oprNum"))
                ' A stored number with no named member in EnumDatabaseOprState is not rejected by
                ' this cast.
                .oprState = CType(r("oprState"), EnumDatabaseOprState)
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassOprlogTmpFromReader")
        End Try
        Return Nothing
    End Function
End Class
