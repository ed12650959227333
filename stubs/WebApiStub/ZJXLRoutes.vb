' ZJXL data exchange stand-in (/apis/<name>/<DES-hex params>?client_id=<DES-hex>). Parameters and
' replies are DES-encrypted with the key the client's ClassTransCode names (PUBLICKEY), as hex.
' Login hands out a token made from the user; position queries need that token (else 1016) and get
' positions made from the plate number and the time asked for.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq

''' <summary>
''' Each /apis/ request passes through Api, which hex-decodes and DES-decrypts the last path segment
''' into query-style parameters. The login call stores its token in the in-memory dictionary, and
''' every other call must bring back a token found there; tokens are never removed while the process
''' runs. Every reply is a JSON object with a numeric status and an optional result, which Reply
''' encrypts and writes back as hex.
''' </summary>
Public Module ZJXLRoutes
    ''' <summary>Same value as WindowsControlLibrary.ZJXL.ClassTransCode.PUBLICKEY.</summary>
    Private ReadOnly DesKey As String = "YOURKEY1"
    Private ReadOnly tokens As New ConcurrentDictionary(Of String, String)

    Public Sub RegisterRoutes(routes As RouteTable)
        routes.Add("/apis/*", AddressOf Api)
    End Sub

    Private Function Crypt(data As Byte(), encrypt As Boolean) As Byte()
        Dim k = Encoding.UTF8.GetBytes(DesKey)
        Using alg = System.Security.Cryptography.DES.Create(), ms As New MemoryStream
            Using cs As New CryptoStream(ms, If(encrypt, alg.CreateEncryptor(k, k), alg.CreateDecryptor(k, k)), CryptoStreamMode.Write)
                cs.Write(data, 0, data.Length)
            End Using
            Return ms.ToArray()
        End Using
    End Function

    Private Function Encode(text As String) As String
        Return BitConverter.ToString(Crypt(Encoding.UTF8.GetBytes(text), True)).Replace("-", "")
    End Function

    Private Function Decode(hex As String) As String
        Dim b(hex.Length \ 2 - 1) As Byte
        For i = 0 To b.Length - 1
            b(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
        Next
        Return Encoding.UTF8.GetString(Crypt(b, False))
    End Function

    Private Function Reply(status As Integer, Optional result As JToken = Nothing) As StubReply
        Dim o As New JObject(New JProperty("status", status))
        If result IsNot Nothing Then o.Add("result", result)
        Return StubReply.Text(Encode(o.ToString(Newtonsoft.Json.Formatting.None)))
    End Function

    ''' <summary>A position for a plate at a time (ms since 1970 UTC), in the service's units (1/600000 degree).</summary>
    Private Function Position(vno As String, utcMs As Long) As JObject
        Dim k = vno & "@" & (utcMs \ 60000)
        Return New JObject(New JProperty("Vno", vno),
                           New JProperty("lat", CLng(Between(vno & "lat", 28, 31) * 600000) + (utcMs \ 60000) Mod 600),
                           New JProperty("lon", CLng(Between(vno & "lon", 118, 122) * 600000) + (utcMs \ 60000) Mod 600),
                           New JProperty("adr", vno & "所在路段"), New JProperty("utc", CStr(utcMs)),
                           New JProperty("spd", Hash(k) Mod 1200UI), New JProperty("drc", Hash(k & "d") Mod 360UI),
                           New JProperty("hgt", Hash(k & "h") Mod 100UI))
    End Function

    Private Function Api(req As StubRequest) As StubReply
        Dim parts = req.Path.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries) ' apis, name, params
        If parts.Length <> 3 OrElse req.Q("client_id").Length = 0 Then Return Reply(1002)
        Dim p As Collections.Specialized.NameValueCollection
        Try
            p = Web.HttpUtility.ParseQueryString(Decode(parts(2)))
        Catch
            Return Reply(1002)
        End Try
        Dim clientId = req.Q("client_id")
        If parts(1) = "login" Then
            If String.IsNullOrEmpty(p("user")) OrElse String.IsNullOrEmpty(p("pwd")) Then Return Reply(1010)
            Dim token = String.Format("{0:x8}{1:x8}", Hash(p("user") & ":" & p("pwd")), Hash(clientId & Date.Now.Ticks))
            tokens(token) = p("user")
            Return Reply(1001, token)
        End If
        If String.IsNullOrEmpty(p("token")) OrElse Not tokens.ContainsKey(p("token")) Then Return Reply(1016)
        Dim nowMs = CLng((Date.UtcNow - New Date(1970, 1, 1)).TotalMilliseconds)
        Select Case parts(1)
            Case "checkVehicleExist"
                If String.IsNullOrEmpty(p("vclN")) Then Return Reply(1002)
                Return Reply(1001, If(p("vclN").Length >= 7, "yes", "no"))
            Case "opGpVclPos"
                If String.IsNullOrEmpty(p("vclN")) Then Return Reply(1002)
                Return Reply(1001, Position(p("vclN"), nowMs))
            Case "opGpVclPosBat"
                If String.IsNullOrEmpty(p("vclNs")) Then Return Reply(1002)
                Return Reply(1001, New JArray(p("vclNs").Split(","c).Select(Function(v) Position(v, nowMs))))
            Case "queryHisTrackInfo"
                Dim b, e As Date
                If String.IsNullOrEmpty(p("vclN")) OrElse Not Date.TryParse(p("qryBtm"), b) OrElse Not Date.TryParse(p("qryEtm"), e) OrElse e < b Then Return Reply(1002)
                Dim arr As New JArray
                Dim t = b
                While t <= e AndAlso arr.Count < 100
                    arr.Add(Position(p("vclN"), CLng((t.ToUniversalTime - New Date(1970, 1, 1)).TotalMilliseconds)))
                    t = t.AddMinutes(10)
                End While
                Return Reply(If(arr.Count > 0, 1001, 1006), arr)
        End Select
        Return Reply(1014)
    End Function
End Module
