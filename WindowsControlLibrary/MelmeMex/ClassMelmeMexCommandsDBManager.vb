' Reads and writes command records in SQL Server: the MelmeMexCommands table, its
' MelmeMexCommandsTmp staging table and the WriteMelmeMexCommands procedure. Each operation comes
' as a pair. The overload taking a connection string opens its own connection, calls the overload
' taking a SqlConnection, and disposes the connection afterwards. The SqlConnection overload
' expects a connection that is already open. Every read turns rows into ClassMelmeMexCommands
' through GetClassFromReader, and errors are written to the application log and reported as
' Nothing for reads and -1 for writes instead of being thrown.
Imports System.Data.SqlClient

Namespace MelmeMex
    Public Class ClassMelmeMexCommandsDBManager
        ''' <summary>
        ''' Returning inside Using still disposes the connection. Only failures to create or open
        ''' the connection reach this Catch, because the inner overload catches its own errors.
        ''' </summary>
        Public Function GetCmdsListFromTmp(ByVal dbStr As String) As List(Of ClassMelmeMexCommands)
            Try
                Using con As New SqlConnection(dbStr)
                    con.Open()
                    Return GetCmdsListFromTmp(con)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmdsListFromTmp")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns every staging row, including OprState. An empty table gives an empty list, but a
        ''' row that fails conversion in GetClassFromReader ends the whole read with Nothing.
        ''' </summary>
        Public Function GetCmdsListFromTmp(ByVal sqlConn As SqlConnection) As List(Of ClassMelmeMexCommands)
            Try
                Dim sql As String = "select * from MelmeMexCommandsTmp"
                Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "GetCmdsListFromTmp")
                    Dim ret = New List(Of ClassMelmeMexCommands)
                    While r.Read
                        Dim cmd = GetClassFromReader(r, True)
                        If cmd IsNot Nothing Then ret.Add(cmd)
                    End While
                    Return ret
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmdsListFromTmp")
            End Try
            Return Nothing
        End Function

        Public Function DeleteAllTmp(ByVal dbStr As String) As Integer
            Try
                Using con As New SqlConnection(dbStr)
                    con.Open()
                    Return DeleteAllTmp(con)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Empties the staging table with TRUNCATE rather than deleting row by row; a failure is
        ''' logged and gives -1.
        ''' </summary>
        Public Function DeleteAllTmp(ByVal sqlconn As SqlConnection) As Integer
            Try
                Dim sql As String = "truncate table MelmeMexCommandsTmp"
                Return SqlExecuteNonQuery(sqlconn, sql)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "MelmeMexCommandsTmp DeleteAllTmp")
            End Try
            Return -1
        End Function

        Public Function GetLastClassByCmdTid(ByVal dbStr As String, ByVal cmd As EnumMelmeMexDownloadMsgID, ByVal tid As String) As ClassMelmeMexCommands
            Try
                Using con As New SqlConnection(dbStr)
                    con.Open()
                    Return GetLastClassByCmdTid(con, cmd, tid)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastClassByCmdTid")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Finds the newest record for this command and terminal list sent within the last minute;
        ''' older or non-matching rows give Nothing.
        ''' </summary>
        Public Function GetLastClassByCmdTid(ByVal sqlConn As SqlConnection, ByVal cmd As EnumMelmeMexDownloadMsgID, ByVal tid As String) As ClassMelmeMexCommands
            Try
                ' The enum is narrowed to Byte and written into the SQL text as a number. A value
                ' above 255 raises an overflow, which is logged and gives Nothing.
                Dim cmdByte As Byte = cmd
                ' Cutoff one minute before now: called at 10:05:30, this matches only a sendTime
                ' after 10:04:30. A row sent exactly at 10:04:30 is excluded by the strict >.
                Dim t As DateTime = DateAdd(DateInterval.Minute, -1, Now)
                Dim sql As String = "SELECT top 1 * FROM MelmeMexCommands  WHERE   (cmd = " & cmdByte & ") AND (tidList = @tid) AND (sendTime > @t) order by sendtime desc"
                Using sqlCmd As New SqlCommand(sql, sqlConn)
                    ' A Nothing tid is sent as an empty string, so it matches rows whose tidList
                    ' is empty.
                    sqlCmd.Parameters.AddWithValue("@tid", If(tid, ""))
                    sqlCmd.Parameters.AddWithValue("@t", t)
                    Using r As SqlDataReader = sqlCmd.ExecuteReader
                        ' Returning inside the loop yields the first row, which ORDER BY sendtime
                        ' DESC makes the newest. When there are no rows, control leaves the loop
                        ' and falls through to Nothing.
                        While r.Read
                            Return GetClassFromReader(r, False)
                        End While
                    End Using
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastClassByCmdTid")
            End Try
            Return Nothing
        End Function


        Public Function GetLastClassBySn(ByVal dbStr As String, ByVal sn As Integer) As ClassMelmeMexCommands
            Try
                Using con As New SqlConnection(dbStr)
                    con.Open()
                    Return GetLastClassBySn(con, sn)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastClassBySn")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Takes the first row with this sn. There is no ORDER BY, so if several rows share the sn,
        ''' the row picked follows the order the server returns.
        ''' </summary>
        Public Function GetLastClassBySn(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As ClassMelmeMexCommands
            Try
                Dim sql As String = "SELECT * FROM MelmeMexCommands  WHERE   (sn = " & sn & ") "
                Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "GetLastClassBySn")
                    While r.Read
                        Return GetClassFromReader(r, False)
                    End While
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastClassBySn")
            End Try
            Return Nothing
        End Function

        Public Function UpdateResult(ByVal dbStr As String, ByVal result As EnumMelmeMexCmdResult, ByVal resultBytes As Byte(), ByVal sn As Integer) As Integer
            Try
                Using con As New SqlConnection(dbStr)
                    con.Open()
                    Return UpdateResult(con, result, resultBytes, sn)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateResult")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Writes the result, its bytes and the current time into the row with this sn and returns
        ''' the affected row count. A result of 0 means no row has that sn, and -1 means a logged
        ''' error.
        ''' </summary>
        Public Function UpdateResult(ByVal sqlConn As SqlConnection, ByVal result As EnumMelmeMexCmdResult, ByVal resultBytes As Byte(), ByVal sn As Integer) As Integer
            Try
                Using cmd As New SqlCommand
                    With cmd
                        Dim rb As Byte = result
                        .CommandText = "UPDATE    MelmeMexCommands  " & _
                                       "SET  result =@result, resultBytes =@resultBytes, resultTime =@resultTime " & _
                                       " WHERE  sn=@sn"
                        .CommandType = CommandType.Text
                        .Connection = sqlConn
                        .Parameters.AddWithValue("@result", result)
                        ' resultBytes must not be Nothing. A parameter whose value is Nothing
                        ' counts as not supplied, so the command fails and -1 is returned.
                        .Parameters.AddWithValue("@resultBytes", resultBytes)
                        .Parameters.AddWithValue("@resultTime", Now)
                        .Parameters.AddWithValue("@sn", sn)
                        Return .ExecuteNonQuery
                    End With
                End Using

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateResult")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Copies columns by name with implicit conversions and no DBNull checks, so a NULL in any
        ''' read column throws and the caller's Catch handles it. isTmp is True only for staging
        ''' rows, since only those carry OprState; success stays False.
        ''' </summary>
        Public Function GetClassFromReader(ByVal r As SqlDataReader, ByVal isTmp As Boolean) As ClassMelmeMexCommands
            Dim ret = New ClassMelmeMexCommands
            With ret
                .accessIP = r("accessIP")
                .accessUserName = r("accessUserName")
                .Cmd = r("Cmd")
                If isTmp Then .OprState = r("OprState")
                .para = r("para")
                .paraBytes = r("paraBytes")
                .result = r("result")
                .resultBytes = r("resultBytes")
                .resultTime = r("resultTime")
                .sendTime = r("sendTime")
                .sn = r("sn")
                .tidList = r("tidList")
            End With
            Return ret
        End Function

        Public Function Insert(ByVal dbStr As String, ByVal t As ClassMelmeMexCommands) As Integer
            Try
                Using con = New SqlConnection(dbStr)
                    con.Open()
                    Return Insert(con, t)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMelmeMexCommandsDBManager_Insert")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Inserts through the WriteMelmeMexCommands procedure and returns that procedure's RETURN
        ''' value, or -1 after a logged error. t.sn is not sent.
        ''' </summary>
        Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassMelmeMexCommands) As Integer
            Try
                Using cmd As New SqlCommand
                    With cmd
                        .CommandText = "WriteMelmeMexCommands"
                        .CommandType = CommandType.StoredProcedure
                        .Connection = sqlConn
                        ' OprState and success are not sent either; the constructor's empty
                        ' defaults keep the string and byte values here from being Nothing.
                        .Parameters.AddWithValue("@cmd", t.Cmd)
                        .Parameters.AddWithValue("@tidList", t.tidList)
                        .Parameters.AddWithValue("@para", t.para)
                        .Parameters.AddWithValue("@paraBytes", t.paraBytes)
                        .Parameters.AddWithValue("@sendTime", t.sendTime)
                        .Parameters.AddWithValue("@result", t.result)
                        .Parameters.AddWithValue("@resultBytes", t.resultBytes)
                        .Parameters.AddWithValue("@resultTime", t.resultTime)
                        .Parameters.AddWithValue("@accessUserName", t.accessUserName)
                        .Parameters.AddWithValue("@accessIP", t.accessIP)
                        .Parameters.Add("@output", SqlDbType.Int)
                        .Parameters("@output").Direction = ParameterDirection.ReturnValue
                        .ExecuteNonQuery()
                        Return .Parameters("@output").Value
                    End With
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMelmeMexCommandsDBManager_Insert")
            End Try
            Return -1
        End Function

    End Class
End Namespace
