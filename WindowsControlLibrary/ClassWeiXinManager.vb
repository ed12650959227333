''' <summary>
''' Reads and writes rows of the weiXinUser table and the weixin log table, and maps them to
''' ClassWeiXin and ClassWeixinLog objects. Each operation comes as a pair of overloads. The one
''' taking a connection string opens its own SqlConnection, passes it to the overload taking a
''' SqlConnection, and disposes it when that returns. The SqlConnection overloads expect a
''' connection that is already open and leave it open, so one connection can serve several calls.
''' Every method catches its own exceptions, logs them as Critical through My.Application.Log, and
''' returns -1 for writes or Nothing for reads instead of throwing, so the caller sees a failure
''' only through that value and the log.
''' </summary>
Public Class ClassWeiXinManager
    ''' <summary>
    ''' The connection is disposed when the Using block exits, which includes returning from inside
    ''' it. The inner overload catches its own errors, so this Catch mostly sees failures while
    ''' building or opening the connection, such as a malformed dbStr or an unreachable server.
    ''' </summary>
    Public Function InsertWeixinLog(weixin As String, server As String, userName As String, pwd As String, dbStr As String, actCode As EnumACKResult, tag As String) As Integer
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return InsertWeixinLog(weixin, server, userName, pwd, sqlCon, actCode, tag)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertWeixinLog")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The caller owns sqlCon: this method neither opens nor closes it. Returns the count from
    ''' ExecuteNonQuery, which is 1 for the single inserted row, or -1 after any failure has been
    ''' logged.
    ''' </summary>
    Public Function InsertWeixinLog(weixin As String, server As String, userName As String, pwd As String, sqlCon As SqlClient.SqlConnection, actCode As EnumACKResult, tag As String) As Integer
        Try
            ' The enum is narrowed to Byte before binding, so AddWithValue infers a one-byte
            ' (tinyint) parameter for actCode.
            Dim bActCode As Byte = actCode
            Dim sqlstr As String = "INSERT INTO weixinLog (weixin, actCode, tag, server) "
            sqlstr += " VALUES (@weixin,@actCode,@tag,@server)"
            Using sqlCmd As New SqlClient.SqlCommand
                With sqlCmd
                    .Connection = sqlCon
                    .CommandText = sqlstr
                    ' If(x, "") turns Nothing into an empty string so that every parameter carries
                    ' a value, because SqlClient treats a parameter whose Value is Nothing as not
                    ' supplied.
                    .Parameters.AddWithValue("@weixin", If(weixin, ""))
                    .Parameters.AddWithValue("@actCode", bActCode)
                    .Parameters.AddWithValue("@tag", If(tag, ""))
                    .Parameters.AddWithValue("@server", If(server, ""))
                    Return .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertWeixinLog")
        End Try
        Return -1
    End Function
    Public Function GetWeiXinLogByWeixin(weiXin As String, dbStr As String, actCode As EnumACKResult) As ClassWeixinLog
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return GetWeiXinLogByWeixin(weiXin, sqlconn, actCode)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWeiXinLogByWeixin")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first row the reader yields, mapped by GetWeixinLogFromReader. It returns
    ''' Nothing when no row matches, when mapping fails, or when the query throws, and the caller
    ''' cannot tell these cases apart. The query has no ORDER BY, so when several rows match, which
    ''' one comes first is not fixed.
    ''' </summary>
    Public Function GetWeiXinLogByWeixin(weiXin As String, sqlconn As SqlClient.SqlConnection, actCode As EnumACKResult) As ClassWeixinLog
        Try
            Dim sqlstr As String = "SELECT * FROM  weiXinlog where weixin=@weixin"
            Dim iActCode As Byte = actCode

            ' The actCode condition is appended only for 失败 and 成功_确认. For any other value the
            ' search matches on weixin alone and may return a row with any stored actCode.
            ' @actCode is bound in both cases, and SQL Server accepts a parameter that the command
            ' text does not reference.
            Select Case actCode
                Case EnumACKResult.失败, EnumACKResult.成功_确认
                    sqlstr += " and actCode=@actCode"
                Case Else
                    'do nothing

            End Select

            Using sqlCmd As New SqlClient.SqlCommand(sqlstr, sqlconn)
                sqlCmd.Parameters.AddWithValue("@weixin", If(weiXin, ""))
                sqlCmd.Parameters.AddWithValue("@actCode", iActCode)
                Using sqlRead As SqlClient.SqlDataReader = sqlCmd.ExecuteReader()
                    ' The loop body returns on the first successful Read, so at most one row is
                    ' consumed. Leaving through Return still disposes the reader and the command
                    ' through their Using blocks.
                    While sqlRead.Read()
                        Return GetWeixinLogFromReader(sqlRead)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWeiXinLogByWeixin")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps the reader's current row by column name, so the caller must already have called Read
    ''' successfully. Each value arrives as Object and is converted implicitly. A NULL column
    ''' (DBNull) or an actCode that will not convert throws; the exception is logged here and the
    ''' method returns Nothing rather than a partly filled object.
    ''' </summary>
    Public Function GetWeixinLogFromReader(r As SqlClient.SqlDataReader) As ClassWeixinLog
        Try
            Dim item As New ClassWeixinLog
            With item
                .systemTime = r("systemTime")
                .actCode = r("actCode")
                .server = r("server")
                .sn = r("sn")
                .weixin = r("weiXin")
                .tag = r("tag")
            End With
            Return item
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWeixinLogFromReader")
        End Try
        Return Nothing
    End Function
    Public Function DeleteWeixin(weixin As String, dbStr As String) As Integer
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return DeleteWeixin(weixin, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteWeixin")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes from weiXinUser, not the log table, every row with this weixin. Returns the number
    ''' of rows removed, 0 when none matched, or -1 on failure.
    ''' </summary>
    Public Function DeleteWeixin(weixin As String, sqlCon As SqlClient.SqlConnection) As Integer
        Try
            Dim sSql As String = "delete from  weiXinUser  where weixin=@weixin"
            Using sqlCmd As New SqlClient.SqlCommand(sSql, sqlCon)
                sqlCmd.Parameters.AddWithValue("@weixin", If(weixin, ""))
                Return sqlCmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteWeixin")
        End Try
        Return -1
    End Function
    Public Function InsertWeixin(weixin As String, server As String, userName As String, pwd As String, dbStr As String, centersn As Int32) As Integer
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return InsertWeixin(weixin, server, userName, pwd, sqlCon, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertWeixin")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts a new weiXinUser row from the five bound values. The sn and createDate columns that
    ''' GetWeixinFromReader reads are not supplied here. Any SQL error, including a constraint
    ''' violation, is logged and reported as -1.
    ''' </summary>
    Public Function InsertWeixin(weixin As String, server As String, userName As String, pwd As String, sqlCon As SqlClient.SqlConnection, centersn As Int32) As Integer
        Try
            Dim sSql As String = "INSERT INTO weiXinUser (weixin, server, userName, pwd, centersn)"
            sSql += "VALUES (@weixin,@server,@userName,@pwd , @centersn)"
            Using sqlCmd As New SqlClient.SqlCommand
                With sqlCmd
                    .Connection = sqlCon
                    .CommandText = sSql
                    .Parameters.AddWithValue("@weixin", If(weixin, ""))
                    .Parameters.AddWithValue("@server", If(server, ""))
                    .Parameters.AddWithValue("@userName", If(userName, ""))
                    .Parameters.AddWithValue("@pwd", If(pwd, ""))
                    .Parameters.AddWithValue("@centersn", centersn)
                    Return .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertWeixin")
        End Try
        Return -1
    End Function
    Public Function UpdateWeixinByWeiXin(weixin As String, server As String, userName As String, pwd As String, dbStr As String, centersn As Int32) As Integer
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return UpdateWeixinByWeiXin(weixin, server, userName, pwd, sqlCon, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateWeixinByWeiXin")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Overwrites userName, pwd, server and centersn on every row whose weixin matches. Returns the
    ''' number of rows changed, so 0 means no row exists for that weixin and nothing was written.
    ''' </summary>
    Public Function UpdateWeixinByWeiXin(weixin As String, server As String, userName As String, pwd As String, sqlCon As SqlClient.SqlConnection, centersn As Int32) As Integer
        Try
            Dim sSql As String = "UPDATE weiXinUser SET "
            sSql += " userName =@userName, pwd =@pwd,server=@server, centersn=@centersn"
            sSql += " where weixin=@weixin"
            Using sqlCmd As New SqlClient.SqlCommand
                With sqlCmd
                    .Connection = sqlCon
                    .CommandText = sSql
                    .Parameters.AddWithValue("@userName", If(userName, ""))
                    .Parameters.AddWithValue("@pwd", If(pwd, ""))
                    .Parameters.AddWithValue("@server", If(server, ""))
                    .Parameters.AddWithValue("@centersn", centersn)
                    .Parameters.AddWithValue("@weixin", If(weixin, ""))
                    Return .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateWeixinByWeiXin")
        End Try
        Return -1
    End Function
    Public Function GetWeiXinByWeixin(weiXin As String, dbStr As String, Optional server As String = "") As ClassWeiXin
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return GetWeiXinByWeixin(weiXin, sqlconn, server)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWeiXinByWeixin")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up the first weiXinUser row for weiXin and maps it with GetWeixinFromReader. Returns
    ''' Nothing when no row exists or when anything fails.
    ''' </summary>
    Public Function GetWeiXinByWeixin(weiXin As String, sqlconn As SqlClient.SqlConnection, Optional server As String = "") As ClassWeiXin
        Try
            Dim sqlstr As String = "SELECT * FROM  weiXinUser where weixin=@weixin"

            Using sqlCmd As New SqlClient.SqlCommand(sqlstr, sqlconn)
                sqlCmd.Parameters.AddWithValue("@weixin", If(weiXin, ""))
                Using sqlRead As SqlClient.SqlDataReader = sqlCmd.ExecuteReader()
                    While sqlRead.Read()
                        Return GetWeixinFromReader(sqlRead)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWeiXinByWeixin")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Follows the same contract as GetWeixinLogFromReader. The row must be current, and any NULL
    ''' or unconvertible column makes the whole result Nothing after logging. That Nothing is then
    ''' what GetWeiXinByWeixin returns.
    ''' </summary>
    Public Function GetWeixinFromReader(r As SqlClient.SqlDataReader) As ClassWeiXin
        Try
            Dim item As New ClassWeiXin
            With item
                .createDate = r("createDate")
                .centersn = r("centersn")
                .pwd = r("pwd")
                .server = r("server")
                .sn = r("sn")
                .userName = r("userName")
                .weiXin = r("weiXin")

            End With
            Return item
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWeixinFromReader")
        End Try
        Return Nothing

    End Function
End Class
