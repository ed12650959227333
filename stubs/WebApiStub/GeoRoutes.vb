' Geocoder stand-ins: Mapabc, GaoDe (Amap), Sogou, QQ, Google and cell-ID. None looks anything up: each address
' or position is made from the coordinates, names or cell numbers in the request.
Imports System.Xml.Linq
Imports Newtonsoft.Json.Linq

Public Module GeoRoutes
    Public Sub RegisterRoutes(routes As RouteTable)
        routes.Add("/rgeocode/simple", AddressOf MapAbc)
        routes.Add("/v3/geocode/regeo", AddressOf GaoDe)
        routes.Add("/engine/api/regeocoder/json", AddressOf Sogou)
        routes.Add("/ws/geocoder/v1/", AddressOf QQ)
        routes.Add("/ws/geocoder/v1", AddressOf QQ)
        routes.Add("/maps/api/geocode/xml", AddressOf Google)
        routes.Add("/cellid.php", AddressOf CellId)
    End Sub

    ''' <summary>"a,b" as two invariant numbers; False when it is not that.</summary>
    Private Function Pair(s As String, ByRef a As Double, ByRef b As Double) As Boolean
        Dim p = s.Split(","c)
        Return p.Length = 2 AndAlso Double.TryParse(p(0), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, a) _
               AndAlso Double.TryParse(p(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, b)
    End Function

    ''' <summary>Made-up place names for a coordinate (province, city, district, road, poi).</summary>
    Private Function Names(lng As Double, lat As Double) As String()
        Dim k = Inv(Math.Round(lng, 4)) & "," & Inv(Math.Round(lat, 4))
        Return {"省" & CInt(Math.Floor(lng / 10)), "市" & CInt(Math.Floor(lng)), "区" & (Hash(k) Mod 20UI),
                "路" & CInt(Math.Floor(lat * 10)), "点" & (Hash(k & "poi") Mod 1000UI)}
    End Function

    ''' <summary>Mapabc: region=lng,lat; reply is the JSON wrapped in "(...)".</summary>
    Private Function MapAbc(req As StubRequest) As StubReply
        Dim lng, lat As Double
        Dim o As New JObject(New JProperty("version", "2.0"), New JProperty("type", "rgeocode"), New JProperty("server", "WebApiStub"), New JProperty("time", 0.01))
        If req.Q("key").Length = 0 OrElse Not Pair(req.Q("region"), lng, lat) Then
            o.Add("status", "E1") : o.Add("count", 0) : o.Add("list", New JArray)
        Else
            Dim n = Names(lng, lat)
            Dim dist = Math.Round(Between(req.Q("region"), 10, 500), 1)
            o.Add("status", "E0") : o.Add("count", 1)
            o.Add("list", New JArray(New JObject(
                New JProperty("type", "list"),
                New JProperty("province", New JObject(New JProperty("name", n(0)), New JProperty("code", "3300"), New JProperty("ename", ""))),
                New JProperty("city", New JObject(New JProperty("name", n(1)), New JProperty("code", "3301"), New JProperty("ename", ""), New JProperty("tel", "0571"), New JProperty("citycode", "0571"))),
                New JProperty("district", New JObject(New JProperty("name", n(2)), New JProperty("code", "330106"), New JProperty("ename", ""))),
                New JProperty("roadlist", New JArray(New JObject(New JProperty("name", n(3)), New JProperty("x", lng), New JProperty("y", lat), New JProperty("distance", dist), New JProperty("direction", "North"), New JProperty("width", 20), New JProperty("level", 1), New JProperty("id", "r1"), New JProperty("ename", "")))),
                New JProperty("poilist", New JArray(New JObject(New JProperty("name", n(4)), New JProperty("direction", "东"), New JProperty("distance", dist), New JProperty("x", lng), New JProperty("y", lat), New JProperty("address", n(3)), New JProperty("type", ""), New JProperty("tel", ""), New JProperty("pguid", Hash(n(4)).ToString("x8")), New JProperty("typecode", "")))),
                New JProperty("crosslist", New JArray))))
        End If
        Return StubReply.Text("(" & o.ToString(Newtonsoft.Json.Formatting.None) & ")", "text/javascript; charset=utf-8")
    End Function

    ''' <summary>GaoDe: location=lng,lat; the address and the nearest road made from it.</summary>
    Private Function GaoDe(req As StubRequest) As StubReply
        Dim lng, lat As Double
        ' Any non-empty key passes in this stub, whereas AMap checks the key; these replies also
        ' carry no infocode field.
        If req.Q("key").Length = 0 Then Return StubReply.JsonOf(New With {.status = "0", .info = "INVALID_USER_KEY"})
        If Not Pair(req.Q("location"), lng, lat) Then Return StubReply.JsonOf(New With {.status = "0", .info = "INVALID_PARAMS"})
        Dim n = Names(lng, lat)
        Dim road As New JObject(New JProperty("name", n(3)), New JProperty("direction", "东"),
                                New JProperty("distance", Inv(Math.Round(Between(req.Q("location"), 10, 500), 1))))
        Dim regeocode As New JObject(New JProperty("formatted_address", n(0) & n(1) & n(2) & n(3) & n(4)), New JProperty("roads", New JArray(road)))
        Return StubReply.Json(New JObject(New JProperty("status", "1"), New JProperty("info", "OK"), New JProperty("regeocode", regeocode)).ToString())
    End Function

    ''' <summary>Sogou: points=lng,lat; the reply is GBK-encoded as the client reads it.</summary>
    Private Function Sogou(req As StubRequest) As StubReply
        Dim lng, lat As Double
        Dim o As JObject
        If Not Pair(req.Q("points"), lng, lat) Then
            o = New JObject(New JProperty("status", "error"), New JProperty("response", New JObject(New JProperty("data", New JArray))))
        Else
            Dim n = Names(lng, lat)
            o = New JObject(New JProperty("status", "ok"), New JProperty("response", New JObject(New JProperty("data", New JArray(New JObject(
                New JProperty("province", n(0)), New JProperty("city", n(1)), New JProperty("district", n(2)),
                New JProperty("address", n(3) & n(4)), New JProperty("pois", New JArray)))))))
        End If
        Return StubReply.Text(o.ToString(), "application/json; charset=GBK", Encoding.GetEncoding("GBK"))
    End Function

    ''' <summary>QQ: location=lat,lng; a town, a village and one poi made from the coordinates.</summary>
    Private Function QQ(req As StubRequest) As StubReply
        Dim lng, lat As Double
        ' Any non-empty key passes here, whereas Tencent's service checks the key.
        If req.Q("key").Length = 0 Then Return StubReply.JsonOf(New With {.status = 311, .message = "key格式错误"})
        If Not Pair(req.Q("location"), lat, lng) Then Return StubReply.JsonOf(New With {.status = 310, .message = "请求参数信息有误"})
        Dim n = Names(lng, lat)
        Dim loc = New JObject(New JProperty("lat", lat), New JProperty("lng", lng))
        Dim d = Math.Round(Between(req.Q("location"), 100, 3000))
        Dim tv = Function(title As String, dist As Double) New JObject(New JProperty("title", title), New JProperty("_distance", dist), New JProperty("_dir_desc", "内"), New JProperty("location", loc.DeepClone()))
        Dim basic = Function() New JObject(New JProperty("nation", "中国"), New JProperty("province", n(0)), New JProperty("city", n(1)), New JProperty("district", n(2)))
        Dim comp = basic() : comp.Add("street", n(3)) : comp.Add("street_number", n(3) & (Hash(req.Q("location")) Mod 100UI) & "号")
        Dim ad = basic() : ad.Add("name", "中国," & n(0) & "," & n(1) & "," & n(2)) : ad.Add("adcode", "330106") : ad.Add("location", loc.DeepClone())
        Dim result As New JObject(
            New JProperty("location", loc),
            New JProperty("address", n(0) & n(1) & n(2) & n(3)),
            New JProperty("formatted_addresses", New JObject(New JProperty("recommend", n(2) & n(4)), New JProperty("rough", n(2)))),
            New JProperty("address_component", comp),
            New JProperty("ad_info", ad),
            New JProperty("address_reference", New JObject(New JProperty("town", tv("镇" & n(2), d)), New JProperty("village", tv("村" & n(4), d / 2)))),
            New JProperty("pois", New JArray(New JObject(New JProperty("id", Hash(n(4)).ToString), New JProperty("title", n(4)), New JProperty("address", n(3)),
                                                         New JProperty("category", "地名"), New JProperty("location", loc.DeepClone()), New JProperty("_distance", d / 4)))))
        Return StubReply.Json(New JObject(New JProperty("status", 0), New JProperty("message", "query ok"), New JProperty("result", result)).ToString())
    End Function

    ''' <summary>Google: latlng=lat,lng gives two addresses there; address=name gives one point made from the name.</summary>
    Private Function Google(req As StubRequest) As StubReply
        Dim doc As New XElement("GeocodeResponse")
        Dim results As New List(Of XElement)
        Dim lat, lng As Double
        Dim mk = Function(addr As String, la As Double, ln As Double) New XElement("result",
                     New XElement("formatted_address", addr),
                     New XElement("geometry", New XElement("location", New XElement("lat", Inv(la)), New XElement("lng", Inv(ln)))))
        ' No key is required here, unlike Google's Geocoding API, which answers REQUEST_DENIED
        ' without one.
        If req.Q("latlng").Length > 0 Then
            If Pair(req.Q("latlng"), lat, lng) Then
                Dim n = Names(lng, lat)
                results.Add(mk(n(0) & n(1) & n(2) & n(3), lat, lng))
                results.Add(mk(n(0) & n(1) & n(2), Math.Round(lat, 2), Math.Round(lng, 2)))
            End If
        ElseIf req.Q("address").Length > 0 Then
            Dim a = req.Q("address")
            results.Add(mk(a, Math.Round(Between(a & "lat", 20, 45), 6), Math.Round(Between(a & "lng", 100, 125), 6)))
        End If
        ' A missing or unparsable latlng and an absent address both give ZERO_RESULTS here, where
        ' Google answers INVALID_REQUEST.
        doc.Add(New XElement("status", If(results.Count > 0, "OK", "ZERO_RESULTS")))
        For Each r In results
            doc.Add(r)
        Next
        Return StubReply.Xml("<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & doc.ToString())
    End Function

    ''' <summary>
    ''' Cell-ID: Error 3 without a token, 1 without lac/cell_id, 2 when they are not integers, 4 (not
    ''' found) for cells whose number ends in 0; otherwise a position made from lac and cell.
    ''' </summary>
    Private Function CellId(req As StubRequest) As StubReply
        Dim lacS = req.Q("lac"), cellS = req.Q("cell_id")
        Dim lac, cell As UInteger
        Dim err As Integer
        If req.Q("token").Length = 0 Then
            err = 3
        ElseIf lacS.Length = 0 OrElse cellS.Length = 0 Then
            err = 1
        ElseIf Not UInteger.TryParse(lacS, lac) OrElse Not UInteger.TryParse(cellS, cell) Then
            err = 2
        ElseIf cell Mod 10UI = 0 Then
            err = 4
        End If
        If err <> 0 Then Return StubReply.JsonOf(New With {.Error = err})
        Dim k = lac & ":" & cell
        Return StubReply.JsonOf(New With {.lac = lac, .cell_id = cell, .lat = Math.Round(Between(k & "lat", 20, 45), 6),
                                          .lon = Math.Round(Between(k & "lon", 100, 125), 6), .balance = Hash(req.Q("token")) Mod 1000UI, .Error = 0})
    End Function
End Module
