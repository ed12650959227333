' Builds an in-memory province, city and region tree from the ZipCode table, then finds a
' postal-code record or shortens a free-text address by looking for those names inside it.
' InitFromDB must run first: it clears provinceList, loads every row through GetListFromDB and
' GetClassFromReader, groups the rows by province and then by city, and turns each row into one
' region. GetServerZipCode and the CompactAddr methods walk the tree in list order and stop at the
' first name found in the address, so an earlier entry wins over a later one that also matches.
' GetZipCodeByRegion does not use the tree; it queries the database directly. The database methods
' log exceptions and return Nothing instead of throwing.
Imports System.Data.SqlClient

Public Class ClassZipCodeManager

    ''' <summary>
    ''' 列表保存全国邮编
    ''' </summary>
    Dim provinceList As New List(Of ClassProvince)

    ''' <summary>
    ''' Opens its own connection and hands it to the overload below; the Using block closes it once
    ''' that call returns. A failed open is logged and gives Nothing, so callers must test for
    ''' Nothing as well as for an empty list.
    ''' </summary>
    Public Function GetZipCodeByRegion(ByVal dbStr As String, ByVal zipType As EnumZipType, ByVal provinceName As String, ByVal cityName As String, ByVal regionName As String) As List(Of ClassZipCode)
        Try
            Using sqlConn As New System.Data.SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetZipCodeByRegion(sqlConn, zipType, provinceName, cityName, regionName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZipCodeByRegion")
        End Try
        Return Nothing
    End Function

    Public Function GetZipCodeByRegion(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal zipType As EnumZipType, ByVal provinceName As String, ByVal cityName As String, ByVal regionName As String) As List(Of ClassZipCode)
        Try
            ' The default text matches the 省 case, so any other enum value also yields the
            ' province list. Each query keeps only the row with the smallest sn in each group,
            ' giving one representative row per distinct name: two rows for one city with sn 5 and
            ' 9 return only sn 5.
            Dim sqltext As String = "select * from zipcode where sn in(select min(sn) from zipcode group by provincename)"
            Select Case zipType
                Case EnumZipType.省
                    sqltext = "select * from zipcode where sn in(select min(sn) from zipcode group by provincename)"
                Case EnumZipType.市
                    ' Single quotes in the names are doubled so that a name containing an
                    ' apostrophe stays inside the SQL string literal.
                    sqltext = "select * from zipcode where sn in(select min(sn) from zipcode where provincename='" & Replace(provinceName, "'", "''") & "' group by cityname)"
                Case EnumZipType.县
                    sqltext = "select * from zipcode where sn in(select min(sn) from zipcode where provincename='" & Replace(provinceName, "'", "''") & "' and cityname='" & Replace(cityName, "'", "''") & "' group by regionname)"
            End Select
            Dim zcList As New List(Of ClassZipCode)
            Using sqlReader As SqlDataReader = SqlGetReader(sqlConn, sqltext, "GetZipCodeByRegion")
                While sqlReader.Read
                    Dim zc As ClassZipCode = GetClassFromReader(sqlReader)
                    ' GetClassFromReader returns Nothing for a row it cannot convert, and such
                    ' rows are left out of the result.
                    If zc IsNot Nothing Then
                        zcList.Add(zc)
                    End If
                End While
            End Using
            Return zcList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZipCodeByRegion")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取邮编
    ''' </summary>
    ''' <remarks>
    ''' 遍历所有邮编字典
    ''' </remarks>
    Public Function GetServerZipCode(ByVal recAddr As String) As ClassZipCode
        ' 遍历省，若发现省，则进入市
        For Each p As ClassProvince In provinceList
            ' Once a province name is found, the search commits to that province and returns its
            ' result even when it is Nothing. Example: an address that contains a province name
            ' and a region name but no city name returns Nothing, and the later passes are never
            ' tried.
            If recAddr.IndexOf(p.ProvinceName) <> -1 Then
                Return p.GetCityByRecAddr(recAddr)
            End If
        Next
        ' 遍历市
        For Each p As ClassProvince In provinceList
            Dim zc As ClassZipCode = p.GetCityByRecAddr(recAddr)
            If zc IsNot Nothing Then
                Return zc
            End If
        Next

        ' 遍历县/区
        For Each p As ClassProvince In provinceList
            For Each c As ClassCity In p.CityList
                Dim zc As ClassZipCode = c.GetZipCodeByRecAddr(recAddr)
                If zc IsNot Nothing Then
                    Return zc
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 简化地址
    ''' </summary>
    ''' <remarks>
    ''' 仅去掉省
    ''' </remarks>
    Public Function CompactAddr(ByVal recAddr As String) As String
        ' Removes every occurrence of the first matching province name, then of the first matching
        ' city name; region names stay. If no province name is present, the address comes back
        ' unchanged even when it contains a city name. Example: "A省B市C区" becomes "C区".
        For Each p As ClassProvince In provinceList
            If recAddr.IndexOf(p.ProvinceName) <> -1 Then
                recAddr = recAddr.Replace(p.ProvinceName, "")
                Return p.CompactAddr(recAddr)
            End If
        Next
        Return recAddr
    End Function


    ''' <summary>
    ''' Same as CompactAddr, but ClassCity.CompactAddrAll also removes the first matching region
    ''' name, so "A省B市C区路" becomes "路".
    ''' </summary>
    Public Function CompactAddrXian(ByVal recAddr As String) As String
        For Each p As ClassProvince In provinceList
            If recAddr.IndexOf(p.ProvinceName) <> -1 Then
                recAddr = recAddr.Replace(p.ProvinceName, "")
                Return p.CompactAddrAll(recAddr)
            End If
        Next
        Return recAddr
    End Function
    ''' <summary>
    ''' 初始化为全国邮编
    ''' </summary>
    Public Sub InitFromDB(ByVal dbStr As String)
        Try
            Dim tstart As DateTime = Now
            ' The list is cleared before loading, so if the load fails the tree stays empty and
            ' every lookup returns Nothing or the address unchanged.
            provinceList.Clear()
            Dim zcList As List(Of ClassZipCode) = GetListFromDB(dbStr)
            If zcList IsNot Nothing Then
                ' One ClassProvince is built per distinct province name. Each filter rescans the
                ' whole row list, so the work grows with provinces times rows.
                For Each pstr As String In From zc In zcList Select zc.provinceName Distinct
                    Dim p As New ClassProvince()
                    Dim pstr2 As String = pstr
                    Dim zcList2 As List(Of ClassZipCode) = (From zc In zcList Where zc.provinceName = pstr2).ToList()
                    p.GetProvince(zcList2, pstr)
                    provinceList.Add(p)
                Next
                ' The count logged is the number of rows loaded, not the number of provinces.
                My.Application.Log.WriteEntry("zcList count:" & zcList.Count)
            Else
                My.Application.Log.WriteEntry("zcList is nothing")
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZipCodeManager_InitFromDB")
        End Try

    End Sub

    Public Function GetListFromDB(ByVal dbStr As String) As List(Of ClassZipCode)
        Try
            Using sqlConn As New System.Data.SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListFromDB(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListFromDB")
        End Try
        Return Nothing
    End Function

    Public Function GetListFromDB(ByVal sqlConn As System.Data.SqlClient.SqlConnection) As List(Of ClassZipCode)
        Try
            ' No ORDER BY is given, so list order, and with it match priority, follows whatever
            ' order the server returns.
            Dim sqlText As String = "select * from ZipCode"
            Using sqlReader As SqlDataReader = SqlGetReader(sqlConn, sqlText, "GetListFromDB")
                Dim zcList As New List(Of ClassZipCode)
                While sqlReader.Read
                    Dim zc As ClassZipCode = GetClassFromReader(sqlReader)
                    If zc IsNot Nothing Then
                        zcList.Add(zc)
                    End If
                End While
                Return zcList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListFromDB")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' CStr throws on a DBNull column, and CInt throws on a non-numeric sn. A missing column throws
    ''' too. Any of these is swallowed and gives Nothing, so the row is quietly dropped by both
    ''' loaders.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassZipCode
        Try
            Dim zc As New ClassZipCode
            With zc
                .cityCode = Trim(CStr(r.Item("cityCode")))
                .cityName = Trim(CStr(r.Item("cityName")))
                .memo = Trim(CStr(r.Item("memo")))
                .provinceCode = Trim(CStr(r.Item("provinceCode")))
                .provinceName = Trim(CStr(r.Item("provinceName")))
                .regionName = Trim(CStr(r.Item("regionName")))
                .sn = CInt(r.Item("sn"))
                .zip = Trim(CStr(r.Item("zip")))
            End With
            Return zc
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' One province node: its name plus the cities built from that province's rows in GetProvince.
    ''' </summary>
    Private Class ClassProvince
        Sub New()
        End Sub


        ''' <summary>
        ''' Commits to the first city whose name occurs in the address. If none of that city's
        ''' regions match, the result is Nothing, without trying other cities.
        ''' </summary>
        Public Function GetCityByRecAddr(ByVal recAddr As String) As ClassZipCode
            For Each c As ClassCity In CityList
                If recAddr.IndexOf(c.cityName) <> -1 Then
                    Return c.GetZipCodeByRecAddr(recAddr)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Removes only the first matching city name; the province name was already removed by the
        ''' caller.
        ''' </summary>
        Public Function CompactAddr(ByVal recAddr As String) As String
            For Each c As ClassCity In CityList
                If recAddr.IndexOf(c.cityName) <> -1 Then
                    Return recAddr.Replace(c.cityName, "")
                End If
            Next
            Return recAddr
        End Function

        Public Function CompactAddrAll(ByVal recAddr As String) As String
            For Each c As ClassCity In CityList
                If recAddr.IndexOf(c.cityName) <> -1 Then
                    recAddr = recAddr.Replace(c.cityName, "")
                    Return c.CompactAddrAll(recAddr)
                End If
            Next
            Return recAddr
        End Function

        ''' <summary>
        ''' zcList是该省所有zipCode Class的集合
        ''' </summary>
        Public Sub GetProvince(ByVal zcList As List(Of ClassZipCode), ByVal pn As String)
            ' Groups this province's rows by city name, and each group becomes one ClassCity.
            ' CityList is replaced only after every city is built.
            Dim clist As New List(Of ClassCity)
            For Each cityStr As String In From zc In zcList Select zc.cityName Distinct
                Dim cn As String = cityStr
                Dim zcList2 As List(Of ClassZipCode) = (From zc In zcList Select zc Where zc.cityName = cn).ToList()
                Dim c As New ClassCity()
                c.GetCity(zcList2, cityStr)
                clist.Add(c)
            Next
            With Me
                .ProvinceName = pn
                .CityList = clist
            End With
        End Sub

        Public Property CityList() As List(Of ClassCity)
            Get
                Return cityListValue
            End Get
            Set(ByVal Value As List(Of ClassCity))
                cityListValue = Value
            End Set
        End Property
        Private cityListValue As New List(Of ClassCity)
        Public Property ProvinceName() As String
            Get
                Return provinceNameValue
            End Get
            Set(ByVal Value As String)
                provinceNameValue = Value
            End Set
        End Property
        Private provinceNameValue As String
    End Class

    ''' <summary>
    ''' One city node, holding one ClassRegion per database row of that city.
    ''' </summary>
    Private Class ClassCity
        Sub New()
        End Sub


        Public Function CompactAddr(ByVal recAddr As String) As String
            For Each cn As ClassRegion In regionList
                If recAddr.IndexOf(cn.RegionName) <> -1 Then
                    Return recAddr.Replace(cn.RegionName, "")
                End If
            Next
            Return recAddr
        End Function

        ''' <summary>
        ''' Removes every occurrence of the first region name found and stops there; other region
        ''' names are left.
        ''' </summary>
        Public Function CompactAddrAll(ByVal recAddr As String) As String
            For Each cn As ClassRegion In regionList
                If recAddr.IndexOf(cn.RegionName) <> -1 Then
                    recAddr = recAddr.Replace(cn.RegionName, "")
                    Return recAddr
                End If
            Next
            Return recAddr
        End Function

        ''' <summary>
        ''' Returns the record of the first region whose name occurs in the address, in row order,
        ''' or Nothing when none occurs.
        ''' </summary>
        Public Function GetZipCodeByRecAddr(ByVal recAddr As String) As ClassZipCode
            For Each r As ClassRegion In regionList
                If recAddr.IndexOf(r.RegionName) <> -1 Then
                    Return r.Region
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' 初始化市函数
        ''' </summary>
        Public Sub GetCity(ByVal cityList As List(Of ClassZipCode), ByVal cn As String)
            ' Rows are not de-duplicated, so two rows with the same region name become two
            ' entries, and only the first is ever matched.
            Dim rlist As New List(Of ClassRegion)
            For Each zc1 As ClassZipCode In cityList
                Dim r As New ClassRegion(zc1)
                rlist.Add(r)
            Next
            cityName = cn
            regionList = rlist
        End Sub

        Public Property regionList() As List(Of ClassRegion)
            Get
                Return regionListValue
            End Get
            Set(ByVal Value As List(Of ClassRegion))
                regionListValue = Value
            End Set
        End Property
        Private regionListValue As New List(Of ClassRegion)
        Public Property cityName() As String
            Get
                Return cityNameValue
            End Get
            Set(ByVal Value As String)
                cityNameValue = Value
            End Set
        End Property
        Private cityNameValue As String
    End Class

    ''' <summary>
    ''' Wraps one postal-code row. RegionName is copied at construction, so later replacing Region
    ''' does not change the name used for matching.
    ''' </summary>
    Private Class ClassRegion
        Sub New(ByVal zc As ClassZipCode)
            Me.Region = zc
            Me.RegionName = zc.regionName
        End Sub

        Public Property Region() As ClassZipCode
            Get
                Return regionValue
            End Get
            Set(ByVal Value As ClassZipCode)
                regionValue = Value
            End Set
        End Property
        Private regionValue As New ClassZipCode
        Public Property RegionName() As String
            Get
                Return regionNameValue
            End Get
            Set(ByVal Value As String)
                regionNameValue = Value
            End Set
        End Property
        Private regionNameValue As String
    End Class
End Class
