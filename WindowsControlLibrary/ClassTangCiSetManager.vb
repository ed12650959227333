' Reads and writes TangCiSet rows on SQL Server, and also a staging table, TangCiSetTmp, that
' carries an extra oprState column. Each row is mapped to a ClassTangCiSet. Nearly every operation
' has two overloads: the one taking a connection string opens a connection, passes it to the
' overload taking an open SqlConnection, and disposes it when that call returns. Reads go through
' SqlGetReader and writes through SqlExecuteNonQuery, and every row read is converted by
' GetClassFromReader or GetClassFromReaderTmp. Failures are logged through My.Application.Log and
' reach the caller as -1 for writes or Nothing for reads, not as exceptions.
Imports System.Data.SqlClient

''' <summary>
''' Implements the generic InterfaceSqlCommon contract, where GetClassByFlag, GetListByFlag and
''' DeleteByFlag are met by methods with other names. Find the Implements clause rather than going
''' by the method name when changing one of them.
''' </summary>
Public Class ClassTangCiSetManager
    Implements InterfaceSqlCommon(Of ClassTangCiSet)

    ''' <summary>
    ''' Empties the staging table on a connection of its own. The connection overload already
    ''' catches its own errors, so this catch mostly sees failures to open the connection. In both
    ''' cases the caller gets -1.
    ''' </summary>
    Public Function TruncateTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return TruncateTmp(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ TruncateTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' TRUNCATE removes every staged row in one statement. Callers that read staged rows with
    ''' GetListFromTmp have to do so before this call. The result is whatever SqlExecuteNonQuery
    ''' reports, or -1 when building or running the statement throws.
    ''' </summary>
    Public Function TruncateTmp(ByVal sqlConn As SqlConnection) As Integer
        Try
            Dim q As String = "truncate table TangCiSetTmp"
            Return SqlExecuteNonQuery(sqlConn, q)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_TruncateTmp ")
        End Try
        Return -1
    End Function
    '#################################################################
    '#################################################################
    '从服务器取完数据后，把数据填充到客户端的标准代码
    '#################################################################
    '#################################################################


    '新添加的方法

    Public Function GetListFromTmp(ByVal dbStr As String) As List(Of ClassTangCiSet)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListFromTmp(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads every staged row through GetClassFromReaderTmp, the only converter that fills
    ''' oprState. An empty staging table gives an empty list; Nothing means the query itself failed.
    ''' </summary>
    Public Function GetListFromTmp(ByVal sqlConn As SqlConnection) As List(Of ClassTangCiSet)
        Try

            Dim q As String = "select * from TangCiSetTmp"
            Dim classList As New List(Of ClassTangCiSet)

            Using reader As SqlDataReader = SqlGetReader(sqlConn, q, "GetListFromTmp")
                Dim classT As ClassTangCiSet
                While reader.Read
                    ' A row that fails to convert comes back as Nothing, with its error already
                    ' logged. Such rows are skipped, so the list can be shorter than the number of
                    ' rows read.
                    classT = GetClassFromReaderTmp(reader)
                    If Not classT Is Nothing Then
                        classList.Add(classT)
                    End If
                End While
            End Using
            Return classList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function


    Public Function GetListFromDb(ByVal dbStr As String) As List(Of ClassTangCiSet)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListFromDb(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListFromDb")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Loads the whole main table with no filter, through GetClassFromReader, which leaves oprState
    ''' at its default. The empty, failed-row and error cases work the same way as in
    ''' GetListFromTmp.
    ''' </summary>
    Public Function GetListFromDb(ByVal sqlConn As SqlConnection) As List(Of ClassTangCiSet)
        Try

            Dim q As String = "select * from TangCiSet"
            Dim classList As New List(Of ClassTangCiSet)

            Using reader As SqlDataReader = SqlGetReader(sqlConn, q, "GetListFromDb")
                Dim classT As ClassTangCiSet
                While reader.Read
                    classT = GetClassFromReader(reader)
                    If Not classT Is Nothing Then
                        classList.Add(classT)
                    End If
                End While
            End Using
            Return classList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListFromDb")
        End Try
        Return Nothing
    End Function
    '#################################################################
    '#################################################################


    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTangCiSet) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes the row whose tcSN equals the key of the passed object, and ignores its other
    ''' fields. If t is Nothing, reading t.tcSN throws inside the Try, so the method returns -1 and
    ''' sends nothing to the server.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassTangCiSet) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).Delete
        Try
            Dim q As String = "delete  from TangCiSet where tcSN=" & t.tcSN
            Return SqlExecuteNonQuery(sqlConn, q)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_Delete ")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Connection-string side of the interface's DeleteByFlag. It forwards to DeleteBytcSN, which
    ''' implements the same interface member for an open connection.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal tcSN As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).DeleteByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBytcSN(sqlConn, tcSN)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_DeleteBytcSN ")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Same statement as Delete, but takes the key directly, so no object has to be built first.
    ''' </summary>
    Public Function DeleteBytcSN(ByVal sqlConn As SqlConnection, ByVal tcSN As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).DeleteByFlag
        Try
            Dim q As String = "delete  from TangCiSet where tcSN=" & tcSN
            Return SqlExecuteNonQuery(sqlConn, q)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ DeleteBytcSN")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection and removes the rows that match both a vsn and an orderSn.
    ''' </summary>
    Public Function DeleteByVsnOrderSn(ByVal dbStr As String, ByVal vsn As Integer, ByVal ordersn As Integer) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteByVsnOrderSn(sqlConn, vsn, ordersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_DeleteByVsnOrderSn ")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Every row matching both values is deleted, which can be more than one row. If none match,
    ''' nothing changes.
    ''' </summary>
    Public Function DeleteByVsnOrderSn(ByVal sqlConn As SqlConnection, ByVal vsn As Integer, ByVal ordersn As Integer) As Integer
        Try
            Dim q As String = "delete  from TangCiSet where orderSn=" & ordersn & " and vsn=" & vsn
            Return SqlExecuteNonQuery(sqlConn, q)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ DeleteByVsnOrderSn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection and returns the first row matching both vsn and orderSn, or Nothing.
    ''' </summary>
    Public Function GetClassByVsnOrderSn(ByVal dbStr As String, ByVal vsn As Integer, ByVal ordersn As Integer) As ClassTangCiSet
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByVsnOrderSn(sqlConn, vsn, ordersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_GetClassByVsnOrderSn ")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Note the parameter order here, vsn first and then ordersn. GetClassBytcSNVsn runs the same
    ''' filter but takes them the other way round.
    ''' </summary>
    Public Function GetClassByVsnOrderSn(ByVal sqlConn As SqlConnection, ByVal vsn As Integer, ByVal ordersn As Integer) As ClassTangCiSet
        Try
            Dim q As String = "select *  from TangCiSet where orderSn=" & ordersn & " and vsn=" & vsn
            Using reader As SqlDataReader = SqlGetReader(sqlConn, q, "GetClassByVsnOrderSn")
                ' The loop returns on the first row it reads, so it works as "first match or
                ' Nothing". There is no ORDER BY, so when several rows match, the server decides
                ' which one comes first.
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassByVsnOrderSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection and lists all rows with the given vsn.
    ''' </summary>
    Public Function GetListByVsn(ByVal dbStr As String, ByVal vsn As Integer) As List(Of ClassTangCiSet)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByVsn(sqlConn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_GetClassByVsnOrderSn ")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The list is built and returned inside the Using block. Returning from there still disposes
    ''' the reader before the caller gets the list. No match gives an empty list; an error gives
    ''' Nothing.
    ''' </summary>
    Public Function GetListByVsn(ByVal sqlConn As SqlConnection, ByVal vsn As Integer) As List(Of ClassTangCiSet)
        Try
            Dim q As String = "select *  from TangCiSet where  vsn=" & vsn
            Using reader As SqlDataReader = SqlGetReader(sqlConn, q, "GetListByVsn")
                Dim classList As New List(Of ClassTangCiSet)
                Dim classT As ClassTangCiSet
                While reader.Read
                    classT = GetClassFromReader(reader)
                    If Not classT Is Nothing Then
                        classList.Add(classT)
                    End If
                End While
                Return classList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListByVsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and lists all rows with the given orderSn.
    ''' </summary>
    Public Function GetListByOrderSn(ByVal dbStr As String, ByVal ordersn As Integer) As List(Of ClassTangCiSet)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByOrderSn(sqlConn, ordersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_GetListByOrderSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same pattern as GetListByVsn with orderSn as the filter. Converted rows that come back as
    ''' Nothing are dropped.
    ''' </summary>
    Public Function GetListByOrderSn(ByVal sqlConn As SqlConnection, ByVal ordersn As Integer) As List(Of ClassTangCiSet)
        Try
            Dim q As String = "select *  from TangCiSet where orderSn=" & ordersn
            Using reader As SqlDataReader = SqlGetReader(sqlConn, q, "GetListByOrderSn")
                Dim classList As New List(Of ClassTangCiSet)
                Dim classT As ClassTangCiSet
                While reader.Read
                    classT = GetClassFromReader(reader)
                    If Not classT Is Nothing Then
                        classList.Add(classT)
                    End If
                End While
                Return classList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListByOrderSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string side of the interface's GetClassByFlag, treating the flag as tcSN. It
    ''' forwards to GetClassBytcSN.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal tcSN As Integer) As ClassTangCiSet Implements InterfaceSqlCommon(Of ClassTangCiSet).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBytcSN(sqlConn, tcSN)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassBytcSN")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up one row by its tcSN. Since only the first row read is returned, a tcSN that repeats
    ''' would still give a single object.
    ''' </summary>
    Public Function GetClassBytcSN(ByVal sqlConn As SqlConnection, ByVal tcSN As Integer) As ClassTangCiSet Implements InterfaceSqlCommon(Of ClassTangCiSet).GetClassByFlag
        Try
            Dim q As String = "select * from TangCiSet where tcSN=" & tcSN
            Using reader As SqlDataReader = SqlGetReader(sqlConn, q, "GetClassBytcSN")
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_GetClassBytcSN ")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection and fetches one row by orderSn and vsn, in that argument order.
    ''' </summary>
    Public Function GetClassBytcSNVsn(ByVal dbStr As String, ByVal orderSn As Integer, ByVal vsn As Integer) As ClassTangCiSet
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBytcSNVsn(sqlConn, orderSn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassBytcSNVsn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Despite its name, this filters on orderSn and vsn, not tcSN, and builds the same query as
    ''' GetClassByVsnOrderSn. The arguments come in the opposite order (orderSn first here), so
    ''' moving a call between the two methods means swapping them.
    ''' </summary>
    Public Function GetClassBytcSNVsn(ByVal sqlConn As SqlConnection, ByVal orderSn As Integer, ByVal vsn As Integer) As ClassTangCiSet
        Try
            Dim q As String = "select * from TangCiSet where orderSn=" & orderSn & " and vsn=" & vsn
            Using reader As SqlDataReader = SqlGetReader(sqlConn, q, "GetClassBytcSNVsn")
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassBytcSNVsn ")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload of the lookup by order name. It forwards to the overload below.
    ''' </summary>
    Public Function GetClassByorderNameNotUse(ByVal dbStr As String, ByVal orderName As String) As ClassTangCiSet Implements InterfaceSqlCommon(Of ClassTangCiSet).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByorderNameNotUse(sqlConn, orderName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassByorderNameNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first row whose orderName column equals the given name after trimming.
    ''' </summary>
    Public Function GetClassByorderNameNotUse(ByVal sqlConn As SqlConnection, ByVal orderName As String) As ClassTangCiSet Implements InterfaceSqlCommon(Of ClassTangCiSet).GetClassByFlag
        Try
            ' The name is trimmed and each single quote is doubled so that it stays inside the
            ' string literal. For example, ab'c becomes 'ab''c'.
            Dim q As String = "select * from TangCiSet where orderName='" & Replace(Trim(orderName), "'", "''") & "'"
            Using reader As SqlDataReader = SqlGetReader(sqlConn, q, "GetClassByorderNameNotUse")
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassByorderNameNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection and returns the latest row by createDate, or Nothing when the table is
    ''' empty or the query fails.
    ''' </summary>
    Public Function GetLast(ByVal dbStr As String) As ClassTangCiSet
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetLast(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetLast")
        End Try
        Return Nothing
    End Function
    Public Function GetLast(ByVal sqlConn As SqlConnection) As ClassTangCiSet
        Try
            ' Takes the row with the latest createDate. Insert and Update both stamp createDate
            ' with the client's Now, while UpdateTangCiState leaves it unchanged. So this is the
            ' row most recently inserted or fully updated, as judged by the clocks of the clients
            ' that wrote it.
            Dim q As String = "select top 1 * from tangciset order by createdate desc"
            Using reader As SqlDataReader = SqlGetReader(sqlConn, q, "GetLast")
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetLast")
        End Try
        Return Nothing
    End Function
    '#################################################################
    '#################################################################
    'Class与数据库Table之间的转换函数部分
    '#################################################################
    '#################################################################


    '从reader中得到类对象

    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassTangCiSet Implements InterfaceSqlCommon(Of ClassTangCiSet).GetClassFromReader
        Try
            Dim t As New ClassTangCiSet
            With t
                .tcSN = r("tcSN")
                .vsn = r("vsn")
                .centersn = r("centersn")
                .createDate = r("createDate")
                .orderSn = r("orderSn")
                .tcName = Trim(r("tcName"))
                .tcState = CByte(r("tcState"))
                .isAlwaysEnable = r("isAlwaysEnable")
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same mapping with oprState added, a column only the staging table is read for here. A reader
    ''' over TangCiSet lacks that column, so every row would throw on it, be logged, and come back
    ''' as Nothing.
    ''' </summary>
    Public Function GetClassFromReaderTmp(ByVal r As SqlDataReader) As ClassTangCiSet
        Try
            Dim t As New ClassTangCiSet
            With t
                .oprState = CByte(r("oprState"))
                .tcSN = r("tcSN")
                .vsn = r("vsn")
                .centersn = r("centersn")
                .createDate = r("createDate")
                .orderSn = r("orderSn")
                .tcName = Trim(r("tcName"))
                .tcState = CByte(r("tcState"))
                .isAlwaysEnable = r("isAlwaysEnable")
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassFromReaderTmp")
        End Try
        Return Nothing
    End Function

    '#################################################################
    '#################################################################
    ' 数据库操作函数部分
    '#################################################################
    '#################################################################
    '取和本单位相关的一组值，前提是指定了centersn,的情况,用于中心服务器的数据库,
    '在中心机取数时使用,在客户端使用时，这种操作是在服务器上批量进行的。
    Public Function GetListByFlag(ByVal dbStr As String, ByVal centersn As Integer) As List(Of ClassTangCiSet) Implements InterfaceSqlCommon(Of ClassTangCiSet).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListInCurrentCentersn(sqlConn, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListInCurrentCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Filters on the row's own centersn column. Compare this with GetListRelatedByCentersn, which
    ''' selects by the center's vehicle grouping instead.
    ''' </summary>
    Public Function GetListInCurrentCentersn(ByVal sqlConn As SqlConnection, ByVal centersn As Integer) As List(Of ClassTangCiSet) Implements InterfaceSqlCommon(Of ClassTangCiSet).GetListByFlag
        Try
            Dim q As String = "select * from TangCiSet where centersn=" & centersn
            Dim classList As New List(Of ClassTangCiSet)
            Using reader As SqlDataReader = SqlGetReader(sqlConn, q, "GetListInCurrentCentersn")
                Dim classT As ClassTangCiSet
                While reader.Read
                    classT = GetClassFromReader(reader)
                    If Not classT Is Nothing Then
                        classList.Add(classT)
                    End If
                End While
            End Using
            Return classList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListInCurrentCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and lists the rows tied to a center through the _Grouping table.
    ''' </summary>
    Public Function GetListRelatedByCentersn(ByVal dbStr As String, ByVal centersn As Integer) As List(Of ClassTangCiSet)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListRelatedByCentersn(sqlConn, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListRelatedByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetListRelatedByCentersn(ByVal sqlConn As SqlConnection, ByVal centersn As Integer) As List(Of ClassTangCiSet)
        Try
            ' Selects the rows whose vsn matches a _Grouping.VehicleSN listed under the given
            ' CenterSN, whatever centersn the row itself stores. As an inner join, rows with no
            ' matching _Grouping entry are left out. A row also appears once for each matching
            ' _Grouping row, so a VehicleSN listed twice under one CenterSN gives duplicates.
            Dim q As String = "SELECT TangCiSet.* FROM " & _
                  " TangCiSet INNER JOIN" & _
                  " _Grouping ON TangCiSet.vsn = _Grouping.VehicleSN where _Grouping.CenterSN=" & centersn
            Dim classList As New List(Of ClassTangCiSet)
            Using reader As SqlDataReader = SqlGetReader(sqlConn, q, "GetListRelatedByCentersn")
                Dim classT As ClassTangCiSet
                While reader.Read
                    classT = GetClassFromReader(reader)
                    If Not classT Is Nothing Then
                        classList.Add(classT)
                    End If
                End While
            End Using
            Return classList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListRelatedByCentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As List(Of ClassTangCiSet) Implements InterfaceSqlCommon(Of ClassTangCiSet).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As String) As List(Of ClassTangCiSet) Implements InterfaceSqlCommon(Of ClassTangCiSet).GetListByFlag
        Try
            Dim q As String = "select * from TangCiSet"
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and inserts one row. It returns -1 if the connection cannot be opened or
    ''' the insert fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTangCiSet) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Builds the INSERT text from t's fields. tcState is converted with CByte, to match the byte
    ''' it is read back as. isAlwaysEnable is written inside quotes in its string form. tcName is
    ''' trimmed and has its single quotes doubled, as in the order-name lookup. A Nothing t throws
    ''' on the first field read and gives -1.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassTangCiSet) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).Insert
        Try
            With t
                ' createDate is always the client's Now, never t.createDate. It is written as a
                ' quoted string in invariant ISO 8601 form, which SQL Server reads the same under
                ' any client culture. tcSN is not in the column list, so the table has to supply
                ' it. The return value is the helper's result, not the new tcSN.
                Dim q As String = _
                "INSERT INTO TangCiSet " _
                    & "    (vsn, orderSn, createDate, centersn, tcState, isAlwaysEnable, tcName) " _
                    & " VALUES " _
                    & "    (" & .vsn & "," & .orderSn & ",'" & ToSqlDateText(Now) & "'," & .centersn & ", " & CByte(.tcState) & ", '" & .isAlwaysEnable & "','" & Replace(Trim(.tcName), "'", "''") & "')"
                Return SqlExecuteNonQuery(sqlConn, q)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection and rewrites one row in full.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassTangCiSet) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassTangCiSet) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).Update
        Try
            With t
                ' Overwrites every column except tcSN for the row whose tcSN equals t.tcSN.
                ' createDate is replaced with the client's Now, not t.createDate, so the original
                ' creation time is lost and the row becomes the latest one for GetLast. A tcSN
                ' that matches no row simply updates nothing. Use UpdateTangCiState to change only
                ' the state and keep createDate.
                Dim q As String = _
                "UPDATE    TangCiSet " _
                    & " SET vsn =" & .vsn & ", orderSn =" & .orderSn & ", createDate ='" & ToSqlDateText(Now) & "', centersn =" & .centersn & ", tcState=" & CByte(.tcState) & ", isAlwaysEnable='" & .isAlwaysEnable & "',tcName='" & Replace(Trim(.tcName), "'", "''") & "' where tcSN=" & .tcSN
                Return SqlExecuteNonQuery(sqlConn, q)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection and sets only the state of one row.
    ''' </summary>
    Public Function UpdateTangCiState(ByVal dbStr As String, ByVal tcState As EnumTransState, ByVal tcSn As Integer) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateTangCiState(sqlConn, tcState, tcSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ UpdateTangCiState")
        End Try
        Return -1
    End Function

    Public Function UpdateTangCiState(ByVal sqlConn As SqlConnection, ByVal tcState As EnumTransState, ByVal tcSn As Integer) As Integer
        Try
            ' Changes tcState alone. createDate and the other columns stay as they are, so this
            ' call does not move the row in GetLast's ordering. The EnumTransState value is stored
            ' as its byte value, matching the CByte conversion when it is read back.
            Dim q As String = _
            "UPDATE    TangCiSet " _
            & " SET  tcState=" & CByte(tcState) & " where tcSN=" & tcSn
            Return SqlExecuteNonQuery(sqlConn, q)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ UpdateTangCiState")
        End Try
        Return -1
    End Function

End Class
