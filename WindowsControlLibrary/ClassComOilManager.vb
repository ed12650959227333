''' <summary>
''' Reads and writes ComOil rows and the staging table ComOilTmp on SQL Server. Each operation has
''' two overloads. One takes a connection string, opens and disposes its own connection, and calls
''' the other. The other runs on a connection the caller has already opened, which allows several
''' calls to share one connection. Errors are logged and returned as -1 for commands or Nothing for
''' reads, so callers must check for these values. GetComOilFromReader maps a row to a ClassComOil
''' for both read paths.
''' </summary>
Public Class ClassComOilManager
    Public Function InsertComOil(ByVal dbStr As String, ByVal cco As ClassComOil) As Integer

        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                ' Returning inside Using still disposes the connection. The inner overload catches
                ' its own errors, so this Catch mostly sees failures to open the connection.
                Return InsertComOil(sqlConn, cco)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertComOil")
        End Try
        Return -1
    End Function
    Public Function InsertComOil(ByVal sqlConn As SqlClient.SqlConnection, ByVal cco As ClassComOil) As Integer
        Try
            With cco
                ' vsn is supplied by the caller rather than generated. The return value is the
                ' count of affected rows, 1 on success.
                Dim sqlStr As String = "INSERT INTO ComOil (vsn, comType, fullOil, oilBoxHeight, oilSensorLen, isRoll,isenable) VALUES (@vsn,@comType,@fullOil,@oilBoxHeight,@oilSensorLen,@isRoll,@isEnable)"
                Using cmd As New SqlClient.SqlCommand(sqlStr, sqlConn)
                    cmd.Parameters.AddWithValue("@vsn", .Vsn)
                    cmd.Parameters.AddWithValue("@comType", .ComType)
                    cmd.Parameters.AddWithValue("@fullOil", .fullOil)
                    cmd.Parameters.AddWithValue("@oilBoxHeight", .oilBoxHeight)
                    cmd.Parameters.AddWithValue("@oilSensorLen", .oilSensorLen)
                    ' CStr turns a Boolean into "True" or "False". GetComOilFromReader reads these
                    ' columns back with CBool.
                    cmd.Parameters.AddWithValue("@isRoll", CStr(.isRoll))
                    cmd.Parameters.AddWithValue("@isEnable", CStr(.isEnable))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertComOil")
        End Try
        Return -1
    End Function

    Public Function UpdateComOilByVsn(ByVal dbStr As String, ByVal cco As ClassComOil) As Integer

        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateComOilByVsn(sqlConn, cco)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateComOilByVsn")
        End Try
        Return -1
    End Function
    Public Function UpdateComOilByVsn(ByVal sqlConn As SqlClient.SqlConnection, ByVal cco As ClassComOil) As Integer
        Try
            With cco
                ' Every column except vsn is overwritten. If no row has this vsn, the method
                ' returns 0 and inserts nothing.
                Dim sqlStr As String = "UPDATE ComOil SET  comType =@comType, fullOil =@fullOil, oilBoxHeight =@oilBoxHeight, oilSensorLen =@oilSensorLen, isRoll=@isRoll ,isenable=@isEnable WHERE  vsn = @vsn"
                Using cmd As New SqlClient.SqlCommand(sqlStr, sqlConn)
                    cmd.Parameters.AddWithValue("@comType", .ComType)
                    cmd.Parameters.AddWithValue("@fullOil", .fullOil)
                    cmd.Parameters.AddWithValue("@oilBoxHeight", .oilBoxHeight)
                    cmd.Parameters.AddWithValue("@oilSensorLen", .oilSensorLen)
                    cmd.Parameters.AddWithValue("@isRoll", CStr(.isRoll))
                    cmd.Parameters.AddWithValue("@isEnable", CStr(.isEnable))
                    cmd.Parameters.AddWithValue("@vsn", .Vsn)
                    Return cmd.ExecuteNonQuery()
                End Using
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateComOilByVsn")
        End Try
        Return -1
    End Function


    Public Function DeleteComOilTmp(ByVal dbStr As String) As Integer

        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteComOilTmp(sqlConn)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteComOilTmp")

        End Try
        Return -1
    End Function

    Public Function DeleteComOilTmp(ByVal myConn As SqlClient.SqlConnection) As Integer
        Try
            ' Empties the whole staging table; no filter is applied.
            Dim sqlStr As String = "truncate table  ComOilTmp"
            Return SqlExecuteNonQuery(myConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteComOilTmp")

        End Try
        Return -1
    End Function
    Public Function GetComOilTmpList(ByVal dbStr As String) As List(Of ClassComOil)

        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetComOilTmpList(sqlConn)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetComOilTmpList")
        End Try
        Return Nothing
    End Function

    Public Function GetComOilTmpList(ByVal myConn As SqlClient.SqlConnection) As List(Of ClassComOil)
        Try
            ' SELECT * is used because oprState is needed here and GetComOilFromReader does not
            ' read it.
            Dim sqlStr As String = "SELECT * FROM   ComOilTmp"
            Using rr As SqlClient.SqlDataReader = SqlGetReader(myConn, sqlStr, "GetComOilTmpListByVsn")
                ' An empty table returns Nothing, not an empty list, so callers cannot tell it
                ' apart from an error.
                If rr.HasRows Then
                    Dim mylist As New List(Of ClassComOil)
                    While rr.Read
                        Dim myc As ClassComOil = GetComOilFromReader(rr)
                        ' Rows that fail to map are skipped, so the list can be shorter than the
                        ' table.
                        If myc IsNot Nothing Then
                            ' oprState is set only for staging rows. A value outside 0 to 255, or
                            ' a null, throws and discards the whole list.
                            myc.DbOprState = CByte(rr("oprState"))
                            mylist.Add(myc)
                        End If
                    End While
                    Return mylist
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetComOilTmpList")

        End Try
        Return Nothing
    End Function


    Public Function GetComOilListByVsn(ByVal dbStr As String, ByVal vsn As Integer) As ClassComOil

        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetComOilListByVsn(sqlConn, vsn)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetComOilList")
        End Try
        Return Nothing
    End Function

    Public Function GetComOilListByVsn(ByVal myConn As SqlClient.SqlConnection, ByVal vsn As Integer) As ClassComOil
        Try
            ' Returns the first row that maps. If vsn is duplicated, later rows are ignored. An
            ' empty result returns Nothing.
            Dim sqlStr As String = "SELECT     vsn, comType, fullOil, oilBoxHeight, oilSensorLen, isRoll,isEnable FROM   ComOil where vsn = @vsn"
            Using cmd As New SqlClient.SqlCommand(sqlStr, myConn)
                cmd.Parameters.AddWithValue("@vsn", vsn)
                Using rr As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    If rr.HasRows Then
                        While rr.Read
                            Dim mc As ClassComOil = GetComOilFromReader(rr)
                            If mc IsNot Nothing Then
                                Return mc
                            End If
                        End While

                    End If

                End Using
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetComOilList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Columns are read by name, so the caller's query must return all seven. A null or
    ''' non-convertible value makes a conversion throw, and the method returns Nothing.
    ''' </summary>
    Public Function GetComOilFromReader(ByVal r As SqlClient.SqlDataReader) As ClassComOil
        Try

            Dim mc As New ClassComOil
            With mc
                .isEnable = CBool(r("isEnable"))
                .isRoll = CBool(r("isRoll"))
                .fullOil = CInt(r("fullOil"))
                .oilBoxHeight = CSng(r("oilBoxHeight"))
                .oilSensorLen = CSng(r("oilSensorLen"))
                .ComType = CInt(r("comType"))
                .Vsn = CInt(r("vsn"))

            End With
            Return mc
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetComOilFromReader")

        End Try
        Return Nothing
    End Function
End Class
