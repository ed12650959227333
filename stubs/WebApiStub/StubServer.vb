' WebApiStub: a stand-in, on this machine only, for the outside web services that the web API clients
' of WindowsControlLibrary call (Baidu map and speech, Mapabc/Amap, Sogou, QQ, Google, cell-ID,
' the two SMS gateways, the highway block service, the ZJXL data exchange service, the update FTP
' server, ...). It is NOT any of those services: each route computes a reply, in the shape the
' client code reads, from the request it gets. No speech is recognised and no address is looked up.
'
' Run:   mono WebApiStub.exe <httpPort> [ftpPort]      (listens on 127.0.0.1 only)
' Or in-process:  Dim s = WebApiStub.StubServer.Start(port, ftpPort) ... s.Stop()
'
' Adding routes: put a Module (or class) in its own file of this project with
'     Public Sub RegisterRoutes(routes As RouteTable)
'         routes.Add("/some/path", AddressOf Handler)        ' exact path
'         routes.Add("/some/prefix/*", AddressOf Handler2)   ' any path under the prefix
'     End Sub
' Every RegisterRoutes found in this assembly is called at start; no other file needs editing.
' A handler is Function(req As StubRequest) As StubReply.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

    ''' <summary>One request as the routes see it.</summary>
    Public Class StubRequest
        Public Property Path As String
        Public Property RawUrl As String
        Public Property Query As NameValueCollection
        Public Property Body As Byte()
    Public Property RemoteIp As String

        Public ReadOnly Property BodyText As String
            Get
                Return Encoding.UTF8.GetString(If(Body, New Byte() {}))
            End Get
        End Property

        ''' <summary>A query value, "" when absent.</summary>
        Public Function Q(name As String) As String
            Return If(Query(name), "")
        End Function
    End Class

    ''' <summary>One reply: status, content type and body bytes.</summary>
    Public Class StubReply
        Public Property Status As Integer = 200
        Public Property ContentType As String = "text/plain; charset=utf-8"
        Public Property Body As Byte() = New Byte() {}

        Public Shared Function Text(s As String, Optional contentType As String = "text/plain; charset=utf-8", Optional enc As Encoding = Nothing) As StubReply
            Return New StubReply With {.ContentType = contentType, .Body = If(enc, Encoding.UTF8).GetBytes(s)}
        End Function
        Public Shared Function Json(s As String) As StubReply
            Return Text(s, "application/json; charset=utf-8")
        End Function
        Public Shared Function JsonOf(o As Object) As StubReply
            Return Json(Newtonsoft.Json.JsonConvert.SerializeObject(o))
        End Function
        Public Shared Function Xml(s As String) As StubReply
            Return Text(s, "text/xml; charset=utf-8")
        End Function
        Public Shared Function Bytes(data As Byte(), contentType As String) As StubReply
            Return New StubReply With {.ContentType = contentType, .Body = data}
        End Function
        Public Shared Function Status404(path As String) As StubReply
            Dim r = Text("WebApiStub: no route for " & path)
            r.Status = 404
            Return r
        End Function
    End Class

    ''' <summary>Paths (case-insensitive) to handlers; a path ending in "*" matches by prefix.</summary>
    Public Class RouteTable
        Private ReadOnly exact As New Dictionary(Of String, Func(Of StubRequest, StubReply))(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly prefixes As New List(Of KeyValuePair(Of String, Func(Of StubRequest, StubReply)))

        Public Sub Add(path As String, handler As Func(Of StubRequest, StubReply))
            If path.EndsWith("*") Then
                prefixes.Add(New KeyValuePair(Of String, Func(Of StubRequest, StubReply))(path.TrimEnd("*"c), handler))
            Else
                exact(path) = handler
            End If
        End Sub

        Public Function Find(path As String) As Func(Of StubRequest, StubReply)
            Dim h As Func(Of StubRequest, StubReply) = Nothing
            If exact.TryGetValue(path, h) Then Return h
            Dim best = prefixes.Where(Function(p) path.StartsWith(p.Key, StringComparison.OrdinalIgnoreCase)).
                                OrderByDescending(Function(p) p.Key.Length).ToList()
            If best.Count > 0 Then Return best(0).Value
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' A small HTTP/1.1 server on a TcpListener (one request per connection, then close). Mono's
    ''' HttpListener answers 411 to a POST without Content-Length, which some clients here send.
    ''' </summary>
    Public Class StubServer
        Private ReadOnly listener As TcpListener
        Private ReadOnly routes As New RouteTable
        Private ftp As FtpStub

        Public ReadOnly Property Port As Integer
        ''' <summary>http://127.0.0.1:port (no trailing slash).</summary>
        Public ReadOnly Property BaseUrl As String
            Get
                Return "http://127.0.0.1:" & Port
            End Get
        End Property
        ''' <summary>ftp://127.0.0.1:ftpPort/ ("" when no FTP port was given).</summary>
        Public ReadOnly Property FtpBaseUrl As String
            Get
                Return If(ftp Is Nothing, "", "ftp://127.0.0.1:" & ftp.Port & "/")
            End Get
        End Property

        Private Sub New(port As Integer)
            Me.Port = port
            listener = New TcpListener(IPAddress.Loopback, port)
        End Sub

        ''' <summary>Starts listening on 127.0.0.1:port (and an FTP stand-in on ftpPort when above 0).</summary>
        Public Shared Function Start(port As Integer, Optional ftpPort As Integer = 0) As StubServer
            Dim s As New StubServer(port)
            s.RegisterAll()
            s.listener.Start()
            Dim t As New Thread(AddressOf s.AcceptLoop) With {.IsBackground = True, .Name = "WebApiStub"}
            t.Start()
            If ftpPort > 0 Then s.ftp = FtpStub.Start(ftpPort)
            Return s
        End Function

        Public Sub [Stop]()
            Try
                listener.Stop()
            Catch
            End Try
            If ftp IsNot Nothing Then ftp.Stop()
        End Sub

        ''' <summary>Calls every Shared RegisterRoutes(RouteTable) in this assembly.</summary>
        Private Sub RegisterAll()
            For Each t In GetType(StubServer).Assembly.GetTypes()
                Dim m = t.GetMethod("RegisterRoutes", BindingFlags.Public Or BindingFlags.Static, Nothing, New Type() {GetType(RouteTable)}, Nothing)
                If m IsNot Nothing Then m.Invoke(Nothing, New Object() {routes})
            Next
        End Sub

        Private Sub AcceptLoop()
            While True
                Dim c As TcpClient
                Try
                    c = listener.AcceptTcpClient()
                Catch
                    Exit While
                End Try
                ThreadPool.QueueUserWorkItem(Sub() Handle(c))
            End While
        End Sub

        ''' <summary>Reads one line ending in CRLF (or LF) as Latin-1.</summary>
        Private Shared Function ReadLine(ns As Stream) As String
            Dim sb As New StringBuilder
            Do
                Dim b = ns.ReadByte()
                If b < 0 Then Return If(sb.Length = 0, Nothing, sb.ToString())
                If b = 10 Then Exit Do
                If b <> 13 Then sb.Append(ChrW(b))
            Loop
            Return sb.ToString()
        End Function

        Private Sub Handle(c As TcpClient)
            Using c
                Try
                    c.ReceiveTimeout = 30000
                    Dim ns = c.GetStream()
                    Dim first = ReadLine(ns)
                    If String.IsNullOrEmpty(first) Then Return
                    Dim parts = first.Split(" "c)
                    Dim headers As New NameValueCollection(StringComparer.OrdinalIgnoreCase)
                    Do
                        Dim h = ReadLine(ns)
                        If String.IsNullOrEmpty(h) Then Exit Do
                        Dim i = h.IndexOf(":"c)
                        If i > 0 Then headers.Add(h.Substring(0, i).Trim(), h.Substring(i + 1).Trim())
                    Loop
                    If String.Equals(headers("Expect"), "100-continue", StringComparison.OrdinalIgnoreCase) Then
                        Dim cont = Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
                        ns.Write(cont, 0, cont.Length)
                    End If
                    Dim len As Integer = 0
                    Integer.TryParse(headers("Content-Length"), len)
                    Dim body(len - 1) As Byte
                    Dim got = 0
                    While got < len
                        Dim n = ns.Read(body, got, len - got)
                        If n <= 0 Then Exit While
                        got += n
                    End While
                    Dim target = If(parts.Length > 1, parts(1), "/")
                    If target.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Then target = New Uri(target).PathAndQuery
                    Dim q = target.IndexOf("?"c)
                    Dim sr As New StubRequest With {
                        .Path = Uri.UnescapeDataString(If(q < 0, target, target.Substring(0, q))), .RawUrl = target,
                        .Query = ParseQuery(If(q < 0, "", target.Substring(q + 1))), .Body = body,
                        .RemoteIp = CType(c.Client.RemoteEndPoint, IPEndPoint).Address.ToString}
                    Dim reply As StubReply
                    Try
                        Dim h = routes.Find(sr.Path)
                        reply = If(h Is Nothing, StubReply.Status404(sr.Path), h(sr))
                    Catch ex As Exception
                        reply = StubReply.Text("WebApiStub: " & ex.Message)
                        reply.Status = 500
                    End Try
                    Dim head = String.Format("HTTP/1.1 {0} {1}{2}Content-Type: {3}{2}Content-Length: {4}{2}Connection: close{2}{2}",
                                             reply.Status, If(reply.Status = 200, "OK", "Error"), vbCrLf, reply.ContentType, reply.Body.Length)
                    Dim hb = Encoding.ASCII.GetBytes(head)
                    ns.Write(hb, 0, hb.Length)
                    ns.Write(reply.Body, 0, reply.Body.Length)
                    ns.Flush()
                Catch
                End Try
            End Using
        End Sub

        ''' <summary>Query values decoded as UTF-8 ("%E5%85%A8" and raw UTF-8 alike).</summary>
        Private Shared Function ParseQuery(q As String) As NameValueCollection
            Return Web.HttpUtility.ParseQueryString(If(q, ""), Encoding.UTF8)
        End Function
    End Class

    ''' <summary>Small helpers for computing replies.</summary>
    Public Module StubCalc
        ''' <summary>A stable 32-bit hash (FNV-1a over UTF-8) to derive numbers from request text.</summary>
        Public Function Hash(s As String) As UInteger
            Dim h As UInteger = 2166136261UI
            For Each b In Encoding.UTF8.GetBytes(If(s, ""))
                h = CUInt((CULng(h Xor b) * 16777619UL) And &HFFFFFFFFUL)
            Next
            Return h
        End Function
        ''' <summary>A number in [min, max) derived from s.</summary>
        Public Function Between(s As String, min As Double, max As Double) As Double
            Return min + (Hash(s) Mod 1000000UI) / 1000000.0 * (max - min)
        End Function
        Public Function Inv(d As Double) As String
            Return d.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function
    End Module

    Public Module Program
        Public Sub Main(args As String())
            Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8090)
            Dim ftpPort As Integer = If(args.Length > 1, CInt(args(1)), 0)
            Dim s = StubServer.Start(port, ftpPort)
            Console.WriteLine("WebApiStub listening on {0}{1}", s.BaseUrl, If(ftpPort > 0, " and " & s.FtpBaseUrl, ""))
            Thread.Sleep(Timeout.Infinite)
        End Sub
    End Module
