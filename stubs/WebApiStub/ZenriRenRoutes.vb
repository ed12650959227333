' ZenriRen stand-ins: the five-data sign service ("satellite", port 8082 in the code) and the weather
' token, forecast and warning services. This is NOT those services: every sheet, line, forecast and
' warning is made from the document number, user or coordinates in the request. Signing is kept in
' memory, so sign status, sign result, the unsigned list and the sign exceptions answer from what was
' signed (or refused) here.
Imports System.Collections.Concurrent
Imports Newtonsoft.Json.Linq

''' <summary>
''' Each header id comes from hashing the document number, and each line id is that header id times
''' ten plus the line number. HeaderIdOf also records the header-to-document pair, so Validate
''' checks a line number against the line count only for headers that an earlier sheet or no_sign
''' reply produced. Sign writes an accepted line into signs, or queues the refusal in failures, each
''' with a number from a shared interlocked counter. SheetHeader, SheetLine, NoSign, SignStatus,
''' SignResult and SignException then read those two collections, so their answers change only after
''' a sign call. The weather forecast accepts only a token that createToken issued in the last hour,
''' while the warnings route needs no token. Both weather routes derive every value from the
''' coordinates rounded to two decimals and the day offset, so repeated calls for the same place and
''' day give the same numbers.
''' </summary>
Public Module ZenriRenRoutes
    ''' <summary>One accepted sign-off of a line.</summary>
    Private Class SignRecord
        Public HeaderId As Integer
        Public User As String
        Public Remark As String
        Public SignDate As Date
        Public TrxId As Integer
    End Class

    ''' <summary>One refused sign-off, reported back by sign_exception.</summary>
    Private Class SignFailure
        Public TrxId As Integer
        Public LineId As Integer
        Public HeaderId As Integer
        Public User As String
        Public SignDate As Date
        Public Message As String
    End Class

    Private ReadOnly signs As New ConcurrentDictionary(Of Integer, SignRecord)
    Private ReadOnly failures As New ConcurrentQueue(Of SignFailure)
    ''' <summary>Header id to document number, for every sheet handed out.</summary>
    Private ReadOnly docOfHeader As New ConcurrentDictionary(Of Integer, String)
    Private ReadOnly weatherTokens As New ConcurrentDictionary(Of String, Date)
    Private trxCounter As Integer = 100000

    ' EnumFiveDataValidateResult values used in the replies
    Private Const VR_OK As Integer = 0
    Private Const VR_LINE_MISSING As Integer = 4
    Private Const VR_SIGNER_WRONG As Integer = 8
    Private Const VR_ALREADY_SIGNED As Integer = 15
    Private Const VR_NO_SIGN_DATA As Integer = 23

    Private ReadOnly categories As String() = {"机舱", "叶轮", "发电机", "叶片"}
    Private ReadOnly hazards As String() = {"Tythoon", "TorrentialRain", "Blizzard", "ColdSnap", "GaleWind", "HighTemperature", "Frost", "Fog",
                                            "IceRoad", "Sandstorm", "Thunderbolt", "Hail", "Haze", "ForestFireHazard", "ThunderstormGale"}
    ''' <summary>Names of the hazards above, as in EnumWeatherYuJingType.</summary>
    Private ReadOnly hazardsZh As String() = {"台风", "暴雨", "暴雪", "寒潮", "大风", "高温", "霜冻", "大雾", "路面结冰", "沙尘暴", "雷电", "冰雹", "霾", "森林火灾", "雷电大风"}
    Private ReadOnly levelsZh As String() = {"无预警信号", "红色", "橙色", "黄色", "蓝色"}
    Private ReadOnly windDirs As String() = {"北风", "东北风", "东风", "东南风", "南风", "西南风", "西风", "西北风"}
    Private ReadOnly weatherTypes As String() = {"晴", "多云", "阴", "小雨", "中雨", "大雨", "雷阵雨", "小雪"}

    Public Sub RegisterRoutes(routes As RouteTable)
        routes.Add("/satellite/five_sheet/*", AddressOf FiveSheet)
        routes.Add("/satellite/sign_time/*", AddressOf FiveSheet)
        routes.Add("/satellite/no_sign/", AddressOf NoSign)
        routes.Add("/satellite/no_sign", AddressOf NoSign)
        routes.Add("/satellite/sign/", AddressOf Sign)
        routes.Add("/satellite/sign", AddressOf Sign)
        routes.Add("/satellite/sign_status/", AddressOf SignStatus)
        routes.Add("/satellite/sign_status", AddressOf SignStatus)
        routes.Add("/satellite/sign_result/*", AddressOf SignResult)
        routes.Add("/satellite/sign_exception/", AddressOf SignException)
        routes.Add("/satellite/sign_exception", AddressOf SignException)
        routes.Add("/token/api/createToken", AddressOf WeatherToken)
        routes.Add("/wf_week", AddressOf WeatherWeek)
        routes.Add("/warning/v0/general/records/*", AddressOf WeatherWarnings)
    End Sub

#Region " five-data "
    ''' <summary>The header id of a document: seven digits made from the number.</summary>
    Private Function HeaderIdOf(doc As String) As Integer
        Dim id = 1000000 + CInt(Hash("header:" & doc) Mod 9000000UI)
        docOfHeader(id) = doc
        Return id
    End Function

    ''' <summary>1 to 3 lines per document; a line id is the header id times 10 plus the line number.</summary>
    Private Function LineCount(doc As String) As Integer
        Return 1 + CInt(Hash("lines:" & doc) Mod 3UI)
    End Function

    Private Function IsoDate(d As Date) As String
        Return d.ToString("yyyy-MM-ddTHH:mm:ss")
    End Function

    ''' <summary>A date within 60 days before today, fixed for the key.</summary>
    Private Function DayOf(key As String) As Date
        Return Date.Today.AddDays(-CInt(Hash(key) Mod 60UI)).AddHours(8)
    End Function

    Private Function SheetHeader(doc As String, user As String) As JObject
        Dim hid = HeaderIdOf(doc)
        Dim n = LineCount(doc)
        Dim signedCount = Enumerable.Range(1, n).Count(Function(i) signs.ContainsKey(hid * 10 + i))
        Dim status = If(signedCount = 0, "WAITING", If(signedCount = n, "SIGNED", "PARTIALLY_SIGNED"))
        Dim project = "项目" & (Hash("project:" & doc) Mod 50UI)
        Return New JObject(
            New JProperty("Header_Id", hid.ToString()),
            New JProperty("Doc_Number", doc),
            New JProperty("Ld_Status_Code", status),
            New JProperty("Business_Mod", "出厂"),
            New JProperty("Send_Name", "总装厂" & (Hash("send:" & doc) Mod 5UI)),
            New JProperty("Send_Site_Name", "成品库" & (Hash("site:" & doc) Mod 3UI)),
            New JProperty("Send_Address", "发货地址" & (Hash("saddr:" & doc) Mod 100UI) & "号"),
            New JProperty("Rcv_Name", project),
            New JProperty("Rcv_Site_Name", project & "机位" & (Hash("rsite:" & doc) Mod 30UI)),
            New JProperty("Rcv_Address", project & "风场"),
            New JProperty("Carrier_Number", "C" & (Hash("carrier:" & doc) Mod 100UI).ToString("000")),
            New JProperty("Carrier_Name", "承运商" & (Hash("carrier:" & doc) Mod 100UI).ToString("000")),
            New JProperty("Car_Card_Number", "浙A" & (Hash("car:" & doc) Mod 100000UI).ToString("00000")),
            New JProperty("Driver_Name", "司机" & (Hash("driver:" & doc) Mod 20UI)),
            New JProperty("Driver_Phone", "138" & (Hash("phone:" & doc) Mod 100000000UI).ToString("00000000")),
            New JProperty("Header_Remark", "五联单" & doc),
            New JProperty("SIGNIN_USER_NAME", user),
            New JProperty("Load_Date", IsoDate(DayOf("load:" & doc))),
            New JProperty("Req_Pick_Time", IsoDate(DayOf("load:" & doc).AddDays(-1))),
            New JProperty("Req_Inway_Day", 2 + CInt(Hash("inway:" & doc) Mod 5UI)))
    End Function

    Private Function SheetLine(doc As String, i As Integer) As JObject
        Dim hid = HeaderIdOf(doc)
        Dim lineId = hid * 10 + i
        Dim cat = 1 + CInt(Hash("cat:" & doc & i) Mod 4UI)
        Dim qty = 1 + CInt(Hash("qty:" & doc & i) Mod 3UI)
        Dim rec As SignRecord = Nothing
        Dim isSigned = signs.TryGetValue(lineId, rec)
        Dim o As New JObject(
            New JProperty("Line_Id", lineId),
            New JProperty("Header_Id", hid.ToString()),
            New JProperty("Line_Number", i.ToString()),
            New JProperty("item_num", "WT-" & cat & "-" & (Hash("item:" & doc & i) Mod 1000UI).ToString("000")),
            New JProperty("item_desc", categories(cat - 1) & "部件"),
            New JProperty("ITEM_INV_CATEGORY", "CAT" & cat),
            New JProperty("ITEM_INV_CATE_DESC", categories(cat - 1)),
            New JProperty("category_Type", cat),
            New JProperty("Unit_Of_Measure", "套"),
            New JProperty("Require_Quantity", qty),
            New JProperty("Load_Amount", qty),
            New JProperty("Receive_Amount", If(isSigned, qty, 0)),
            New JProperty("machine_model", "WT" & (2000 + 500 * (Hash("model:" & doc) Mod 3UI))),
            New JProperty("blade_model", "B" & (40 + Hash("blade:" & doc) Mod 20UI)),
            New JProperty("Batch_Number", "P" & DayOf("load:" & doc).ToString("yyyyMMdd")),
            New JProperty("Serial_Number", "SN" & lineId),
            New JProperty("Line_Status_Code", If(isSigned, "SIGNED", "WAITING")))
        If isSigned Then
            o.Add("signMan", rec.User)
            o.Add("signDate", IsoDate(rec.SignDate))
            o.Add("LINE_REMARK", rec.Remark)
        End If
        Return o
    End Function

    ''' <summary>five_sheet/{doc} and sign_time/{doc}: the sheet and all its lines.</summary>
    Private Function FiveSheet(req As StubRequest) As StubReply
        Dim doc = Uri.UnescapeDataString(req.Path.Substring(req.Path.LastIndexOf("/"c) + 1))
        If doc.Length = 0 Then Return StubReply.JsonOf(New With {.success = False, .message = "DOC_NUMBER为空"})
        Dim lines As New JArray(Enumerable.Range(1, LineCount(doc)).Select(Function(i) SheetLine(doc, i)))
        Return StubReply.Json(New JObject(New JProperty("five_sheet", SheetHeader(doc, "")), New JProperty("five_sheets_details", lines)).ToString())
    End Function

    ''' <summary>no_sign: the user's sheets (DOC_NUMBER, or two made from the user) with their unsigned lines.</summary>
    Private Function NoSign(req As StubRequest) As StubReply
        Dim user = req.Q("SIGNIN_USER_NAME")
        Dim docs As New List(Of String)
        If req.Q("DOC_NUMBER").Length > 0 Then
            docs.Add(req.Q("DOC_NUMBER"))
        ElseIf user.Length > 0 Then
            docs.Add("D" & (Hash("doc1:" & user) Mod 1000000UI).ToString("000000"))
            docs.Add("D" & (Hash("doc2:" & user) Mod 1000000UI).ToString("000000"))
        End If
        Dim headers As New JArray, lines As New JArray
        For Each doc In docs
            Dim hid = HeaderIdOf(doc)
            Dim open = Enumerable.Range(1, LineCount(doc)).Where(Function(i) Not signs.ContainsKey(hid * 10 + i)).ToList()
            If open.Count = 0 Then Continue For
            headers.Add(SheetHeader(doc, user))
            For Each i In open
                lines.Add(SheetLine(doc, i))
            Next
        Next
        Return StubReply.Json(New JObject(New JProperty("no_sign_header", headers), New JProperty("no_sign_line", lines)).ToString())
    End Function

    ''' <summary>Checks a sign request; VR_OK when the line may be signed by the user.</summary>
    Private Function Validate(lineText As String, headerText As String, user As String, ByRef lineId As Integer, ByRef headerId As Integer) As Integer
        If Not Integer.TryParse(lineText, lineId) OrElse Not Integer.TryParse(headerText, headerId) Then Return VR_LINE_MISSING
        If lineId \ 10 <> headerId OrElse lineId Mod 10 = 0 Then Return VR_LINE_MISSING
        Dim doc As String = Nothing
        If docOfHeader.TryGetValue(headerId, doc) AndAlso lineId Mod 10 > LineCount(doc) Then Return VR_LINE_MISSING
        If user.Trim().Length = 0 Then Return VR_SIGNER_WRONG
        If signs.ContainsKey(lineId) Then Return VR_ALREADY_SIGNED
        Return VR_OK
    End Function

    Private Function ValidateText(code As Integer) As String
        Select Case code
            Case VR_OK : Return "正常"
            Case VR_LINE_MISSING : Return "装箱单行不存在"
            Case VR_SIGNER_WRONG : Return "现场签收人员设置有误"
            Case VR_ALREADY_SIGNED : Return "已签收不可以重复签收"
            Case Else : Return "没有签收数据"
        End Select
    End Function

    ''' <summary>sign: signs one line for the user; a refused sign is kept for sign_exception.</summary>
    Private Function Sign(req As StubRequest) As StubReply
        Dim lineId, headerId As Integer
        Dim user = req.Q("SIGNIN_USER_NAME")
        Dim code = Validate(req.Q("LINE_ID"), req.Q("HEADER_ID"), user, lineId, headerId)
        Dim trx = Threading.Interlocked.Increment(trxCounter)
        If code = VR_OK Then
            signs(lineId) = New SignRecord With {.HeaderId = headerId, .User = user, .Remark = req.Q("LINE_REMARK"), .SignDate = Now, .TrxId = trx}
        Else
            failures.Enqueue(New SignFailure With {.TrxId = trx, .LineId = lineId, .HeaderId = headerId, .User = user, .SignDate = Now, .Message = ValidateText(code)})
        End If
        Return StubReply.JsonOf(New With {.success = (code = VR_OK), .LMS_LOAD_TRX_ID = trx, .LINE_ID = lineId, .HEADER_ID = headerId,
                                          .Validate_Result = code, .message = ValidateText(code)})
    End Function

    ''' <summary>sign_status: 正常 with signer and date once signed, otherwise why it is not.</summary>
    Private Function SignStatus(req As StubRequest) As StubReply
        Dim lineId, headerId As Integer
        Dim code = Validate(req.Q("LINE_ID"), req.Q("HEADER_ID"), "-", lineId, headerId)
        Dim rec As SignRecord = Nothing
        Dim o As New JObject(New JProperty("Line_Id", req.Q("LINE_ID")), New JProperty("Header_Id", req.Q("HEADER_ID")))
        If code = VR_ALREADY_SIGNED AndAlso signs.TryGetValue(lineId, rec) Then
            o.Add("Validate_Result", VR_OK)
            o.Add("SignIn_Date", IsoDate(rec.SignDate))
            o.Add("SignIn_User_Name", rec.User)
        Else
            o.Add("Validate_Result", If(code = VR_OK, VR_NO_SIGN_DATA, code))
            o.Add("SignIn_User_Name", req.Q("SIGNIN_USER_NAME"))
        End If
        Return StubReply.Json(New JObject(New JProperty("sign_result", o)).ToString())
    End Function

    ''' <summary>sign_result/{lineId}: the ERP processing of a signed line; {"sign_result":{}} when there is none.</summary>
    Private Function SignResult(req As StubRequest) As StubReply
        Dim lineId As Integer
        Dim rec As SignRecord = Nothing
        If Not Integer.TryParse(req.Path.Substring(req.Path.LastIndexOf("/"c) + 1), lineId) OrElse Not signs.TryGetValue(lineId, rec) Then
            Return StubReply.Json("{""sign_result"":{}}")
        End If
        Dim o As New JObject(
            New JProperty("Lms_Load_Trx_Id", rec.TrxId.ToString()),
            New JProperty("Line_Id", lineId.ToString()),
            New JProperty("Header_Id", rec.HeaderId.ToString()),
            New JProperty("Process_Status", "S"),
            New JProperty("Process_Date", IsoDate(rec.SignDate.AddMinutes(1))),
            New JProperty("Process_Message", "签收成功:" & rec.User))
        Return StubReply.Json(New JObject(New JProperty("sign_result", o)).ToString())
    End Function

    ''' <summary>sign_exception: the refused signs of the user.</summary>
    Private Function SignException(req As StubRequest) As StubReply
        Dim user = req.Q("SIGNIN_USER_NAME")
        Dim list As New JArray
        For Each f In failures.Where(Function(x) x.User = user)
            Dim doc As String = ""
            docOfHeader.TryGetValue(f.HeaderId, doc)
            Dim i = f.LineId Mod 10
            list.Add(New JObject(
                New JProperty("LMS_LOAD_TRX_ID", f.TrxId),
                New JProperty("LINE_ID", f.LineId),
                New JProperty("HEADER_ID", f.HeaderId),
                New JProperty("DOC_NUMBER", If(doc, "")),
                New JProperty("LINE_NUMBER", i.ToString()),
                New JProperty("ITEM_NUM", If(String.IsNullOrEmpty(doc), "", SheetLine(doc, i)("item_num").ToString())),
                New JProperty("ITEM_DESC", If(String.IsNullOrEmpty(doc), "", SheetLine(doc, i)("item_desc").ToString())),
                New JProperty("SIGNIN_USER_NAME", f.User),
                New JProperty("SIGNIN_DATE", IsoDate(f.SignDate)),
                New JProperty("PROCESS_STATUS", "E"),
                New JProperty("PROCESS_DATE", IsoDate(f.SignDate)),
                New JProperty("PROCESS_MESSAGE", f.Message),
                New JProperty("RCV_NAME", If(String.IsNullOrEmpty(doc), "", "项目" & (Hash("project:" & doc) Mod 50UI)))))
        Next
        Return StubReply.Json(New JObject(New JProperty("sign_exception", list)).ToString())
    End Function
#End Region

#Region " weather "
    ''' <summary>A coordinate written in the current or the invariant culture.</summary>
    Private Function Coord(s As String, ByRef v As Double) As Boolean
        Return Double.TryParse(s.Replace(","c, "."c), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v)
    End Function

    ''' <summary>createToken: a new token valid for the hour it names.</summary>
    Private Function WeatherToken(req As StubRequest) As StubReply
        Dim token = Hash("token:" & Guid.NewGuid().ToString()).ToString("x8") & Hash(Now.Ticks.ToString()).ToString("x8")
        weatherTokens(token) = Now.AddHours(1)
        Return StubReply.JsonOf(New With {.duration = "3600000", .token = token})
    End Function

    ''' <summary>wf_week: seven days of forecast made from lon/lat; 401 for a token not handed out here.</summary>
    Private Function WeatherWeek(req As StubRequest) As StubReply
        Dim until As Date
        If Not weatherTokens.TryGetValue(req.Q("token"), until) OrElse until < Now Then
            Dim r = StubReply.JsonOf(New With {.code = 401, .message = "token invalid"})
            r.Status = 401
            Return r
        End If
        Dim lon, lat As Double
        If Not Coord(req.Q("lon"), lon) OrElse Not Coord(req.Q("lat"), lat) Then
            Dim r = StubReply.JsonOf(New With {.code = 400, .message = "lon/lat invalid"})
            r.Status = 400
            Return r
        End If
        Dim key = Inv(Math.Round(lon, 2)) & "," & Inv(Math.Round(lat, 2))
        ' colder further from the equator, with a day-to-day swing made from the place and day
        Dim baseT = 30 - Math.Abs(lat) * 0.6
        Dim tMin(6), tMax(6), rhMin(6), rhMax(6), wMin(6), wMax(6), gMin(6), gMax(6), code(6) As Decimal
        Dim starts(6) As ULong
        Dim dirs(6), types(6) As String
        Dim utc0 = New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        For d = 0 To 6
            Dim dk = key & "#" & d
            Dim day = Date.Today.AddDays(d)
            starts(d) = CULng((If(req.Q("isutc") = "1", day, day.ToUniversalTime()) - utc0).TotalMilliseconds)
            Dim t = baseT + Between(dk & "t", -4, 4)
            tMin(d) = CDec(Math.Round(t - 4, 1)) : tMax(d) = CDec(Math.Round(t + 4, 1))
            Dim rh = Between(dk & "rh", 30, 90)
            rhMin(d) = CDec(Math.Round(rh - 10, 0)) : rhMax(d) = CDec(Math.Round(rh + 10, 0))
            Dim w = Between(dk & "w", 0.5, 14)
            wMin(d) = CDec(Math.Round(w * 0.5, 1)) : wMax(d) = CDec(Math.Round(w, 1))
            gMin(d) = Beaufort(w * 0.5) : gMax(d) = Beaufort(w)
            Dim wt = CInt(Hash(dk & "type") Mod CUInt(weatherTypes.Length))
            If wt = 7 AndAlso t > 3 Then wt = 3 ' no snow above freezing
            code(d) = wt
            types(d) = weatherTypes(wt)
            dirs(d) = windDirs(CInt(Hash(dk & "dir") Mod 8UI))
        Next
        Return StubReply.JsonOf(New With {.times_start = starts, .Td2m_min = tMin, .Td2m_max = tMax, .RH2m_min = rhMin, .RH2m_max = rhMax,
                                          .wspd_min = wMin, .wspd_max = wMax, .wspd_gread_min = gMin, .wspd_gread_max = gMax,
                                          .WeatherCode_stat = code, .wdir_cn_stat = dirs, .wea_types_stat = types})
    End Function

    ''' <summary>Wind force (Beaufort) of a speed in m/s.</summary>
    Private Function Beaufort(ms As Double) As Decimal
        Dim limits = {0.3, 1.6, 3.4, 5.5, 8.0, 10.8, 13.9, 17.2, 20.8, 24.5, 28.5, 32.7}
        Dim f = 0
        While f < limits.Length AndAlso ms >= limits(f)
            f += 1
        End While
        Return f
    End Function

    ''' <summary>records/lat=..&amp;lon=../: seven days; on some days one hazard at a level, made from the place and day.</summary>
    Private Function WeatherWarnings(req As StubRequest) As StubReply
        Dim tail = Uri.UnescapeDataString(req.Path.Substring("/warning/v0/general/records/".Length)).TrimEnd("/"c)
        Dim args = Web.HttpUtility.ParseQueryString(tail)
        Dim lat, lon As Double
        If Not Coord(If(args("lat"), ""), lat) OrElse Not Coord(If(args("lon"), ""), lon) Then
            Dim r = StubReply.JsonOf(New With {.code = 400, .message = "lat/lon invalid"})
            r.Status = 400
            Return r
        End If
        Dim key = Inv(Math.Round(lon, 2)) & "," & Inv(Math.Round(lat, 2))
        Dim days As New JArray
        For d = 0 To 6
            Dim day = Date.Today.AddDays(d)
            Dim o As New JObject(New JProperty("times", day.ToString("yyyy-MM-dd")))
            Dim h = Hash(key & "#" & d)
            Dim level = CInt(h Mod 5UI) ' 0: no warning that day
            If level > 0 Then
                Dim hi = CInt((h \ 5UI) Mod CUInt(hazards.Length))
                Dim hazard = hazards(hi)
                Dim startHour = CInt((h \ 75UI) Mod 12UI)
                o.Add(hazard, New JObject(
                    New JProperty("level", level),
                    New JProperty("StartTime", day.AddHours(startHour).ToString("yyyy-MM-dd HH:mm:ss")),
                    New JProperty("EndTime", day.AddHours(startHour + 6 + level).ToString("yyyy-MM-dd HH:mm:ss")),
                    New JProperty("Tip", hazardsZh(hi) & levelsZh(level) & "预警")))
            End If
            days.Add(o)
        Next
        Return StubReply.Json(days.ToString())
    End Function
#End Region
End Module
