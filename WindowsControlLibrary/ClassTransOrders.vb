''' <summary>
''' Reads and inserts transport order rows in the transOrders table and maps them to
''' ClassTransOrders objects. Each implemented operation comes in two forms. One takes a connection
''' string, opens its own connection, delegates to the other form and closes the connection on exit.
''' The other runs on a caller-supplied open connection, so several calls can share it. Rows are
''' mapped by GetClassFromReader, and the query and insert methods log errors at Critical level and
''' return Nothing or -1 instead of throwing.
''' </summary>
Public Class ClassTransOrdersManager
    Implements InterfaceSqlCommon(Of WindowsControlLibrary.ClassTransOrders)

    Public Function Delete(ByVal dbStr As String, ByVal t As WindowsControlLibrary.ClassTransOrders) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).Delete

    End Function

    Public Function Delete(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As WindowsControlLibrary.ClassTransOrders) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).Delete

    End Function

    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).DeleteByFlag

    End Function

    Public Function DeleteByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).DeleteByFlag

    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassTransOrders Implements InterfaceSqlCommon(Of ClassTransOrders).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' The Using block disposes the connection whether the inner call returns or throws. An Open
    ''' failure, such as a bad connection string, is logged here and yields Nothing, the same result
    ''' as a missing order.
    ''' </summary>
    Public Function GetClassByOrderNo(ByVal dbStr As String, ByVal orderNo As String) As ClassTransOrders
        Try
            Using sqlConn As New System.Data.SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByOrderNo(sqlConn, orderNo)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByOrderNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Interface calls to GetClassByFlag with a string argument land here and are treated as an
    ''' order-number lookup.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal dbStr As String, ByVal orderNo As String) As ClassTransOrders Implements InterfaceSqlCommon(Of ClassTransOrders).GetClassByFlag
        Return GetClassByOrderNo(dbStr, orderNo)
    End Function

    Public Function GetClassByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As Integer) As ClassTransOrders Implements InterfaceSqlCommon(Of ClassTransOrders).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByOrderNo(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal orderNo As String) As ClassTransOrders
        Try
            ' The order number is trimmed and each single quote doubled before it goes into the
            ' literal, so " AB'7 " becomes 'AB''7'. If several rows share the number, only the
            ' first row read is returned. Nothing means no row, a failed query, or a row
            ' GetClassFromReader could not map.
            Dim sqlstr As String = "select * from transOrders where orderNo='" & Replace(Trim(orderNo), "'", "''") & "'"
            Using r = SqlGetReader(sqlConn, sqlstr, "GetClassByOrderNo")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByOrderNo")
        End Try
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal orderNo As String) As ClassTransOrders Implements InterfaceSqlCommon(Of ClassTransOrders).GetClassByFlag
        Return GetClassByOrderNo(sqlConn, orderNo)
    End Function
    ''' <summary>
    ''' Columns are read by name and converted implicitly to each property's type. A missing column,
    ''' or a DBNull in a text or date column, throws, is logged, and gives Nothing rather than a
    ''' partly filled object.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As System.Data.SqlClient.SqlDataReader) As WindowsControlLibrary.ClassTransOrders Implements InterfaceSqlCommon(Of ClassTransOrders).GetClassFromReader
        Try
            Dim o As New ClassTransOrders
            With o
                .createDate = r.Item("createDate")
                .departAddr = r.Item("departAddr")
                .destAddr = r.Item("destAddr")
                .orderNo = r.Item("orderNo")
                .sn = r.Item("sn")
                .vehicleNo = r.Item("vehicleNo")
            End With
            Return o
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTransOrdersManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByVsn(ByVal dbStr As String, ByVal vsn As Integer) As List(Of WindowsControlLibrary.ClassTransOrders)
        Try
            Using sqlConn As New System.Data.SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByVsn(sqlConn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByVsn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Interface calls to GetListByFlag with an integer argument are treated as a vehicle-serial
    ''' lookup.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(ByVal dbStr As String, ByVal vsn As Integer) As List(Of ClassTransOrders) Implements InterfaceSqlCommon(Of ClassTransOrders).GetListByFlag
        Return GetListByVsn(dbStr, vsn)
    End Function

    Public Function GetListByVsn(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal vsn As Integer) As List(Of WindowsControlLibrary.ClassTransOrders)
        Try
            ' Orders are matched to vehicles through the vehicle number text, and only orders
            ' whose vehicle has the given VehicleSN are returned. Because vsn is an Integer, it is
            ' concatenated without quotes. An order with no matching Vehicle row is dropped by the
            ' inner join.
            Dim sqlstr As String = "SELECT     transOrders.*  FROM         transOrders INNER JOIN" & _
                    "  Vehicle ON transOrders.vehicleNo = Vehicle.VehicleNO  where Vehicle.VehicleSN=" & vsn
            Dim lst = New List(Of ClassTransOrders)
            Using r = SqlGetReader(sqlConn, sqlstr, "")
                While r.Read
                    Dim o = GetClassFromReader(r)
                    If o IsNot Nothing Then
                        lst.Add(o)
                    End If
                End While
            End Using
            ' An empty list means the query ran and matched nothing, while Nothing means it
            ' failed. Rows that fail mapping are skipped rather than ending the loop.
            Return lst
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByVsn")
        End Try
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetListByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal vsn As Integer) As List(Of ClassTransOrders) Implements InterfaceSqlCommon(Of ClassTransOrders).GetListByFlag
        Return GetListByVsn(sqlConn, vsn)
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of WindowsControlLibrary.ClassTransOrders) Implements InterfaceSqlCommon(Of ClassTransOrders).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As String) As List(Of WindowsControlLibrary.ClassTransOrders) Implements InterfaceSqlCommon(Of ClassTransOrders).GetListByFlag

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns -1 when opening the connection fails, the same value the connection-taking overload
    ''' returns on its own errors.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As WindowsControlLibrary.ClassTransOrders) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).Insert
        Try
            Using sqlConn As New System.Data.SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTransOrdersManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As WindowsControlLibrary.ClassTransOrders) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).Insert
        Try

            With t
                Dim sqlstr As String

                ' Only the four text columns and createDate are written. t.sn is not sent, and
                ' t.createDate is ignored because the current time is used instead. Each text
                ' value is trimmed and has its single quotes doubled, and VB's Trim turns a
                ' Nothing value into an empty string.
                sqlstr = "INSERT INTO transOrders  (vehicleNo, departAddr, destAddr, orderNo, createDate)  " & _
                     " VALUES     ('" & Replace(Trim(.vehicleNo), "'", "''") & "','" & Replace(Trim(.departAddr), "'", "''") & "','" & Replace(Trim(.destAddr), "'", "''") & "','" & Replace(Trim(.orderNo), "'", "''") & "','" & ToSqlDateText(Now) & "')"
                ' The result of SqlExecuteNonQuery is passed straight back. This method adds its
                ' own -1 only when building or running the statement throws.
                Return SqlExecuteNonQuery(sqlConn, sqlstr)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTransOrdersManager_ Insert")

        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As WindowsControlLibrary.ClassTransOrders) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).Update

    End Function

    Public Function Update(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As WindowsControlLibrary.ClassTransOrders) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).Update

    End Function

End Class

''' <summary>
''' Plain data holder for one transport order row. sn is filled when reading from the database and
''' is not written by Insert.
''' </summary>
Public Class ClassTransOrders
    Private snValue As Integer
    Private vehicleNoValue As String
    Private departAddrValue As String
    Private destAddrValue As String
    Private orderNoValue As String
    Private createDateValue As DateTime

    ''' <summary>
    ''' Text fields start as empty strings rather than Nothing, and createDate starts at
    ''' construction time, so an object inserted without changes sends empty strings. sn stays at 0.
    ''' </summary>
    Public Sub New()
        With Me

            .createDate = Now
            .departAddr = ""
            .destAddr = ""
            .orderNo = ""
            .vehicleNo = ""
        End With
    End Sub

    Public Property sn() As Integer
        Get
            Return Me.snValue
        End Get
        Set(ByVal value As Integer)
            Me.snValue = value
        End Set
    End Property

    Public Property vehicleNo() As String
        Get
            Return Me.vehicleNoValue
        End Get
        Set(ByVal value As String)
            Me.vehicleNoValue = value
        End Set
    End Property

    Public Property departAddr() As String
        Get
            Return Me.departAddrValue
        End Get
        Set(ByVal value As String)
            Me.departAddrValue = value
        End Set
    End Property

    Public Property destAddr() As String
        Get
            Return Me.destAddrValue
        End Get
        Set(ByVal value As String)
            Me.destAddrValue = value
        End Set
    End Property

    Public Property orderNo() As String
        Get
            Return Me.orderNoValue
        End Get
        Set(ByVal value As String)
            Me.orderNoValue = value
        End Set
    End Property

    Public Property createDate() As DateTime
        Get
            Return Me.createDateValue
        End Get
        Set(ByVal value As DateTime)
            Me.createDateValue = value
        End Set
    End Property
End Class
