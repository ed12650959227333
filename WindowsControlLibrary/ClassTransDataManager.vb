''' <summary>
''' Keeps an in-memory list of ClassTransData deduplicated by sn, and moves terminal readings to and
''' from SQL Server through the WriteTransData and GetTransDataByTIDDate stored procedures. Each
''' database method has two overloads: one opens and disposes its own connection from a connection
''' string, and the other uses an open connection that the caller owns. Errors are logged and become
''' an early return or Nothing rather than being thrown.
''' </summary>
Public Class ClassTransDataManager

    ''' <summary>
    ''' Kept in insertion order; IsContainsCtd returns indexes into this list.
    ''' </summary>
    Private tdmList As New List(Of ClassTransData)
    ''' <summary>
    ''' Skips any item whose sn already appears in the list.
    ''' </summary>
    Public Sub Add(ByVal ctd As ClassTransData)
        Try
            If IsContainsCtd(ctd) = -1 Then
                tdmList.Add(ctd)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the internal list itself, so changes the caller makes affect this manager.
    ''' </summary>
    Public Function GetList() As List(Of ClassTransData)
        Return Me.tdmList
    End Function
    Public Sub Clear()
        tdmList.Clear()
    End Sub

    ''' <summary>
    ''' A linear scan that returns the zero-based index of the first item with the same sn, or -1
    ''' when none matches or the comparison throws.
    ''' </summary>
    Public Function IsContainsCtd(ByVal ctd As ClassTransData) As Integer
        Try
            Dim i = 0
            For Each ct In tdmList
                If ct.sn = ctd.sn Then
                    Return i
                End If
                i += 1
            Next
        Catch ex As Exception

        End Try
        Return -1
    End Function

    Public Sub WriteData(ByVal tid As String, ByVal datas As String, ByVal recDate As DateTime, ByVal dbStr As String)
        Try
            Using dbCon As New SqlClient.SqlConnection(dbStr)
                dbCon.Open()
                WriteData(tid, datas, recDate, dbCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteData")
        End Try
    End Sub

    Public Sub WriteData(ByVal tid As String, ByVal datas As String, ByVal recDate As DateTime, ByVal dbCon As SqlClient.SqlConnection)
        Try
            ' Requires exactly ten '|'-separated numeric fields, or nothing is written. For
            ' example, "1|2|3|4|5|6|7|8|9|10" maps @data1 to @data10 to 1 through 10, while a
            ' trailing '|' makes 11 fields and is rejected; an empty field also fails IsNumeric.
            Dim ds = datas.Split(New Char() {"|"c})
            If ds.Length <> 10 Then
                Return
            End If

            For Each d In ds
                If Not IsNumeric(d) Then
                    Return
                End If
            Next

            Using sqlComm As New SqlClient.SqlCommand("WriteTransData", dbCon)
                With sqlComm
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@terminalid", tid)
                    .Parameters.AddWithValue("@recDate", recDate)
                    .Parameters.AddWithValue("@data1", CDbl(ds(0)))
                    .Parameters.AddWithValue("@data2", CDbl(ds(1)))
                    .Parameters.AddWithValue("@data3", CDbl(ds(2)))
                    .Parameters.AddWithValue("@data4", CDbl(ds(3)))
                    .Parameters.AddWithValue("@data5", CDbl(ds(4)))
                    .Parameters.AddWithValue("@data6", CDbl(ds(5)))
                    .Parameters.AddWithValue("@data7", CDbl(ds(6)))
                    .Parameters.AddWithValue("@data8", CDbl(ds(7)))
                    .Parameters.AddWithValue("@data9", CDbl(ds(8)))
                    .Parameters.AddWithValue("@data10", CDbl(ds(9)))
                    .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteData")
        End Try
    End Sub

    Public Function GetDataFromDB(ByVal tid As String, ByVal startDate As Date, ByVal endDate As Date, ByVal dbstr As String, ByVal vno As String) As List(Of ClassTransData)
        Try
            Using dbCon As New SqlClient.SqlConnection(dbstr)
                dbCon.Open()
                ' The Return inside Using disposes the connection only after the list has been
                ' fully read.
                Return GetDataFromDB(tid, startDate, endDate, dbCon, vno)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDataFromDB")
        End Try
        Return Nothing
    End Function

    Public Function GetDataFromDB(ByVal tid As String, ByVal startDate As Date, ByVal endDate As Date, ByVal sqlConn As SqlClient.SqlConnection, ByVal vno As String) As List(Of ClassTransData)
        Try

            Using sqlComm As New SqlClient.SqlCommand("GetTransDataByTIDDate", sqlConn)
                With sqlComm
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@terminalid", tid)
                    .Parameters.AddWithValue("@startDate", startDate)
                    .Parameters.AddWithValue("@endDate", endDate)
                    ' An empty list means no rows matched; Nothing from this method means the
                    ' query failed.
                    Dim lctd As New List(Of ClassTransData)
                    Using sqlReader = .ExecuteReader()
                        While sqlReader.Read()
                            ' Rows that fail to map are logged and skipped. Vno is not a column,
                            ' so the caller's value is stamped on every row.
                            Dim ctd = GetClassTransDataFromReader(sqlReader)
                            If Not ctd Is Nothing Then
                                ctd.Vno = vno
                                lctd.Add(ctd)
                            End If
                        End While
                    End Using
                    Return lctd
                End With
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDataFromDB")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads the columns by name, so the procedure must return all fourteen. A missing column, or a
    ''' value that cannot convert to its property, is logged and the method returns Nothing.
    ''' </summary>
    Public Function GetClassTransDataFromReader(ByVal r As SqlClient.SqlDataReader) As ClassTransData
        Try
            Dim ctd As New ClassTransData
            With ctd
                .terminalid = r.Item("terminalid")
                .RecDate = r.Item("RecDate")
                .WriteDate = r.Item("WriteDate")
                .Data1 = r.Item("Data1")
                .Data2 = r.Item("Data2")
                .Data3 = r.Item("Data3")
                .Data4 = r.Item("Data4")
                .Data5 = r.Item("Data5")
                .Data6 = r.Item("Data6")
                .Data7 = r.Item("Data7")
                .Data8 = r.Item("Data8")
                .Data9 = r.Item("Data9")
                .Data10 = r.Item("Data10")
                .sn = r.Item("sn")
            End With
            Return ctd
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassTransDataFromReader")
        End Try
        Return Nothing
    End Function


End Class
