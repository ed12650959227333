' Baidu stand-ins: map geocoder (XML), place search, IP location, speech token and speech
' "recognition". Nothing is looked up or recognised: every answer is made from the request.
Imports System.Collections.Concurrent
Imports System.Net
Imports System.Xml.Linq
Imports Newtonsoft.Json.Linq

Public Module BaiduRoutes
    ''' <summary>Tokens handed out by /oauth/2.0/token; the speech route accepts only these.</summary>
    Private ReadOnly issuedTokens As New ConcurrentDictionary(Of String, String)

    Public Sub RegisterRoutes(routes As RouteTable)
        routes.Add("/geocoder", AddressOf Geocoder)
        routes.Add("/place/v2/search", AddressOf PlaceSearch)
        routes.Add("/location/ip", AddressOf IpLocation)
        routes.Add("/oauth/2.0/token", AddressOf SpeechToken)
        routes.Add("/server_api", AddressOf SpeechRecognise)
    End Sub

    ''' <summary>Reverse geocoding: location=lat,lng; the address names the coordinates given.</summary>
    Private Function Geocoder(req As StubRequest) As StubReply
        Dim parts = req.Q("location").Split(","c)
        Dim lat As Double, lng As Double
        Dim ok = parts.Length = 2 AndAlso Double.TryParse(parts(0), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, lat) _
                 AndAlso Double.TryParse(parts(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, lng)
        ' Any non-empty key is accepted in this stub, whereas Baidu checks the key against
        ' registered applications.
        Dim status = If(req.Q("key").Length = 0, "INVALID_KEY", If(ok, "OK", "INVALID_PARAMETERS"))
        Dim doc As New XElement("GeocoderSearchResponse", New XElement("status", status))
        If status = "OK" Then
            Dim district = "区" & (Hash(req.Q("location")) Mod 20UI)
            doc.Add(New XElement("result",
                New XElement("location", New XElement("lat", Inv(lat)), New XElement("lng", Inv(lng))),
                New XElement("formatted_address", String.Format("经度{0}纬度{1}{2}", Inv(lng), Inv(lat), district)),
                New XElement("business", "商圈" & (Hash(req.Q("location")) Mod 7UI)),
                New XElement("addressComponent",
                    New XElement("streetNumber", CStr(Hash(req.Q("location")) Mod 300UI)),
                    New XElement("street", "路" & CInt(Math.Floor(lat))),
                    New XElement("district", district),
                    New XElement("city", "市" & CInt(Math.Floor(lng))),
                    New XElement("province", "省" & CInt(Math.Floor(lng / 10))))))
        End If
        Return StubReply.Xml("<?xml version=""1.0"" encoding=""utf-8"" ?>" & vbCrLf & doc.ToString())
    End Function

    ''' <summary>Place search: query= gives one to three places named after the query.</summary>
    Private Function PlaceSearch(req As StubRequest) As StubReply
        ' Only query and ak are read; region, location and paging parameters are ignored, so
        ' results are not confined to any requested area as Baidu's search results would be.
        Dim query = req.Q("query")
        If req.Q("ak").Length = 0 Then Return StubReply.JsonOf(New With {.status = 101, .message = "AK参数不存在"})
        If query.Length = 0 Then Return StubReply.JsonOf(New With {.status = 2, .message = "Parameter Invalid"})
        Dim results As New JArray
        Dim n = 1 + CInt(Hash(query) Mod 3UI)
        For i = 1 To n
            Dim key = query & "#" & i
            results.Add(New JObject(
                New JProperty("name", If(i = 1, query, query & i)),
                New JProperty("location", New JObject(New JProperty("lat", Math.Round(Between(key & "lat", 20, 45), 6)),
                                                      New JProperty("lng", Math.Round(Between(key & "lng", 100, 125), 6)))),
                New JProperty("address", query & "附近" & i & "号"),
                New JProperty("street_id", Hash(key & "street").ToString("x8")),
                New JProperty("telephone", "0571-" & (Hash(key) Mod 10000000UI).ToString("0000000")),
                New JProperty("detail", "1"),
                New JProperty("uid", Hash(key).ToString("x8"))))
        Next
        Dim o As New JObject(New JProperty("status", 0), New JProperty("message", "ok"), New JProperty("total", n), New JProperty("results", results))
        Return StubReply.Json(o.ToString())
    End Function

    ''' <summary>IP location: ip= (or the caller's address); the point is derived from the octets.</summary>
    Private Function IpLocation(req As StubRequest) As StubReply
        If req.Q("ak").Length = 0 Then Return StubReply.JsonOf(New With {.status = 101, .message = "AK参数不存在"})
        Dim ipText = If(req.Q("ip").Length > 0, req.Q("ip"), req.RemoteIp)
        Dim ip As IPAddress = Nothing
        If Not IPAddress.TryParse(ipText, ip) OrElse ip.AddressFamily <> Sockets.AddressFamily.InterNetwork Then
            Return StubReply.JsonOf(New With {.status = 1, .message = "Internal Service Error:ip[" & ipText & "] loc failed"})
        End If
        Dim b = ip.GetAddressBytes()
        Dim x = Math.Round(73 + (b(1) * 256 + b(2)) / 65536.0 * 62, 6)
        Dim y = Math.Round(18 + (b(0) * 256 + b(3)) / 65536.0 * 35, 6)
        Dim o As New JObject(
            New JProperty("content", New JObject(
                New JProperty("address", "IP" & ipText & "所在地"),
                New JProperty("point", New JObject(New JProperty("x", Inv(x)), New JProperty("y", Inv(y)))))),
            New JProperty("status", 0))
        Return StubReply.Json(o.ToString())
    End Function

    ''' <summary>Speech token: client_credentials with a non-empty id and secret get a token made from them.</summary>
    Private Function SpeechToken(req As StubRequest) As StubReply
        Dim id = req.Q("client_id"), secret = req.Q("client_secret")
        ' Any non-empty id and secret pass here; Baidu issues tokens only for registered
        ' credentials.
        If req.Q("grant_type") <> "client_credentials" OrElse id.Length = 0 OrElse secret.Length = 0 Then
            Dim r = StubReply.JsonOf(New With {.error = "invalid_client", .error_description = "unknown client id"})
            r.Status = 401
            Return r
        End If
        Dim token = String.Format("24.{0:x8}{1:x8}.2592000.{2}", Hash(id), Hash(secret), Hash(id & ":" & secret))
        ' Tokens are kept in memory for the life of the process and the advertised expires_in is
        ' never enforced, unlike Baidu's tokens, which expire.
        issuedTokens(token) = id
        Return StubReply.JsonOf(New With {.access_token = token, .expires_in = 2592000, .refresh_token = "25." & Hash(token).ToString("x8"),
                                          .scope = "audio_voice_assistant_get public", .session_key = Hash(token & "k").ToString("x8"),
                                          .session_secret = Hash(token & "s").ToString("x8")})
    End Function

    ''' <summary>
    ''' Speech "recognition": checks the request as the service does (token, format, rate, len against
    ''' the speech bytes) and answers with a line describing the audio it got; no speech is recognised.
    ''' </summary>
    Private Function SpeechRecognise(req As StubRequest) As StubReply
        Dim refuse = Function(no As Integer, msg As String) StubReply.JsonOf(New With {.err_no = no, .err_msg = msg})
        Dim o As JObject
        Try
            o = JObject.Parse(req.BodyText)
        Catch
            Return refuse(3300, "speech quality error.")
        End Try
        Dim token = CStr(o("token"))
        If String.IsNullOrEmpty(token) OrElse Not issuedTokens.ContainsKey(token) Then Return refuse(3302, "authentication failed.")
        Dim format = CStr(o("format"))
        Dim rate = If(o("rate") Is Nothing, 0, CInt(o("rate")))
        If Not {"pcm", "wav", "opus", "speex", "amr", "x-flac"}.Contains(format) OrElse (rate <> 8000 AndAlso rate <> 16000) Then
            Return refuse(3300, "param rate or format invalid")
        End If
        Dim speech() As Byte
        Try
            speech = Convert.FromBase64String(If(CStr(o("speech")), ""))
        Catch
            Return refuse(3300, "speech invalid")
        End Try
        If speech.Length = 0 OrElse o("len") Is Nothing OrElse CInt(o("len")) <> speech.Length Then Return refuse(3300, "param len invalid")
        Dim seconds = speech.Length / (rate * 2.0)
        Dim text = String.Format("{0}字节{1}音频{2}Hz约{3}秒", speech.Length, format, rate, seconds.ToString("0.0", Globalization.CultureInfo.InvariantCulture))
        Return StubReply.JsonOf(New With {.err_no = 0, .err_msg = "success.", .result = New String() {text & "，"}})
    End Function
End Module
