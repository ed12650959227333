' Caches street addresses for coordinates snapped down to a 0.001-degree grid, all in one
' synchronized Hashtable shared by every method. InitDB fills the cache from the whole location
' table. Lookups check the cache first and fall back to a SQL range query or the GetAddr stored
' procedure, then cache the first row found under the snapped query point. Overloads that take a
' connection string open a connection and hand off to the overloads that take an open
' SqlConnection. Lookup failures return Nothing instead of throwing.
Imports System.Data.SqlClient
Public Class ClassAddrManager
    ''' <summary>
    ''' Keys are KeyValuePair values, which compare by content, so a lookup hits only when both
    ''' components equal a stored key; a missing key reads back as Nothing.
    ''' </summary>
    Dim addrHash As Hashtable = Hashtable.Synchronized(New Hashtable())
    ''' <summary>
    ''' 获取指定范围内的地址
    ''' </summary>
    ''' <param name="jd">精度（范围/1000）,eg 1表示精到小数点三位，大概方圆100米之内的地址</param>
    ''' <returns>地址</returns>
    Public Function GetAddrInRect(ByVal lng As Decimal, ByVal lat As Decimal, ByVal myConn As SqlConnection, Optional ByVal jd As Integer = 10) As ClassAddr
        Try
            ' Int floors, so 116.39876 becomes 116.398 and -0.0015 becomes -0.002.
            lng = Int(lng * 1000) / 1000
            lat = Int(lat * 1000) / 1000
            ' Scans offsets from 0 to jd thousandths on each axis but checks only the (+x,+y) and
            ' (-x,-y) quadrants. The first cached hit in this row-by-row order is returned, and it
            ' need not be the nearest. With jd=10 that is up to 121 steps.
            For index1 = 0 To jd
                Dim x As Decimal = index1 / 1000
                For index2 = 0 To jd
                    Dim y As Decimal = index2 / 1000
                    Dim key1 = New KeyValuePair(Of Decimal, Decimal)(lng + x, lat + y)
                    Dim addr As ClassAddr = addrHash(key1)
                    If Not addr Is Nothing Then
                        Return addr
                    End If
                    Dim key2 = New KeyValuePair(Of Decimal, Decimal)(lng - x, lat - y)
                    addr = addrHash(key2)
                    If Not addr Is Nothing Then
                        Return addr
                    End If
                Next
            Next

            ' The SQL box reaches jd thousandths on each side of the snapped point, e.g. jd=10
            ' around lng 116.398 gives 116.388 to 116.408.
            Dim x1 As Decimal = jd / 1000
            Dim lng1 As Decimal = lng - x1
            Dim lng2 As Decimal = lng + x1

            Dim lat1 As Decimal = lat - x1
            Dim lat2 As Decimal = lat + x1
            ' InvariantCulture keeps the decimal separator a period whatever the machine's locale.
            Dim sqlstr As String = "select * from location where lng>=" & lng1.ToString(System.Globalization.CultureInfo.InvariantCulture) & " and lng<=" & lng2.ToString(System.Globalization.CultureInfo.InvariantCulture) & " and lat>=" & lat1.ToString(System.Globalization.CultureInfo.InvariantCulture) & " and lat<=" & lat2.ToString(System.Globalization.CultureInfo.InvariantCulture)

            Using r As SqlDataReader = ModuleSql.SqlGetReader(myConn, sqlstr, "")
                If r Is Nothing Then
                    Return Nothing
                End If
                While r.Read()
                    Dim addr As ClassAddr = GetAddrFromReader(r)
                    If Not addr Is Nothing Then
                        ' The row is cached under the snapped query point, not its own
                        ' coordinates, so the next lookup here is answered by the first cache
                        ' probe.
                        Dim key = New KeyValuePair(Of Decimal, Decimal)(lng, lat)
                        If Not addrHash.ContainsKey(key) Then
                            addrHash(key) = addr
                        End If
                        Return addr
                    End If
                End While
            End Using

        Catch ex As Exception

        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 精度（范围/1000）,eg 1表示精到小数点三位，大概方圆100米之内的地址
    ''' </summary>
    Public Function GetAddrInRectFromHash(ByVal lng As Decimal, ByVal lat As Decimal, Optional ByVal jd As Integer = 10) As ClassAddr
        Try
            lng = Int(lng * 1000) / 1000
            lat = Int(lat * 1000) / 1000

            ' Cache-only variant that checks all four diagonal quadrants for each offset pair and
            ' never queries the database, so it finds only what InitDB or an earlier lookup
            ' stored.
            For index1 = 0 To jd
                Dim x As Decimal = index1 / 1000
                For index2 = 0 To jd
                    Dim y As Decimal = index2 / 1000
                    Dim key1 = New KeyValuePair(Of Decimal, Decimal)(lng + x, lat + y)
                    Dim addr As ClassAddr = addrHash(key1)
                    If Not addr Is Nothing Then
                        Return addr
                    End If
                    Dim key2 = New KeyValuePair(Of Decimal, Decimal)(lng - x, lat - y)
                    addr = addrHash(key2)
                    If Not addr Is Nothing Then
                        Return addr
                    End If
                    Dim key3 = New KeyValuePair(Of Decimal, Decimal)(lng + x, lat - y)
                    addr = addrHash(key3)
                    If Not addr Is Nothing Then
                        Return addr
                    End If
                    Dim key4 = New KeyValuePair(Of Decimal, Decimal)(lng - x, lat + y)
                    addr = addrHash(key4)
                    If Not addr Is Nothing Then
                        Return addr
                    End If
                Next
            Next
        Catch ex As Exception

        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 获取指定范围内的地址
    ''' </summary>
    ''' <param name="jd">精度（范围/1000）,eg 1表示精到小数点三位，大概方圆100米之内的地址</param>
    ''' <returns>地址或空</returns>
    Public Function GetAddrInRect(ByVal lng As Double, ByVal lat As Double, ByVal db As String, Optional ByVal jd As Integer = 1) As ClassAddr
        Try
            lng = Int(lng * 1000) / 1000
            lat = Int(lat * 1000) / 1000
            Using myConn As New SqlConnection(db)
                myConn.Open()
                ' Resolves to the SqlConnection overload, converting the Double coordinates to
                ' Decimal. The Using block closes the connection after the result returns, and a
                ' failure to open yields Nothing. This overload's default jd of 1 means a box of
                ' ±0.001.
                Return GetAddrInRect(lng, lat, myConn, jd)
            End Using
        Catch ex As Exception

        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' 获取指定经纬度的地址
    ''' </summary>
    Public Function GetAddr(ByVal lng As Double, ByVal lat As Double, ByVal myConn As SqlConnection) As ClassAddr
        Try
            lng = Int(lng * 1000) / 1000
            lat = Int(lat * 1000) / 1000
            Dim key = New KeyValuePair(Of Double, Double)(lng, lat)
            Dim addr As ClassAddr = addrHash(key)
            If Not addr Is Nothing Then
                Return addr
            End If
            ' On a cache miss the stored procedure receives the snapped coordinates; the first row
            ' it returns is cached and returned, and an empty result gives Nothing.
            Using comm As New SqlCommand("GetAddr", myConn)
                With comm
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@lng", lng)
                    .Parameters.AddWithValue("@lat", lat)
                    Using r As SqlDataReader = .ExecuteReader()
                        While r.Read()
                            addr = GetAddrFromReader(r)
                            If Not addr Is Nothing Then
                                If Not addrHash.ContainsKey(key) Then
                                    addrHash(key) = addr
                                End If
                                Return addr
                            End If
                        End While

                    End Using

                End With
            End Using
        Catch ex As Exception

        End Try

        Return Nothing
    End Function

    

    Public Function GetAddr(ByVal lng As Double, ByVal lat As Double, ByVal db As String) As ClassAddr
        Try
            lng = Int(lng * 1000) / 1000
            lat = Int(lat * 1000) / 1000
            Using myConn As New SqlConnection(db)
                myConn.Open()
                ' Delegates to the connection overload, which checks the cache before querying.
                Return GetAddr(lng, lat, myConn)
            End Using
        Catch ex As Exception

        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 从sqldatareader构建地址
    ''' </summary>
    Public Function GetAddrFromReader(ByVal r As SqlDataReader) As ClassAddr
        ' Expects the reader's current row to carry addr, lng, lat and createdate columns; a
        ' missing column or an incompatible value throws to the caller.
        Dim addr As ClassAddr = New ClassAddr()
        With addr

            .Addr = r("addr")
            .X = r("lng")
            .Y = r("lat")
            .STime = isDateDbNull(r, "createdate")

        End With
        Return addr
    End Function

    Public Sub InitDB(ByVal dbStr As String)
        Try

            Using myConn As New SqlConnection(dbStr)
                myConn.Open()
                ' Preloads the entire location table so GetAddrInRectFromHash can answer without a
                ' database.
                Dim sqlstr As String = "select * from location "

                Using r As SqlDataReader = ModuleSql.SqlGetReader(myConn, sqlstr, "")
                    While r.Read()
                        Dim addr As ClassAddr = GetAddrFromReader(r)
                        If Not addr Is Nothing Then
                            Dim lng = Int(addr.X * 1000) / 1000
                            Dim lat = Int(addr.Y * 1000) / 1000
                            Dim key = New KeyValuePair(Of Decimal, Decimal)(lng, lat)
                            ' Rows in the same 0.001-degree cell share a key; the first one read
                            ' stays and later ones are skipped.
                            If Not addrHash.ContainsKey(key) Then
                                addrHash.Add(key, addr)
                            End If

                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            ' Unlike the lookups, a load failure is logged, and entries added before the failure
            ' stay in the cache.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitDB")
        End Try
    End Sub

End Class
