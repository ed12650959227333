' Reads and writes rows of the ly_typeCodes table, filtering reads by TypeCode, by UpLevel or
' through a stored procedure. The public query and write methods each take a connection string
' rather than a connection. Queries hand their SqlDataReader to GetListClassTypeCodesFromReader,
' which converts each row with GetClassTypeCodeFromReader and skips rows that fail. ClassTypeCode
' holds one row and can be written to, and rebuilt from, a comma-separated line. Errors are logged
' as Critical and become -1 for writes or Nothing for reads.
Imports System.Data.Sql
Imports System.Data.SqlClient

Namespace landaVel
    Public Class ClassTypeCodeManager
        Public Function Ly_DeleteTypeCodeBySn(ByVal dbStr As String, ByVal ctc As ClassTypeCode) As Integer
            Try
                With ctc
                    ' Sn is an Integer, so only its decimal digits are appended, e.g. Sn 7 gives
                    ' "... WHERE sn = 7"; the result of SqlExecuteNonQuery is returned unchanged.
                    Dim sqlcmd As String = "delete from  ly_typeCodes WHERE sn = " & .Sn
                    Return SqlExecuteNonQuery(dbStr, sqlcmd)
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_DeleteTypeCodeBySn")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Overwrites every editable column of the row with matching Sn. Returns the affected row
        ''' count, 0 when no row has that Sn, or -1 after a logged error.
        ''' </summary>
        Public Function Ly_ModifyTypeCodeBySn(ByVal dbStr As String, ByVal ctc As ClassTypeCode) As Integer
            Try
                With ctc
                    Dim sqlcmd As String = "UPDATE ly_typeCodes " & _
                        " SET  typeName = @typeName, typeCode = @typeCode, upLevel = @upLevel, memo = @memo WHERE sn = @sn"
                    Using sqlconn As New SqlConnection(dbStr)
                        sqlconn.Open()
                        Using command As New SqlCommand(sqlcmd, sqlconn)
                            ' Nothing in TypeName or Memo is sent as an empty string, so rows
                            ' written here hold text rather than NULL in those columns, which the
                            ' Trim calls in GetClassTypeCodeFromReader need.
                            command.Parameters.AddWithValue("@typeName", If(.TypeName, ""))
                            command.Parameters.AddWithValue("@typeCode", .TypeCode)
                            command.Parameters.AddWithValue("@upLevel", .UpLevel)
                            command.Parameters.AddWithValue("@memo", If(.Memo, ""))
                            command.Parameters.AddWithValue("@sn", .Sn)
                            Return command.ExecuteNonQuery()
                        End Using
                    End Using
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_ModifyTypeCodeBySn")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Sn and CreateDate are not sent, so the row's values for them come from the table itself;
        ''' returns 1 on success.
        ''' </summary>
        Public Function Ly_AddTypeCode(ByVal dbStr As String, ByVal ctc As ClassTypeCode) As Integer
            Try
                With ctc
                    Dim sqlcmd As String = "INSERT INTO ly_typeCodes (typeName, typeCode, upLevel, memo) VALUES (@typeName,@typeCode,@upLevel,@memo)"
                    Using sqlconn As New SqlConnection(dbStr)
                        sqlconn.Open()
                        Using command As New SqlCommand(sqlcmd, sqlconn)
                            command.Parameters.AddWithValue("@typeName", If(.TypeName, ""))
                            command.Parameters.AddWithValue("@typeCode", .TypeCode)
                            command.Parameters.AddWithValue("@upLevel", .UpLevel)
                            command.Parameters.AddWithValue("@memo", If(.Memo, ""))
                            Return command.ExecuteNonQuery()
                        End Using
                    End Using
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_AddTypeCode")
            End Try
            Return -1
        End Function

        Public Function Ly_GetAllSubCodesByTypeSn(dbStr As String, ByVal subTypeSn As Integer) As List(Of ClassTypeCode)
            Try
                Using sqlconn As New SqlConnection(dbStr)
                    sqlconn.Open()
                    Using sqlcomm As New SqlCommand()
                        With sqlcomm
                            .Connection = sqlconn
                            .CommandType = CommandType.StoredProcedure
                            .CommandText = "Ly_GetAllSubCodesByTypeSn"
                            .Parameters.AddWithValue("@sn", subTypeSn)
                            Using reader As SqlDataReader = .ExecuteReader
                                ' The list is fully built before the Using blocks end, since the
                                ' reader can only be read while it and its connection are open.
                                Return GetListClassTypeCodesFromReader(reader)
                            End Using
                        End With
                    End Using
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_GetAllSubCodesByTypeSn")
            End Try
            Return Nothing
        End Function

        Public Function GetAllTypesByTypeCode(ByVal dbStr As String, ByVal typeCode As Integer) As List(Of ClassTypeCode)
            Try
                Using sqlconn As New SqlConnection(dbStr)
                    sqlconn.Open()
                    ' The Integer is appended as text, e.g. typeCode 3 gives "... where
                    ' typecode=3"; select * is enough because the mapper reads columns by name.
                    Dim sqlCmds As String = "select * from ly_typeCodes where typecode=" & typeCode
                    Using sqlCmd As New SqlCommand(sqlCmds, sqlconn)
                        Using sqlreader As SqlDataReader = sqlCmd.ExecuteReader
                            Return GetListClassTypeCodesFromReader(sqlreader)
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllTypesByTypeCode")
            End Try
            Return Nothing
        End Function

        Public Function GetAllTypesByUplevel(ByVal dbStr As String, ByVal uplevel As Integer) As List(Of ClassTypeCode)
            Try
                Using sqlconn As New SqlConnection(dbStr)
                    sqlconn.Open()
                    ' Same pattern as GetAllTypesByTypeCode, filtering on upLevel instead; an
                    ' empty list means no match, and Nothing means an error was logged.
                    Dim sqlCmds As String = "select * from ly_typeCodes where upLevel=" & uplevel
                    Using sqlCmd As New SqlCommand(sqlCmds, sqlconn)
                        Using sqlreader As SqlDataReader = sqlCmd.ExecuteReader
                            Return GetListClassTypeCodesFromReader(sqlreader)
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllTypesByUplevel")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Has no Try of its own. A failure inside r.Read reaches the caller's Catch, while a row
        ''' that fails conversion becomes Nothing and is skipped.
        ''' </summary>
        Public Function GetListClassTypeCodesFromReader(ByVal r As SqlDataReader) As List(Of ClassTypeCode)
            GetListClassTypeCodesFromReader = New List(Of ClassTypeCode)
            Do While r.Read()
                Dim ctc As ClassTypeCode = GetClassTypeCodeFromReader(r)
                If Not ctc Is Nothing Then GetListClassTypeCodesFromReader.Add(ctc)
            Loop
        End Function

        Public Function GetClassTypeCodeFromReader(ByVal r As SqlDataReader) As ClassTypeCode
            Try
                Dim ctc = New ClassTypeCode
                With ctc
                    .CreateDate = r("CreateDate")
                    ' Trim converts the column value to String first; a NULL Memo or TypeName
                    ' cannot convert, so that row is logged and dropped.
                    .Memo = Trim(r("Memo"))
                    .Sn = r("Sn")
                    .TypeCode = r("TypeCode")
                    .TypeName = Trim(r("TypeName"))
                    .UpLevel = r("UpLevel")
                End With
                Return ctc
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassTypeCodeFromReader")
            End Try
            Return Nothing
        End Function


    End Class

    ''' <summary>
    ''' Holds one ly_typeCodes row; ToString and FromStr use the same field order, so a line written
    ''' by one can be read by the other.
    ''' </summary>
    Public Class ClassTypeCode
        Property Sn As Integer
        Property CreateDate As Date
        Property Memo As String
        Property UpLevel As Integer
        Property TypeCode As Integer
        Property TypeName As String

        Public Overrides Function ToString() As String
            With Me
                Return .CreateDate.ToString & "," & .Memo & "," & .Sn & "," & .TypeCode & "," & .TypeName & "," & .UpLevel
            End With
        End Function

        ''' <summary>
        ''' Splits on commas, needs at least six pieces and ignores any extras. Returns False
        ''' instead of throwing when any conversion fails.
        ''' </summary>
        Public Function FromStr(ByVal str As String) As Boolean
            Try
                With Me
                    Dim strings As String() = str.Split(",")
                    If strings.Length < 6 Then Return False
                    Dim i As Integer = 0
                    ' Fields are assigned one at a time, so a failure partway leaves the earlier
                    ' ones already changed. A Memo of "a,b" shifts the pieces and puts "b" into
                    ' Sn, whose Integer conversion fails, so FromStr returns False.
                    .CreateDate = strings(i)
                    i += 1
                    .Memo = strings(i)
                    i += 1
                    .Sn = strings(i)
                    i += 1
                    .TypeCode = strings(i)
                    i += 1
                    .TypeName = strings(i)
                    i += 1
                    .UpLevel = strings(i)
                End With
                Return True
            Catch ex As Exception
            End Try
            Return False
        End Function
    End Class
End Namespace
