' Reads and writes taxiCallRecord rows in SQL Server as ClassTaxiCallRecord objects. Most
' operations come in pairs. The overload taking a connection string opens a new SqlConnection,
' calls the overload taking an open connection, and disposes the connection when that call
' returns. Every row read goes through GetClassFromReader, and the list queries share
' GetListCommon. Failures are caught and written to the application log instead of being thrown;
' afterwards Delete and Update give -1 and the reads give Nothing.
Imports System.Data.SqlClient

Public Class ClassTaxiCallRecordManager
    Implements InterfaceSqlCommon(Of ClassTaxiCallRecord)

    ''' <summary>
    ''' Deletes the row whose sn equals t.sn and passes on the connection overload's result. It
    ''' gives -1 if opening the connection throws.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiCallRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).Delete
        Try
            Using connection = New SqlConnection(dbStr)
                connection.Open()
                Return Delete(connection, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(sqlConn As SqlConnection, ByVal t As ClassTaxiCallRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).Delete
        Dim deleteStr As String
        Try
            ' sn is an Integer, so the SQL text holds only digits, for example "delete from
            ' taxiCallRecord where sn=42".
            deleteStr = "delete from taxiCallRecord where sn=" & t.sn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, deleteStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Implements DeleteByFlag by removing every row that has the given centersn, not a single
    ''' record.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal centersn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).DeleteByFlag
        Try
            Using sqlConnection = New SqlConnection(dbStr)
                sqlConnection.Open()
                Return DeleteByCentersn(sqlConnection, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_DeleteByCentersn")
        End Try
        Return -1
    End Function

    Public Function DeleteByCentersn(sqlConn As SqlConnection, ByVal centersn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).DeleteByFlag
        Dim deleteStr As String
        Try
            deleteStr = "delete from taxiCallRecord where centersn=" & centersn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, deleteStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_DeleteByCentersn")
        End Try
        Return -1
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassTaxiCallRecord Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByCallDate(ByVal dbStr As String, ByVal callDate As Date) As ClassTaxiCallRecord
        Try
            Using sqlConnection = New SqlConnection(dbStr)
                sqlConnection.Open()
                Return GetClassByCallDate(sqlConnection, callDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByCallDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds a record by exact callDate, sending the date as a parameter, and returns only the
    ''' first row read. No matching row gives Nothing. Returning inside the Using disposes the
    ''' reader before the record leaves the method.
    ''' </summary>
    Public Function GetClassByCallDate(sqlConn As SqlConnection, ByVal callDate As Date) As ClassTaxiCallRecord
        Dim commandText As String
        Dim reader As SqlDataReader
        Try
            commandText = "select * from taxiCallRecord where callDate=@callDate"
            Dim cmd As New SqlCommand(commandText, sqlConn)
            cmd.Parameters.AddWithValue("@callDate", callDate)
            reader = cmd.ExecuteReader()
            Using (reader)
                While (reader.Read())
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByCallDate")
        End Try
        Return Nothing
    End Function

    Public Function GetClassBySn(ByVal dbStr As String, ByVal sn As Integer) As ClassTaxiCallRecord Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetClassByFlag
        Try
            Using sqlConnection = New SqlConnection(dbStr)
                sqlConnection.Open()
                Return GetClassBySn(sqlConnection, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first row whose sn matches. It gives Nothing when no row matches or the read
    ''' throws.
    ''' </summary>
    Public Function GetClassBySn(sqlConn As SqlConnection, ByVal sn As Integer) As ClassTaxiCallRecord Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetClassByFlag
        Dim commandText As String
        Dim reader As SqlDataReader
        Try
            commandText = "select * from taxiCallRecord where sn=" & sn
            reader = ModuleSql.SqlGetReader(sqlConn, commandText, "ClassTaxiCallRecordManager_GetClassBySn")
            Using (reader)
                While (reader.Read())
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByCallDate(sqlConn As SqlConnection, ByVal flag As String) As ClassTaxiCallRecord Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlConn As SqlConnection, ByVal flag As String) As System.Collections.Generic.List(Of ClassTaxiCallRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(dbStr As String, ByVal flag As String) As List(Of ClassTaxiCallRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetListByFlag
        Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a record from the reader's current row by column name, so the query must select all
    ''' thirteen columns. Values go through the property setters, so any comma in stored text
    ''' becomes the fullwidth one. A NULL in a string column can't convert to String and throws; the
    ''' exception is logged and Nothing is returned, which callers treat as no record.
    ''' </summary>
    Public Function GetClassFromReader(r As SqlDataReader) As ClassTaxiCallRecord Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetClassFromReader
        Try

            Dim re As New ClassTaxiCallRecord
            With re
                .callDate = r.Item("callDate")
                .callMan = r.Item("callMan")
                .callPhone = r.Item("callPhone")
                ' The stored number becomes the enum value; Insert stores this column as a Byte.
                .callType = r.Item("callType")
                .centersn = r.Item("centersn")
                .createDate = r.Item("createDate")
                .Dst = r.Item("Dst")
                .humenNum = r.Item("humenNum")
                .InputMan = r.Item("InputMan")
                .memo = r.Item("memo")
                .sn = r.Item("sn")
                .src = r.Item("src")
                .subscribeDate = r.Item("subscribeDate")
            End With
            Return re
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCentersnDate(ByVal dbStr As String, centersn As Integer, startTime As DateTime, endTime As Date) As List(Of ClassTaxiCallRecord)
        Try
            Using sqlConnection = New SqlConnection(dbStr)
                sqlConnection.Open()
                Return GetListByCentersnDate(sqlConnection, centersn, startTime, endTime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GGetListByCentersnDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every record of one centersn whose createDate falls in the range, using
    ''' GetListCommon. A startTime later than endTime matches no rows and gives an empty list.
    ''' </summary>
    Public Function GetListByCentersnDate(sqlConn As SqlConnection, centersn As Integer, startTime As DateTime, endTime As Date) As List(Of ClassTaxiCallRecord)
        Dim commandText As String
        Try
            ' BETWEEN includes both ends, so a row created exactly at endTime is returned. Both
            ' times are sent as text in the ISO 8601 date format.
            commandText = "select * from taxiCallRecord where centersn=" & centersn & " and createDate between '" & ToSqlDateText(startTime) & "' and '" & ToSqlDateText(endTime) & "'"
            Return GetListCommon(sqlConn, commandText)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GGetListByCentersnDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs any select on taxiCallRecord and turns each row into a record. No rows gives an empty
    ''' list, not Nothing; Nothing only follows an exception. Rows that GetClassFromReader can't
    ''' convert are left out, so three rows, one with a NULL callMan, give a list of two.
    ''' </summary>
    Public Function GetListCommon(sqlConn As SqlConnection, ByVal cmdTxt As String) As List(Of ClassTaxiCallRecord)
        Dim reader As SqlDataReader
        Dim re As ClassTaxiCallRecord
        Try
            reader = ModuleSql.SqlGetReader(sqlConn, cmdTxt, "ClassTaxiCallRecordManager_GetListCommon")
            Using (reader)
                ' The function's own name serves as the list being built and returned.
                GetListCommon = New List(Of ClassTaxiCallRecord)
                While reader.Read()
                    re = GetClassFromReader(reader)
                    If Not re Is Nothing Then
                        GetListCommon.Add(re)
                    End If
                End While
                Return GetListCommon
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetListCommon")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCentersn(ByVal dbStr As String, centersn As Integer) As List(Of ClassTaxiCallRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetListByFlag
        Try
            Using sqlConnection = New SqlConnection(dbStr)
                sqlConnection.Open()
                Return GetListByCentersn(sqlConnection, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns all records of one centersn, with no date filter.
    ''' </summary>
    Public Function GetListByCentersn(sqlConn As SqlConnection, centersn As Integer) As List(Of ClassTaxiCallRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetListByFlag
        Dim commandText As String
        Try
            commandText = "select * from taxiCallRecord where centersn=" & centersn
            Return GetListCommon(sqlConn, commandText)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike Delete and Update, this overload has no Return after the Catch. After a logged
    ''' exception it gives 0, the Integer default.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, t As ClassTaxiCallRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).Insert
        Try
            Using sqlConnection = New SqlConnection(dbStr)
                sqlConnection.Open()
                Return Insert(sqlConnection, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_Insert")
        End Try
    End Function

    ''' <summary>
    ''' Adds t as a new row and returns ExecuteNonQuery's count of affected rows. sn and createDate
    ''' aren't in the column list, so the table sets those columns, and the values held on t are not
    ''' stored.
    ''' </summary>
    Public Function Insert(sqlConn As SqlConnection, ByVal t As ClassTaxiCallRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).Insert
        Dim deleteStr As String
        Try

            With t
                deleteStr = "INSERT INTO taxiCallRecord (callDate, src, callMan, Dst, humenNum, subscribeDate, callPhone, callType,  InputMan, centersn, memo) " _
    & " VALUES (@callDate, @src, @callMan, @Dst, @humenNum, @subscribeDate, @callPhone, @callType, @InputMan, @centersn, @memo)"
                Using cmd As New SqlCommand(deleteStr, sqlConn)
                    cmd.Parameters.AddWithValue("@callDate", .callDate)
                    ' Trim of Nothing gives an empty string, so these four columns never receive a
                    ' null. InputMan and memo reach the same result with If(..., "") but are not
                    ' trimmed.
                    cmd.Parameters.AddWithValue("@src", Trim(.src))
                    cmd.Parameters.AddWithValue("@callMan", Trim(.callMan))
                    cmd.Parameters.AddWithValue("@Dst", Trim(.Dst))
                    cmd.Parameters.AddWithValue("@humenNum", .humenNum)
                    cmd.Parameters.AddWithValue("@subscribeDate", .subscribeDate)
                    cmd.Parameters.AddWithValue("@callPhone", Trim(.callPhone))
                    ' CByte needs a callType value from 0 to 255; any other value throws
                    ' OverflowException and goes to the Catch.
                    cmd.Parameters.AddWithValue("@callType", CByte(.callType))
                    cmd.Parameters.AddWithValue("@InputMan", If(.InputMan, ""))
                    cmd.Parameters.AddWithValue("@centersn", .centersn)
                    cmd.Parameters.AddWithValue("@memo", If(.memo, ""))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_Insert")
        End Try
    End Function

    ''' <summary>
    ''' Updates the row matching t.sn over a new connection, or gives -1 if opening it throws.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiCallRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).Update
        Try
            Using sqlConnection = New SqlConnection(dbStr)
                sqlConnection.Open()
                Return UpdateBySn(sqlConnection, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites every column except sn, centersn and createDate in the row whose sn equals t.sn,
    ''' and returns the number of rows changed. The result is 0 when no row has that sn. Unlike
    ''' Insert, strings are not trimmed here; only Nothing is turned into "".
    ''' </summary>
    Public Function UpdateBySn(sqlConn As SqlConnection, ByVal t As ClassTaxiCallRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).Update
        Dim updateStr As String
        Try
            With t
                updateStr = " UPDATE taxiCallRecord " _
                  & " SET  callDate =@callDate, src =@src, callMan =@callMan, Dst =@Dst, humenNum =@humenNum" _
                  & ", subscribeDate =@subscribeDate, callPhone =@callPhone, callType =@callType, " _
                  & " InputMan =@InputMan, " _
                  & " memo =@memo " _
                  & " WHERE sn=" & t.sn
                Using cmd As New SqlCommand(updateStr, sqlConn)
                    cmd.Parameters.AddWithValue("@callDate", .callDate)
                    cmd.Parameters.AddWithValue("@src", If(.src, ""))
                    cmd.Parameters.AddWithValue("@callMan", If(.callMan, ""))
                    cmd.Parameters.AddWithValue("@Dst", If(.Dst, ""))
                    cmd.Parameters.AddWithValue("@humenNum", .humenNum)
                    cmd.Parameters.AddWithValue("@subscribeDate", .subscribeDate)
                    cmd.Parameters.AddWithValue("@callPhone", If(.callPhone, ""))
                    cmd.Parameters.AddWithValue("@callType", CByte(.callType))
                    cmd.Parameters.AddWithValue("@InputMan", If(.InputMan, ""))
                    cmd.Parameters.AddWithValue("@memo", If(.memo, ""))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_Update")
        End Try
        Return -1
    End Function
End Class
