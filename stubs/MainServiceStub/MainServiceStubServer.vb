' Stand-in for the platform web service MainService (see Program.vb): the SOAP listener on 127.0.0.1.
Imports System.Net
Imports System.Threading

''' <summary>
''' 替身(stand-in)：平台 Web 服务 cn.drarerex.www.MainService 的本机替身，只答 VoiceRecordPlay 调用的
''' 四个方法：DengLu、GetGroupInfoListTreeByCentersn、GetTaxiVoiceCallRecordByDateTid、
''' DownloadVoiceDataByUserChannelid。它在 127.0.0.1 上听 SOAP 1.1 请求(命名空间 http://tempuri.org/)，
''' 由 StubData 算出结果，打包成 WSPacket 的 JSON 数组，放在 &lt;方法名Result&gt; 里回复。
''' 其他方法回 SOAP Fault。
''' </summary>
Public Class MainServiceStubServer
    Private Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const TempuriNs As String = "http://tempuri.org/"

    Private ReadOnly data As StubData
    Private ReadOnly listener As New HttpListener
    Private ReadOnly jsonHelper As New ClassJSONHelper
    Private worker As Thread

    Public ReadOnly Property Url As String

    Public Sub New(ByVal port As Integer, ByVal data As StubData)
        Me.data = data
        Url = String.Format("http://127.0.0.1:{0}/MainService.asmx", port)
        ' The prefix covers every path on the port, so any URL under it gets the same SOAP
        ' handling, unlike an ASMX service, which answers only at its .asmx path.
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
    End Sub

    Public Sub Start()
        listener.Start()
        worker = New Thread(AddressOf Listen) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Listen()
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception
                ' 监听已关闭
                Exit While
            End Try
            Try
                Answer(context)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End While
    End Sub

    ''' <summary>
    ''' 读 SOAP 请求，取 Body 下第一个元素为方法名、其子元素为参数，调用对应方法并回复。
    ''' </summary>
    Private Sub Answer(ByVal context As HttpListenerContext)
        Dim body As String
        Using reader As New IO.StreamReader(context.Request.InputStream, Text.Encoding.UTF8)
            body = reader.ReadToEnd()
        End Using
        Dim status As Integer = 200
        Dim reply As XElement
        Try
            ' The method is taken from the first Body element and the SOAPAction header is never
            ' read, unlike ASMX, which routes by SOAPAction by default; a GET such as ?wsdl has no
            ' envelope, so it gets a Fault here instead of the WSDL an ASMX service serves.
            Dim request As XElement = XDocument.Parse(body).Root.Element(XName.Get("Body", SoapNs)).Elements().First()
            Dim method As String = request.Name.LocalName
            Dim p As New Dictionary(Of String, String)
            For Each item As XElement In request.Elements()
                p(item.Name.LocalName) = item.Value
            Next
            Dim result As String = Invoke(method, p)
            reply = New XElement(XName.Get(method & "Response", TempuriNs),
                                 New XElement(XName.Get(method & "Result", TempuriNs), result))
        Catch ex As Exception
            status = 500
            ' Every failure is reported with faultcode soap:Client in this stub, unlike ASMX,
            ' which reports an exception thrown inside a web method as soap:Server.
            reply = New XElement(XName.Get("Fault", SoapNs),
                                 New XElement("faultcode", "soap:Client"),
                                 New XElement("faultstring", ex.Message))
        End Try
        Dim envelope As New XElement(XName.Get("Envelope", SoapNs),
                                     New XAttribute(XNamespace.Xmlns + "soap", SoapNs),
                                     New XElement(XName.Get("Body", SoapNs), reply))
        Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & envelope.ToString(SaveOptions.DisableFormatting))
        With context.Response
            .StatusCode = status
            .ContentType = "text/xml; charset=utf-8"
            .ContentLength64 = bytes.Length
            .OutputStream.Write(bytes, 0, bytes.Length)
            .Close()
        End With
    End Sub

    Private Function Invoke(ByVal method As String, ByVal p As Dictionary(Of String, String)) As String
        Select Case method
            Case "DengLu"
                Return DengLu(p("userName"), p("pass"))
            Case "GetGroupInfoListTreeByCentersn"
                Return GetGroupInfoListTreeByCentersn(CInt(p("centerSn")))
            Case "GetTaxiVoiceCallRecordByDateTid"
                Return GetTaxiVoiceCallRecordByDateTid(CULng(p("startTime")), CULng(p("endTime")), p("tid"))
            Case "DownloadVoiceDataByUserChannelid"
                Return DownloadVoiceDataByUserChannelid(CInt(p("centersn")), CULng(p("uStartTime")), CULng(p("uEndTime")))
        End Select
        Throw New NotSupportedException("替身未实现的方法：" & method)
    End Function

    ''' <summary>
    ''' 登录：用户名与密码都对时回该用户(压缩的一元素 JSON 数组)，否则回失败。
    ''' </summary>
    Public Function DengLu(ByVal userName As String, ByVal pass As String) As String
        Dim user As ClassUserInfo = data.users.FirstOrDefault(Function(u) u.UserName = userName AndAlso u.UserPwd = pass)
        If user Is Nothing Then
            Return Pack(WSPacket.失败, "用户名或密码错误")
        End If
        Return Pack(WSPacket.成功, jsonHelper.JsonSerializerZip(user))
    End Function

    ''' <summary>
    ''' 分组树：该中心号的分组中，上级不在这些分组里的为根；每组带下级分组与本组车辆。
    ''' </summary>
    Public Function GetGroupInfoListTreeByCentersn(ByVal centerSn As Integer) As String
        If Not data.users.Any(Function(u) u.CenterSN = centerSn) Then
            Return Pack(WSPacket.失败, "无此用户")
        End If
        Dim own As List(Of ClassGroup) = data.groups.Where(Function(g) g.Centersn = centerSn).ToList()
        Dim roots = own.Where(Function(g) Not own.Any(Function(parent) parent.groupID = g.belongto))
        Return Pack(WSPacket.成功, PackList(roots.Select(Function(g) BuildGroup(g, own)).ToList()))
    End Function

    Private Function BuildGroup(ByVal g As ClassGroup, ByVal own As List(Of ClassGroup)) As ClassGroup
        Dim node As ClassGroup = g.Clone()
        node.SubGroupList = own.Where(Function(child) child.belongto = g.groupID AndAlso child.groupID <> g.groupID).Select(Function(child) BuildGroup(child, own)).ToList()
        node.SubVehicleList = data.vehicles.Where(Function(v) v.GroupID = g.groupID).ToList()
        Return node
    End Function

    ''' <summary>
    ''' 一辆车(终端号)在两个时刻之间(含两端)的通话录音，按通话时间排序。
    ''' </summary>
    Public Function GetTaxiVoiceCallRecordByDateTid(ByVal startTime As ULong, ByVal endTime As ULong, ByVal tid As String) As String
        Dim fromDate As Date = ModulePacket.GetDateFromUtcMs(startTime)
        Dim toDate As Date = ModulePacket.GetDateFromUtcMs(endTime)
        Dim list = data.callRecords.Where(Function(r) r.ackTid = tid AndAlso r.callDate >= fromDate AndAlso r.callDate <= toDate).OrderBy(Function(r) r.callDate).ToList()
        Return Pack(WSPacket.成功, PackList(list))
    End Function

    ''' <summary>
    ''' 用户(UserID 即中心号)频道上开始时间在两个时刻之间(含两端)的讲话语音，按开始时间排序。
    ''' </summary>
    Public Function DownloadVoiceDataByUserChannelid(ByVal centersn As Integer, ByVal uStartTime As ULong, ByVal uEndTime As ULong) As String
        Dim fromDate As Date = ModulePacket.GetDateFromUtcMs(uStartTime)
        Dim toDate As Date = ModulePacket.GetDateFromUtcMs(uEndTime)
        Dim list = data.voices.Where(Function(v) v.UserID = CStr(centersn) AndAlso v.startTime >= fromDate AndAlso v.startTime <= toDate).OrderBy(Function(v) v.startTime).ToList()
        Return Pack(WSPacket.成功, PackList(list))
    End Function

    ''' <summary>
    ''' 列表按 JsonDeserializerUzip 的读法打包：JSON、压缩、URL 编码。
    ''' </summary>
    Private Function PackList(Of T)(ByVal list As List(Of T)) As String
        Return Web.HttpUtility.UrlEncode(jsonHelper.JsonSerializerZipNoUrl(list))
    End Function

    Private Function Pack(ByVal errorCode As Integer, ByVal gResult As String) As String
        Dim packets As WSPacket() = {New WSPacket With {.WsHead = 0, .ErrorCode = errorCode, .GResult = gResult}}
        Return jsonHelper.JsonSerializer(packets)
    End Function
End Class
