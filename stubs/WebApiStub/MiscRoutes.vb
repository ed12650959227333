' Stand-ins for the two SMS gateways (lcqxt, mobset), the highway block information service and a
' map tips image server. Nothing is sent or looked up: answers are made from each request.
Imports System.Drawing
Imports System.IO
Imports Newtonsoft.Json.Linq

Public Module MiscRoutes
    Public Sub RegisterRoutes(routes As RouteTable)
        routes.Add("/sms.aspx", AddressOf LcqxtSms)
        routes.Add("/SDK/Sms_Send.asp", AddressOf MobsetSms)
        routes.Add("/chinahighway/newMsg.do", AddressOf HighwayList)
        routes.Add("/chinahighway/idLinker.do", AddressOf HighwayDetail)
        routes.Add("/image/*", AddressOf TipsImage)
    End Sub

    ''' <summary>Mobile numbers of a comma list that are 11 digits.</summary>
    Private Function Mobiles(list As String) As String()
        Return list.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).Where(Function(m) m.Trim.Length = 11 AndAlso m.Trim.All(AddressOf Char.IsDigit)).ToArray()
    End Function

    ''' <summary>lcqxt: action=send; XML returnsms with the count of valid numbers; Faild without account/password.</summary>
    Private Function LcqxtSms(req As StubRequest) As StubReply
        Dim status, message, task As String
        Dim count As Integer = 0
        If req.Q("action") <> "send" Then
            status = "Faild" : message = "action error" : task = "0"
        ElseIf req.Q("account").Length = 0 OrElse req.Q("password").Length = 0 Then
            status = "Faild" : message = "用户名或密码不能为空" : task = "0"
        ElseIf req.Q("content").Length = 0 Then
            status = "Faild" : message = "短信内容不能为空" : task = "0"
        Else
            count = Mobiles(req.Q("mobile")).Length
            status = If(count > 0, "Success", "Faild")
            message = If(count > 0, "ok", "手机号码不正确")
            task = CStr(Hash(req.RawUrl) Mod 100000000UI)
        End If
        Dim remain = 10000 - count * Math.Max(1, CInt(Math.Ceiling(req.Q("content").Length / 70.0)))
        Dim xml = String.Format("<?xml version=""1.0"" encoding=""utf-8"" ?><returnsms><returnstatus>{0}</returnstatus><message>{1}</message><remainpoint>{2}</remainpoint><taskID>{3}</taskID><successCounts>{4}</successCounts></returnsms>",
                                status, Security.SecurityElement.Escape(message), remain, task, count)
        Return StubReply.Xml(xml)
    End Function

    ''' <summary>
    ''' mobset: msg is GBK URL-encoded. Replies "count,id" (count of valid numbers, id from the
    ''' request), or a negative code: -1 login fields missing, -2 no valid number, -3 empty message.
    ''' </summary>
    Private Function MobsetSms(req As StubRequest) As StubReply
        Dim raw = If(req.RawUrl.Contains("?"), req.RawUrl.Substring(req.RawUrl.IndexOf("?"c) + 1), "")
        Dim q = Web.HttpUtility.ParseQueryString(raw, Encoding.GetEncoding("GBK"))
        Dim reply As String
        If String.IsNullOrEmpty(q("CorpID")) OrElse String.IsNullOrEmpty(q("LoginName")) OrElse String.IsNullOrEmpty(q("Passwd")) Then
            reply = "-1"
        ElseIf String.IsNullOrEmpty(q("msg")) Then
            reply = "-3"
        Else
            Dim n = Mobiles(If(q("send_no"), "")).Length
            reply = If(n = 0, "-2", String.Format("{0},{1}", n, Hash(q("msg") & q("send_no"))))
        End If
        Return StubReply.Text(reply, "text/html; charset=GBK", Encoding.GetEncoding("GBK"))
    End Function

    ''' <summary>Highway list (JSONP): the blocks of today, their count and ids made from the callback name and date.</summary>
    Private Function HighwayList(req As StubRequest) As StubReply
        Dim cb = If(req.Q("callback").Length > 0, req.Q("callback"), "callback")
        Dim day = Date.Today.ToString("yyyy-MM-dd")
        Dim n = 2 + CInt(Hash(cb & day) Mod 3UI)
        Dim arr As New JArray
        For i = 1 To n
            Dim id = CStr(Hash(cb & day & i) Mod 1000000UI)
            arr.Add(New JObject(New JProperty("block_id", id),
                                New JProperty("center_coord", Inv(Math.Round(Between(id & "lng", 100, 125), 5)) & " " & Inv(Math.Round(Between(id & "lat", 20, 45), 5))),
                                New JProperty("start_time", day & " 0" & (i Mod 10) & ":00:00"),
                                New JProperty("str", "G" & (Hash(id) Mod 100UI) & " 施工")))
        Next
        Return StubReply.Text(cb & "(" & arr.ToString(Newtonsoft.Json.Formatting.None) & ")", "text/javascript; charset=utf-8")
    End Function

    ''' <summary>Highway detail: one record for id=, its fields made from the id.</summary>
    Private Function HighwayDetail(req As StubRequest) As StubReply
        Dim id = req.Q("id")
        If id.Length = 0 Then Return StubReply.Json("{""result"":[]}")
        Dim road = "G" & (Hash(id) Mod 100UI)
        Dim o As New JObject(
            New JProperty("id", id), New JProperty("block_reason", "施工" & id), New JProperty("road_code", road),
            New JProperty("road_name", road & "高速"), New JProperty("start_stake", "K" & (Hash(id) Mod 500UI)),
            New JProperty("end_stake", "K" & (Hash(id) Mod 500UI + 5UI)), New JProperty("description", road & "断道"),
            New JProperty("block_way", 1), New JProperty("block_way_type", 1), New JProperty("block_type", "封闭"),
            New JProperty("unit_name", "路政"), New JProperty("province_id", "ZRJ"), New JProperty("recover_mark", 0),
            New JProperty("start_time", Date.Today.ToString("yyyy-MM-dd") & " 08:00:00"))
        Dim result As New JObject(New JProperty("result", New JArray(o)))
        Return StubReply.Json(result.ToString(Newtonsoft.Json.Formatting.None))
    End Function

    ''' <summary>A PNG whose size is w x h from the query (default 64 x 32), filled with a colour made from the path.</summary>
    Private Function TipsImage(req As StubRequest) As StubReply
        Dim w, h As Integer
        If Not Integer.TryParse(req.Q("w"), w) OrElse w <= 0 OrElse w > 2000 Then w = 64
        If Not Integer.TryParse(req.Q("h"), h) OrElse h <= 0 OrElse h > 2000 Then h = 32
        Dim c = Hash(req.Path)
        Using bmp As New Bitmap(w, h), g = Graphics.FromImage(bmp), ms As New MemoryStream
            g.Clear(Color.FromArgb(255, CInt(c And &HFFUI), CInt((c >> 8) And &HFFUI), CInt((c >> 16) And &HFFUI)))
            bmp.Save(ms, Imaging.ImageFormat.Png)
            Return StubReply.Bytes(ms.ToArray(), "image/png")
        End Using
    End Function
End Module
