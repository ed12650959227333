' Wraps SqlClient calls for scalar queries, readers, non-queries and keyed deletes. Overloads
' taking a connection string open and dispose their own connection. Overloads taking a
' SqlConnection expect it to be open already and leave it open for the caller. Every wrapper
' except DeleteReadRows logs errors as critical. The scalar overloads then rethrow, while the
' others return Nothing, False or -1 instead. DeleteReadRows has no handler, so an error ends its
' loop after earlier keys have already been deleted.
Imports System.Data.SqlClient

Public Module ModuleSql
    ''' <summary>
    ''' select only ONE row and ONE column
    ''' </summary>
    Public Function SqlGetExecuteScalar(ByVal myconn As SqlConnection, ByVal cmdstr As String) As Object
        Try
            ' The caller's connection must already be open; only the command is disposed here, and
            ' the connection stays open.
            Using sqlCmd As New SqlCommand(cmdstr, myconn)
                Return sqlCmd.ExecuteScalar
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlGetExecuteScalar1")
            ' Throw without an argument rethrows the original exception with its stack trace, so
            ' callers still see the failure after it is logged.
            Throw
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' select only ONE row and ONE column
    ''' </summary>
    Public Function SqlGetExecuteScalar(ByVal sqlCnStr As String, ByVal cmdstr As String) As Object
        Try
            Using sqlConn As New SqlConnection(sqlCnStr)
                sqlConn.Open()
                Using sqlCmd As New SqlCommand(cmdstr, sqlConn)
                    Return sqlCmd.ExecuteScalar
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlGetExecuteScalar")
            Throw
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an open reader on the caller's connection, which the caller must read and close
    ''' before running another command on that connection unless it allows multiple active result
    ''' sets. On failure it returns Nothing.
    ''' </summary>
    Public Function SqlGetReader(ByVal myconn As SqlConnection, ByVal cmdstr As String, src As String) As SqlDataReader
        Try
            Using myCmd As New SqlCommand(cmdstr, myconn)
                Return myCmd.ExecuteReader()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlGetReader --src:" & src & " --cmdStr:" & cmdstr)
        End Try
        Return Nothing
    End Function

    Public Function SqlGetReader(ByVal dbCnStr As String, ByVal cmdstr As String, src As String) As Boolean
        Try
            Using sqlconn As New SqlConnection(dbCnStr)
                sqlconn.Open()
                Using sqlcmd As New SqlCommand(cmdstr, sqlconn)
                    Using rdr As SqlDataReader = sqlcmd.ExecuteReader()
                        ' HasRows only looks at the first result set without reading rows, and the
                        ' reader, command and connection are all disposed before the result
                        ' returns.
                        If rdr.HasRows Then Return True
                        Return False
                    End Using
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlGetReader1  --src:" & src & " --cmdstr:" & cmdstr)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' open connection need to be in place before calling the function, return same connection when done.
    ''' </summary>
    Public Function SqlExecuteNonQuery(ByVal myconn As SqlConnection, ByVal cmdstr As String) As Integer
        Try
            Using sqlCmd As New SqlCommand(cmdstr, myconn)
                Return sqlCmd.ExecuteNonQuery
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlExecuteNonQuery:" & cmdstr)
        End Try
        ' -1 signals a logged failure instead of a row count.
        Return -1
    End Function

    ''' <summary>
    ''' The command must already carry an open connection and its parameters; the caller keeps
    ''' ownership and disposes it.
    ''' </summary>
    Public Function SqlExecuteCommand(ByVal sqlCmd As SqlCommand) As Integer
        Try
            Return sqlCmd.ExecuteNonQuery
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlExecuteCommand")
        End Try
        Return -1
    End Function

    Public Function SqlExecuteNonQuery(ByVal sqlCnStr As String, ByVal cmdstr As String) As Integer
        Try
            Using myconn As New SqlConnection(sqlCnStr)
                myconn.Open()
                Using sqlCmd As New SqlCommand(cmdstr, myconn)
                    Return sqlCmd.ExecuteNonQuery
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlExecuteNonQuery1:" & cmdstr)
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes from a monitored staging table only the rows that were read: sqlStr runs once for
    ''' each key, with the key's values as @p0, @p1 and so on. Returns the number of rows deleted.
    ''' </summary>
    Friend Function DeleteReadRows(ByVal sqlConn As SqlConnection, ByVal sqlStr As String, ByVal keys As IEnumerable(Of Object())) As Integer
        Dim count As Integer = 0
        For Each key As Object() In keys
            ' A new command per key keeps one key's parameters out of the next. An empty sequence
            ' runs nothing and returns 0. For a key {7, "B"} the statement runs with @p0 = 7 and
            ' @p1 = "B", so sqlStr's placeholders are numbered from @p0 in key order.
            Using cmd As New SqlCommand(sqlStr, sqlConn)
                For i As Integer = 0 To key.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, key(i))
                Next
                ' Counts add up per key. For example, keys matching two rows and one row give 3,
                ' and a key matching nothing adds 0.
                count += cmd.ExecuteNonQuery()
            End Using
        Next
        Return count
    End Function

End Module
