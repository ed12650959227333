''' <summary>
''' Each public operation comes in two overloads. The one taking a connection string opens its own
''' connection, passes it to the other overload and disposes it. The one taking a connection needs
''' it already open, so a caller can share one connection across several calls. Any exception is
''' logged as Critical and turned into a sentinel return value instead of being rethrown.
''' </summary>
Public Class ClassWebCommandsManager


    Public Function GetLastWebCommands(ByVal dbStr As String) As String
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                ' The subquery picks the highest sn, so at most the newest row matches. If the
                ' table is empty, max(sn) is NULL, no row matches, the loop never runs and the
                ' method returns Nothing. False is passed, so no oprState column is read.
                Using dr = SqlGetReader(sqlCon, "select * from webcommands where sn=(select max(sn)  from webcommands)", "GetLastWebCommands")
                    While dr.Read
                        Dim tmp = GetWebCommandsFromReader(dr, False)
                        If tmp IsNot Nothing Then
                            ' Returning from inside both Using blocks still disposes the reader
                            ' and the connection. A row that fails to map yields Nothing and is
                            ' passed over.
                            Return tmp.ToString
                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastWebCommands")
        End Try
        Return Nothing
    End Function



    ''' <summary>
    ''' Returns the value from SqlExecuteNonQuery, or -1 if opening the connection or the update
    ''' throws.
    ''' </summary>
    Public Function UpdateWebCommandsBatched(ByVal dbStr As String, ByVal sn As Integer, ByVal batched As Boolean) As Integer
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return UpdateWebCommandsBatched(sqlCon, sn, batched)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateWebCommandsBatched")
        End Try
        Return -1
    End Function

    Public Function UpdateWebCommandsBatched(ByVal sqlCon As SqlClient.SqlConnection, ByVal sn As Integer, ByVal batched As Boolean) As Integer
        Try
            ' Concatenating a Boolean gives the text True or False, which is quoted here and
            ' converted by SQL Server to a bit. sn is an Integer, so it goes in unquoted.
            Dim sqlCmd = "UPDATE WebCommands SET  batched ='" & batched & "' where sn=" & sn
            Return SqlExecuteNonQuery(sqlCon, sqlCmd)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateWebCommandsBatched")
        End Try
        Return -1
    End Function

    Public Function UpdateWebCommandsCmdResult(ByVal dbStr As String, ByVal sn As Integer, ByVal cmdResult As EnumACKResult) As Integer
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return UpdateWebCommandsCmdResult(sqlCon, sn, cmdResult)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateWebCommandsCmdResult")
        End Try
        Return -1
    End Function

    Public Function UpdateWebCommandsCmdResult(ByVal sqlCon As SqlClient.SqlConnection, ByVal sn As Integer, ByVal cmdResult As EnumACKResult) As Integer
        Try
            ' The enum is sent as its numeric Byte value. If its value falls outside 0 to 255, the
            ' conversion throws, the exception is logged and the method returns -1.
            Dim sqlCmd = "UPDATE WebCommands SET  cmdResult =" & CType(cmdResult, Byte) & " where sn=" & sn
            Return SqlExecuteNonQuery(sqlCon, sqlCmd)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateWebCommandsCmdResult")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Like the update methods, returns -1 on failure.
    ''' </summary>
    Public Function InsertWebCommands(ByVal dbStr As String, ByVal centersn As Integer, ByVal userName As String, ByVal oprCmd As String, ByVal ipAddr As String, ByVal computerName As String, ByVal cmdSrc As EnumAccessDeviceType) As Integer
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return InsertWebCommands(sqlCon, centersn, userName, oprCmd, ipAddr, computerName, cmdSrc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertWebCommands")
        End Try
        Return -1
    End Function

    Public Function InsertWebCommands(ByVal sqlCon As SqlClient.SqlConnection, ByVal centersn As Integer, ByVal userName As String, ByVal oprCmd As String, ByVal ipAddr As String, ByVal computerName As String, ByVal cmdSrc As EnumAccessDeviceType) As Integer
        Try
            ' oprTime is taken from the local clock at insert time. Every new row starts with
            ' batched False and cmdResult 0, which the two update methods later change by sn.
            ' Single quotes in the text fields are doubled, so ab'c is stored as ab'c through the
            ' literal ab''c. cmdSrc is written as its Byte value.
            Dim sqlCmd = "INSERT INTO WebCommands " & _
                          " (centersn, oprTime, oprCmd, ipAddress, computerName, userName, batched, cmdSrc, cmdResult) " & _
                                " VALUES(" & _
                                   centersn & " ," & _
                                          "'" & ToSqlDateText(Now()) & "' ," & _
                                          "'" & Replace(oprCmd, "'", "''") & "' ," & _
                                          "'" & Replace(ipAddr, "'", "''") & "' ," & _
                                          "'" & Replace(computerName, "'", "''") & "' ," & _
                                          "'" & Replace(userName, "'", "''") & "' ," & _
                                          "'" & False & "'," & _
                                          CType(cmdSrc, Byte) & " ," & _
                                          "0 " & _
                                           ")"
            Return SqlExecuteNonQuery(sqlCon, sqlCmd)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertWebCommands")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Unlike the update and insert methods, failure here returns 0 rather than -1.
    ''' </summary>
    Public Function DeleteWebCommandsTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return DeleteWebCommandsTmp(sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteWebCommandsTmp")
        End Try
        Return 0
    End Function

    Public Function DeleteWebCommandsTmp(ByVal sqlCon As SqlClient.SqlConnection) As Integer
        Try
            ' TRUNCATE removes every row of webCommandsTmp at once, not a chosen subset.
            Dim sqlCmd = "truncate table webCommandsTmp"
            Return SqlExecuteNonQuery(sqlCon, sqlCmd)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteWebCommandsTmp")
        End Try
        Return 0
    End Function

    Public Function GetWebCommandsTmpList(ByVal dbStr As String) As List(Of ClassWebCommands)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetWebCommandsTmpList(sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWebCommandsTmpList")
        End Try
        Return Nothing
    End Function

    Public Function GetWebCommandsTmpList(ByVal sqlCon As SqlClient.SqlConnection) As List(Of ClassWebCommands)
        Try
            Dim sqlCmd = "select * from webCommandsTmp"
            ' True makes each row also read the oprState column, which GetLastWebCommands never
            ' requests.
            Return GetWebCommandsListBasic(sqlCon, sqlCmd, True)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWebCommandsTmpList")
        End Try
        Return Nothing
    End Function

    Public Function GetWebCommandsListBasic(ByVal dbStr As String, cmdTxt As String, isContainsOprState As Boolean) As List(Of ClassWebCommands)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetWebCommandsListBasic(sqlCon, cmdTxt, isContainsOprState)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWebCommandsListBasic")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs any caller-supplied query whose columns match those read by GetWebCommandsFromReader.
    ''' </summary>
    Public Function GetWebCommandsListBasic(ByVal sqlConn As SqlClient.SqlConnection, ByVal cmdTxt As String, isContainsOprState As Boolean) As List(Of ClassWebCommands)
        Try
            Using dr = SqlGetReader(sqlConn, cmdTxt, "GetWebCommandsListBasic")
                ' A query that returns no rows yields an empty list. Nothing is returned only when
                ' an exception escapes.
                Dim list As New List(Of ClassWebCommands)
                While dr.Read
                    Dim tmp = GetWebCommandsFromReader(dr, isContainsOprState)
                    ' Rows that failed to map come back as Nothing and are left out, so the list
                    ' can be shorter than the row count.
                    If tmp IsNot Nothing Then
                        list.Add(tmp)
                    End If
                End While
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWebCommandsListBasic")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Maps columns by name onto a new ClassWebCommands. If a column is missing or a value cannot
    ''' convert to its property type, the exception is logged and Nothing is returned, and callers
    ''' then skip that row.
    ''' </summary>
    Public Function GetWebCommandsFromReader(r As System.Data.SqlClient.SqlDataReader, isContainsOprState As Boolean) As ClassWebCommands
        Try
            Dim ret As New ClassWebCommands
            With ret
                .Batched = r("Batched")
                .sn = r("sn")
                .centerSn = r("centerSn")
                .OprTime = r("OprTime")
                .OprCmd = r("OprCmd")
                .IpAddress = r("IpAddress")
                .ComputerName = r("ComputerName")
                .UserName = r("UserName")
                ' The stored byte is read back as an EnumUserLoginMode value.
                .CmdSrc = CType(r("CmdSrc"), Byte)
                .cmdResult = r("cmdResult")
                ' oprState is read only on request. Otherwise the property keeps its default
                ' value.
                If isContainsOprState Then
                    .oprState = CType(r("oprState"), Byte)
                End If
            End With
            Return ret
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWebCommandsFromReader")
        End Try
        Return Nothing
    End Function

End Class


Public Class ClassWebCommands
    Public Overrides Function ToString() As String
        With Me
            Return .centerSn & "," & _
                   .ComputerName & "," & _
                   .IpAddress & "," & _
                   CType(.CmdSrc, Byte) & "," & _
                   .OprCmd & "," & _
                   .Batched & "," & _
                   .cmdResult
        End With
    End Function

    ''' <summary>
    ''' Filled only when GetWebCommandsFromReader is called with isContainsOprState True.
    ''' </summary>
    Public Property oprState As EnumDatabaseOprState
    ''' <summary>
    ''' Written to the table as a Byte by UpdateWebCommandsCmdResult, and starts at 0 on insert.
    ''' </summary>
    Public Property cmdResult As Integer
    Public Property CmdSrc As EnumUserLoginMode
    Public Property Batched As Boolean
    Public Property UserName As String
    Public Property ComputerName As String
    Public Property IpAddress As String
    Public Property OprCmd As String
    Public Property OprTime As Date
    Public Property centerSn As Integer
    ''' <summary>
    ''' Row key that both update methods use in their where clause.
    ''' </summary>
    Public Property sn As Integer
End Class
