''' <summary>
''' Stores one binary data value per terminal and work day in the WorkDaySet table, and converts
''' rows to ClassWorkDaySet objects and to and from a comma-separated text form. The overloads
''' taking a connection string open and dispose a connection and delegate to overloads that use an
''' already open SqlConnection. Every method logs its exceptions and returns -1 or Nothing instead
''' of throwing. ToString and FromStr handle the same five fields in the same order, so a record can
''' be written out as text and read back.
''' </summary>
Public Class ClassWorkDaySetManager
    ''' <summary>
    ''' Replaces data on rows that match both terminalid and workDay. Returns the number of rows
    ''' changed, so 0 means no such row exists and it has to be created with InsertWorkDaySet.
    ''' </summary>
    Public Function UpdateWorkDaySet(tid As String, workDay As Int32, data As Byte(), sqlCon As SqlClient.SqlConnection) As Integer
        Try
            Using sqlCmd As New SqlClient.SqlCommand
                With sqlCmd
                    .Connection = sqlCon
                    .CommandText = "UPDATE WorkDaySet SET  data = @data where terminalid=@tid and workDay=@wd"
                    .Parameters.AddWithValue("@tid", tid)
                    .Parameters.AddWithValue("@data", data)
                    .Parameters.AddWithValue("@wd", workDay)
                    Return .ExecuteNonQuery
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateWorkDaySet")
        End Try
        Return -1
    End Function
    Public Function UpdateWorkDaySet(tid As String, workDay As Int32, data As Byte(), dbStr As String) As Integer
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return UpdateWorkDaySet(tid, workDay, data, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateWorkDaySet")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Supplies only terminalid, workDay and data. The createDate and Sn columns that the mapper
    ''' reads back are not written here.
    ''' </summary>
    Public Function InsertWorkDaySet(tid As String, workDay As Int32, data As Byte(), sqlConn As SqlClient.SqlConnection) As Integer
        Try
            Using sqlCmd As New SqlClient.SqlCommand
                With sqlCmd
                    .Connection = sqlConn
                    .CommandText = "INSERT INTO WorkDaySet (terminalid, workDay, data) VALUES (@tid,@wd,@data)"
                    .Parameters.AddWithValue("@tid", tid)
                    .Parameters.AddWithValue("@wd", workDay)
                    .Parameters.AddWithValue("@data", data)
                    Return .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsetWorkDaySet")
        End Try
        Return -1
    End Function
    Public Function InsertWorkDaySet(tid As String, workDay As Int32, data As Byte(), dbStr As String) As Integer
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return InsertWorkDaySet(tid, workDay, data, sqlCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsetWorkDaySet")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The argument order differs from the string overload: here it is tid, workDay, connection,
    ''' while there it is tid, dbStr, workDay. Keep this in mind when switching between them.
    ''' Returns the first matching row, or Nothing when none matches or anything fails.
    ''' </summary>
    Public Function GetWorkDaySetByTid(tid As String, workDay As Int32, sqlConn As SqlClient.SqlConnection) As ClassWorkDaySet
        Dim sqlstr As String
        Dim sqlRead As SqlClient.SqlDataReader
        Try
            sqlstr = "select * from WorkDaySet where terminalid=@tid and workDay=@wd"
            Using sqlCmd As New SqlClient.SqlCommand(sqlstr, sqlConn)
                sqlCmd.Parameters.AddWithValue("@tid", If(tid, ""))
                sqlCmd.Parameters.AddWithValue("@wd", workDay)
                ' The reader is assigned before the Using, so the Using only disposes it. The
                ' Return inside the While exits after the first row.
                sqlRead = sqlCmd.ExecuteReader()
                Using sqlRead
                    While sqlRead.Read()
                        Return GetClassWorkDaySetFromDataReader(sqlRead)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWorkDaySetByTid")
        End Try
        Return Nothing
    End Function
    Public Function GetWorkDaySetByTid(tid As String, dbStr As String, workDay As Int32) As ClassWorkDaySet
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetWorkDaySetByTid(tid, workDay, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetWorkDaySetByTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps the current row. createDate and data must not be NULL, because DBNull cannot convert to
    ''' Date or Byte(); such a failure is logged and the method returns Nothing.
    ''' </summary>
    Public Function GetClassWorkDaySetFromDataReader(r As SqlClient.SqlDataReader) As ClassWorkDaySet
        Try
            Dim item As New ClassWorkDaySet
            With item
                .createDate = r.Item("createDate")
                .data = r.Item("data")
                .Sn = r.Item("Sn")
                .terminalid = r.Item("terminalid")
                .workDay = r.Item("workDay")
            End With
            Return item
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassWorkDaySetFromDataReader")
        End Try
        Return Nothing
    End Function
End Class
Public Class ClassWorkDaySet
    Public Property terminalid As String
    Public Property workDay As Int32
    Public Property data As Byte()
    ''' <summary>
    ''' Nothing yields the default Date, so an object that was not loaded from the table prints that
    ''' default in ToString.
    ''' </summary>
    Public Property createDate As Date = Nothing
    Public Property Sn As Int32
    ''' <summary>
    ''' Emits Sn,createDate,terminalid,workDay,hex, where the hex is data's bytes with the dashes
    ''' removed. For example, workDay 3 with data {&amp;H0A, &amp;HFF} ends in ",3,0AFF". The date
    ''' text comes from VB's implicit conversion and so follows the current culture.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Sn & "," & createDate & "," & terminalid & "," & workDay & "," & BitConverter.ToString(data).Replace("-", "")
    End Function
    ''' <summary>
    ''' Reads five consecutive elements starting at startIndex, in the same order ToString writes
    ''' them. It requires recStr.Length &gt;= startIndex + 5; for example, startIndex 2 needs at
    ''' least 7 elements and reads indices 2 to 6. When there are too few elements it returns False
    ''' without changing any property.
    ''' </summary>
    Public Function FromStr(recStr() As String, startIndex As Integer) As Boolean
        Try
            If recStr.Length >= startIndex + 5 Then

                ' Each string is converted implicitly to the property's type. A failed conversion
                ' is logged and the method returns False, but properties assigned before the
                ' failing field keep their new values.
                Sn = recStr(startIndex)
                ' startIndex is passed ByVal, so advancing it here does not move the caller's
                ' index. A caller reading several records from one array must add 5 itself.
                startIndex += 1
                createDate = recStr(startIndex)
                startIndex += 1
                terminalid = recStr(startIndex)
                startIndex += 1
                workDay = recStr(startIndex)
                startIndex += 1
                data = ConvertStringToBinary(recStr(startIndex))
                Return True
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWorkDaySet_FromStr")
        End Try
        Return False
    End Function
End Class
