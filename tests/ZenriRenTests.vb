Imports System.Net
Imports System.Threading
Imports Newtonsoft.Json
Imports WindowsControlLibrary
Imports WindowsControlLibrary.ZenriRen
Imports WebApiStub

''' <summary>
''' Runs the ZenriRen library against a stub web server shared by every test in the class, and
''' checks its pure data rules and report classes directly. Remote tests use a fresh random document
''' number, and sometimes a fresh user, so the state one test leaves on the server does not disturb
''' another. Manager calls block, so Within runs them on a task and caps the wait. Calls raised as
''' events go through WebApiTests.Await, with the handler attached before the request starts. Tests
''' that repoint a static base URL restore it in Finally, because every later test reads the same
''' address.
''' </summary>
Public Class ZenriRenTests
    Implements IClassFixture(Of WebApiStubFixture)

    ''' <summary>No SQL Server here: nothing listens on port 1, so opening fails at once.</summary>
    Private Const NoSqlServer As String = "Data Source=127.0.0.1,1;Initial Catalog=zenriren;User ID=sa;Password=x;Connect Timeout=2"

    ''' <summary>
    ''' The fixture hands over one server for the whole class, so signatures made by one test are
    ''' still there for the next.
    ''' </summary>
    Private ReadOnly stub As StubServer

    Public Sub New(f As WebApiStubFixture)
        stub = f.Server
    End Sub

    ''' <summary>Runs a blocking manager call, failing the test after 30 s instead of its 3 minutes.</summary>
    Private Shared Function Within(Of T)(f As Func(Of T)) As T
        ' Task.Run with a Func(Of T) yields a Task(Of T), so the manager's return value comes back
        ' typed.
        Dim task = Tasks.Task.Run(f)
        ' Wait returns False on timeout, which fails the assert; if the call threw, Wait rethrows
        ' it wrapped in an AggregateException.
        Assert.True(task.Wait(30000), "the manager did not return")
        Return task.Result
    End Function

    ''' <summary>A one-shot HTTP server on 127.0.0.1 that answers its request with the JSON text null.</summary>
    Private Shared Function NullReplyServer() As String
        ' Port 0 lets the system choose a free port; the real port is read back from LocalEndpoint
        ' after Start.
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Tasks.Task.Run(Sub()
                           Using c = l.AcceptTcpClient(), s = c.GetStream()
                               Dim buf(4095) As Byte
                               ' A single Read takes whatever part of the request has arrived; the
                               ' reply does not depend on its content.
                               s.Read(buf, 0, buf.Length)
                               ' Content-Length 4 is the byte count of the body text null, and
                               ' Connection close ends the exchange after it.
                               Dim reply = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: application/json" & vbCrLf & "Content-Length: 4" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & "null")
                               s.Write(reply, 0, reply.Length)
                           End Using
                           ' Stopping after the first client makes the server answer exactly one
                           ' request.
                           l.Stop()
                       End Sub)
        ' The URL has no trailing slash, so callers append paths that begin with one.
        Return "http://127.0.0.1:" & CType(l.LocalEndpoint, IPEndPoint).Port
    End Function

    Private Shared Function NewDoc() As String
        ' Gives "ZR" plus the first 10 hex digits of a new GUID, 12 characters, so each test asks
        ' for a document no other test has used.
        Return "ZR" & Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function

    ''' <summary>A new document whose sheet has at least two lines, with those lines.</summary>
    Private Function NewDocLines(ByRef doc As String) As List(Of ClassFiveDetailData)
        ' The server decides how many lines a sheet has, so fresh numbers are tried until one has
        ' two lines; doc is left holding that number.
        For tries = 1 To 50
            doc = NewDoc()
            Dim lines = Sheet(doc).five_sheets_details
            If lines.Count >= 2 Then Return lines
        Next
        Throw New InvalidOperationException("no sheet with two lines in 50 tries")
    End Function

    ''' <summary>The sheet the stand-in holds for doc, read through the library's reply class.</summary>
    Private Function Sheet(doc As String) As ClassFiveDataAldaNex
        ' UTF-8 is set so non-ASCII text in the JSON reply decodes correctly.
        Using wc As New WebClient With {.Encoding = System.Text.Encoding.UTF8}
            Return JsonConvert.DeserializeObject(Of ClassFiveDataAldaNex)(wc.DownloadString(stub.BaseUrl & "/satellite/five_sheet/" & doc))
        End Using
    End Function

    Private Shared Function SignLine(lineId As Integer, headerId As String, oa As String) As String
        Dim si As New ClassFiveDataSignInterface
        ' The handler passes the raw reply string to done and is attached before
        ' BatchFiveDataSign, so a reply raised during the call is not missed.
        Return WebApiTests.Await(Of String)(Sub(done)
                                    AddHandler si.recFiveData, Sub(o, recStr) done(recStr)
                                    si.BatchFiveDataSign(lineId.ToString(), headerId, oa, "ok", False, False)
                                End Sub)
    End Function

#Region " five-data interfaces against the stand-in "
    <Fact>
    Public Sub FiveSheet_FetchedThenCarrierLookupNeedsSqlServer()
        Dim doc = NewDoc()
        Dim mgr As New ClassFiveDataInterfaceManager
        ' A connection string pointing at a closed port makes the SQL step fail quickly, so only
        ' the web part of the manager is exercised.
        Dim r = Within(Function() mgr.GetFiveData(doc, False, NoSqlServer, False))
        ' the reply came back; the carrier name step needs SQL Server, so the manager gives Nothing
        Assert.Null(r)
        ' recStr still holds the raw reply after the manager returns Nothing, which lets the test
        ' check what the server sent.
        Dim reply = JsonConvert.DeserializeObject(Of ClassFiveDataAldaNex)(mgr.recStr)
        Assert.Equal(doc, reply.five_sheet.Doc_Number)
        Assert.True(reply.five_sheets_details.Count >= 1)
        ' the line status text sets the line state
        Assert.All(reply.five_sheets_details, Sub(d) Assert.Equal(EnumFiveDataState.未签收状态, d.currentState))
    End Sub

    <Fact>
    Public Sub SignTime_FetchedThenCarrierLookupNeedsSqlServer()
        Dim doc = NewDoc()
        Dim fi As New ClassFiveDataInterfaceWithSignStatus
        Dim got = WebApiTests.Await(Of Object())(Sub(done)
                                         ' The event's two arguments are packed into one array so
                                         ' the single done callback can return both.
                                         AddHandler fi.recFiveData, Sub(o, fdf, recStr) done({fdf, recStr})
                                         fi.GetFiveData(doc, False, NoSqlServer, False)
                                     End Sub)
        Assert.Null(got(0))
        Assert.Contains(doc, CStr(got(1)))
    End Sub

    <Fact>
    Public Sub Unsigned_ListedForUserAndLinesJoinTheirHeaders()
        Dim doc As String = Nothing
        Dim lines = NewDocLines(doc)
        ' Signing the first line as oa1 should remove it from oa1's unsigned list, hence the
        ' expected count of lines.Count - 1.
        SignLine(lines(0).Line_Id, lines(0).Header_Id, "oa1")
        Dim mgr As New ClassUnsignedFiveDataInterfaceManager
        Dim r = Within(Function() mgr.GetUnsignedFiveData("oa1", False, NoSqlServer, doc, False))
        Assert.Null(r) ' carrier names need SQL Server
        ' the rest of the work, as the interface does it after the carrier names
        Dim unsigned = JsonConvert.DeserializeObject(Of ClassFiveDataAldaNexUnsigned)(mgr.recStr)
        ' Lines are attached to their headers here; GetFiveDataByDocNumber below reads the joined
        ' result.
        unsigned.ConvertDetailToFiveData()
        Dim fd = unsigned.GetFiveDataByDocNumber(doc)
        Assert.Equal(lines.Count - 1, fd.FiveDetailDataList.Count)
        Assert.DoesNotContain(fd.FiveDetailDataList, Function(d) d.Line_Id = lines(0).Line_Id)
        ' item number and category swap places when a line joins its header
        Assert.All(fd.FiveDetailDataList, Sub(d) Assert.StartsWith("CAT", d.item_num))
        ' headers come back by document number, highest first
        Dim many As New ClassFiveDataAldaNexUnsigned
        ' Since 17 and 40 share no factor, (k*17) Mod 40 is a permutation of 0 to 39, so the
        ' headers are added in shuffled order: key 0 is k=0, key 1 is k=33 (17*33=561, 561 Mod
        ' 40=1), and so on.
        For Each n In Enumerable.Range(0, 40).OrderBy(Function(k) (k * 17) Mod 40)
            many.no_sign_header.Add(New ClassFiveData With {.Doc_Number = "D" & n.ToString("00")})
        Next
        many.ConvertDetailToFiveData()
        ' Two-digit padding makes string order match numeric order, so the expected order is D39
        ' down to D00.
        Assert.Equal(Enumerable.Range(0, 40).Reverse().Select(Function(k) "D" & k.ToString("00")), many.no_sign_header.Select(Function(h) h.Doc_Number))
    End Sub

    <Fact>
    Public Sub Sign_ThenSignResultProcessed_UnsignedLineGivesK()
        Dim doc = NewDoc()
        Dim lines = Sheet(doc).five_sheets_details
        Dim recStr = SignLine(lines(0).Line_Id, lines(0).Header_Id, "oa2")
        ' The raw sign reply is checked as text for the success flag before the result query is
        ' made.
        Assert.Contains("""success"":true", recStr)

        Dim signed = Within(Function() New ClassFiveDataSignResultInterfaceManager().GetFiveDataSignResult(lines(0).Line_Id.ToString(), False, False))
        Assert.True(signed.success)
        Assert.Equal("S", signed.Process_Status)
        Assert.Equal(lines(0).Header_Id, signed.Header_Id)

        ' This line id is never signed by any test, so the server has no sign result for it.
        Dim other = Within(Function() New ClassFiveDataSignResultInterfaceManager().GetFiveDataSignResult("999999991", False, False))
        Assert.True(other.success)
        Assert.Equal("999999991", other.Line_Id)   ' an empty sign_result takes the asked line id
        Assert.Equal("K", other.Process_Status)
    End Sub

    <Fact>
    Public Sub SignStatus_SignedIsNormal_UnsignedHasNoSignData()
        Dim doc As String = Nothing
        Dim lines = NewDocLines(doc)
        SignLine(lines(0).Line_Id, lines(0).Header_Id, "oa3")
        ' The same user that signed the line asks for its status, so the signer name in the reply
        ' should be oa3.
        Dim s = Within(Function() New ClassFiveDataSignStatusInterfaceManager().GetFiveDataSignStatus(lines(0).Line_Id.ToString(), lines(0).Header_Id, "oa3", False, False))
        Assert.True(s.success)
        Assert.Equal(EnumFiveDataValidateResult.正常, s.Validate_Result)
        Assert.Equal("oa3", s.SignIn_User_Name)

        ' Appending a 9 to a real line id makes an id the test expects to be absent from the
        ' sheet.
        Dim u = Within(Function() New ClassFiveDataSignStatusInterfaceManager().GetFiveDataSignStatus(lines(0).Line_Id.ToString() & "9", lines(0).Header_Id, "oa3", False, False))
        Assert.Equal(EnumFiveDataValidateResult.装箱单行不存在, u.Validate_Result)
        ' The second line of the sheet was never signed, so a status exists for the line but there
        ' is no sign data.
        Dim w = Within(Function() New ClassFiveDataSignStatusInterfaceManager().GetFiveDataSignStatus(lines(1).Line_Id.ToString(), lines(1).Header_Id, "oa3", False, False))
        Assert.Equal(EnumFiveDataValidateResult.没有签收数据, w.Validate_Result)
    End Sub

    <Fact>
    Public Sub SignedFailed_RepeatSignIsListedForTheUser()
        Dim doc = NewDoc()
        ' A user name unique to this test keeps sign failures from other tests out of the list, so
        ' Assert.Single holds.
        Dim oa = "oa" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim lines = Sheet(doc).five_sheets_details
        SignLine(lines(0).Line_Id, lines(0).Header_Id, oa)
        ' Signing the same line twice for the same user is expected to be refused with success
        ' false.
        Assert.Contains("""success"":false", SignLine(lines(0).Line_Id, lines(0).Header_Id, oa))

        Dim r = Within(Function() New ClassSignedFailedFiveDataInterfaceManager().GetSignedFailedFiveData(oa, False, NoSqlServer, False))
        Assert.True(r.success)
        Dim f = Assert.Single(r.sign_exception)
        Assert.Equal(doc, f.DOC_NUMBER)
        Assert.Equal(lines(0).Line_Id, f.LINE_ID)
        ' The failure message is compared with the enum member's name as text.
        Assert.Equal(EnumFiveDataValidateResult.已签收不可以重复签收.ToString(), f.PROCESS_MESSAGE)
    End Sub

    <Fact>
    Public Sub FiveData_ServiceUnreachable_ManagerGivesFailedResult()
        ' FiveDataBaseUrl is shared static state, so it is saved here and restored in Finally even
        ' if an assert fails.
        Dim saved = ClassZenriRenWebApiAddress.FiveDataBaseUrl
        Try
            ' The test expects nothing to listen on the port FreePort gives, so each request fails
            ' to connect.
            ClassZenriRenWebApiAddress.FiveDataBaseUrl = "http://127.0.0.1:" & WebApiStubFixture.FreePort()
            Dim r = Within(Function() New ClassSignedFailedFiveDataInterfaceManager().GetSignedFailedFiveData("oa", False, NoSqlServer, False))
            Assert.False(r.success)
            Dim s = Within(Function() New ClassFiveDataSignStatusInterfaceManager().GetFiveDataSignStatus("1", "1", "oa", False, False))
            Assert.False(s.success)
        Finally
            ClassZenriRenWebApiAddress.FiveDataBaseUrl = saved
        End Try
    End Sub

#End Region

#Region " weather interfaces against the stand-in "
    <Fact>
    Public Sub Weather_TokenThenWeekForecast()
        Dim wm As New ClassZenrirenWeatherManager
        ' InitConnect runs first on the same task because GetWeather needs the token it obtains.
        Dim r = Within(Function()
                           wm.InitConnect()
                           Return wm.GetWeather(120.15D, 30.28D)
                       End Function)
        Assert.True(r.success)
        Assert.Equal(7, r.times_start.Length)
        Assert.Equal(7, r.wea_types_stat.Length)
        ' For each of the seven days the minimum Td2m value must not exceed the maximum.
        For d = 0 To 6
            Assert.True(r.Td2m_min(d) <= r.Td2m_max(d))
        Next
    End Sub

    <Fact>
    Public Sub Weather_UnknownToken_Fails()
        ' An unknown token should give a failed result rather than an exception.
        Dim r = Within(Function() New ClassZenriRenWeatherGetInterface().GetWeather(120.15D, 30.28D, "not-a-token"))
        Assert.False(r.success)

        ' a reply of JSON null is a failure at once, not a three-minute wait
        Dim old = ClassZenriRenWebApiAddress.WeatherBaseUrl
        ' The one-shot server answers the next weather request with null; the old address is
        ' restored in Finally.
        ClassZenriRenWebApiAddress.WeatherBaseUrl = NullReplyServer()
        Try
            Assert.False(Within(Function() New ClassZenriRenWeatherGetInterface().GetWeather(120.15D, 30.28D, "t")).success)
        Finally
            ClassZenriRenWebApiAddress.WeatherBaseUrl = old
        End Try
    End Sub

    <Fact>
    Public Sub Weather_Warnings_WeekAndLevelConfFilter()
        Dim week = Within(Function() New ClassZenrirenWeatherManager().GetYujing(120.15D, 30.28D))
        Assert.True(week.success)
        Assert.Equal(7, week.dailyWeather.Count)
        ' The first of the seven daily entries is expected to be today.
        Assert.Equal(Date.Today, CDate(week.dailyWeather(0).times))
        ' Assert.Single both checks that today has exactly one alert and returns it.
        Dim alert = Assert.Single(week.dailyWeather(0).GetAlertBasics())
        ' today's warning shows in the text, as "dd日HH:mm～HH:mm<type><level>预警"
        Dim typeName = [Enum].GetName(GetType(EnumWeatherYuJingType), alert.yuJingType)
        Assert.Contains(Date.Today.ToString("dd") & "日", week.ToString())
        Assert.Contains(typeName & [Enum].GetName(GetType(EnumWeatherYuJingLevel), alert.level) & "预警", week.ToString())

        ' a conf asking for that type at that level keeps the day; an empty conf keeps nothing
        Dim conf As New ClassZenriRenWeatherYujingLevelConf
        ' A new conf selects no type at any level, so the filter returns Nothing rather than an
        ' empty week.
        Assert.Null(week.GetYujingWeekByYuJingLevelConf(conf))
        ' Looks up the per-level object for the alert's level and sets True on the Boolean
        ' property named after the EnumWeatherYuJingTypeEn member with the same numeric value as
        ' alert.yuJingType, so the two enums must keep matching values.
        CallByName(conf.GetYujingTypeConfByColor(alert.level), [Enum].GetName(GetType(EnumWeatherYuJingTypeEn), alert.yuJingType), CallType.Let, True)
        Dim sub1 = week.GetYujingWeekByYuJingLevelConf(conf)
        Assert.Contains(sub1.dailyWeather, Function(d) d.times = week.dailyWeather(0).times)

        ' a warning list of JSON null is a failure at once, not a three-minute wait
        Dim old = ClassZenriRenWebApiAddress.WeatherWarningBaseUrl
        ClassZenriRenWebApiAddress.WeatherWarningBaseUrl = NullReplyServer()
        Try
            Assert.False(Within(Function() New ClassZenriRenWeatherGetYuJingInterface().GetWeather(120.15D, 30.28D)).success)
        Finally
            ClassZenriRenWebApiAddress.WeatherWarningBaseUrl = old
        End Try
    End Sub
#End Region

#Region " five-data rules "
    <Fact>
    Public Sub FiveData_StatusCodesMapToStates()
        Dim fd As New ClassFiveData
        ' The codes are written in mixed case, so the mapping is expected to ignore case; the
        ' empty code maps to 未知.
        For Each c In {New With {.code = "signed", .state = EnumFiveDataState.签收},
                       New With {.code = "PARTIALLY_SIGNED", .state = EnumFiveDataState.ERP部分签收},
                       New With {.code = "Cancelled", .state = EnumFiveDataState.ERP取消},
                       New With {.code = "WAITING", .state = EnumFiveDataState.未签收状态},
                       New With {.code = "", .state = EnumFiveDataState.未知}}
            fd.Ld_Status_Code = c.code
            Assert.Equal(c.state, fd.GetSignStatusFromStatus())
            ' Each line starts in 在途, which shows whether setting the status code changed the
            ' state.
            Dim d As New ClassFiveDetailData With {.currentState = EnumFiveDataState.在途}
            d.Line_Status_Code = c.code
            ' a blank status code leaves the line state as it was
            Assert.Equal(If(c.code = "", EnumFiveDataState.在途, c.state), d.currentState)
        Next
        ' the header's code is trimmed first
        fd.Ld_Status_Code = " SIGNED "
        Assert.Equal(EnumFiveDataState.签收, fd.GetSignStatusFromStatus())
    End Sub

    <Fact>
    Public Sub FiveData_AllSignedAllUnloadedBigParts()
        Dim fd As New ClassFiveData
        ' With no lines at all, IsAllSigned gives False rather than True.
        Assert.False(fd.IsAllSigned())   ' no lines
        fd.FiveDetailDataList.Add(New ClassFiveDetailData With {.currentState = EnumFiveDataState.签收, .category_Type = 0})
        ' The second line alone has category_Type 4 and Line_Id 7, which IsDaBuJian and
        ' GetFiveDetailDataByLineID are checked against below.
        fd.FiveDetailDataList.Add(New ClassFiveDetailData With {.currentState = EnumFiveDataState.在途, .category_Type = 4, .Line_Id = 7})
        Assert.False(fd.IsAllSigned())
        Assert.False(fd.IsAllUnload())
        Assert.True(fd.IsDaBuJian())
        Assert.Equal(7, fd.GetFiveDetailDataByLineID(7).Line_Id)
        ' Once the only 在途 line reaches 卸货 the document counts as all unloaded; once it reaches 签收
        ' every line is signed.
        fd.FiveDetailDataList(1).currentState = EnumFiveDataState.卸货
        Assert.True(fd.IsAllUnload())
        fd.FiveDetailDataList(1).currentState = EnumFiveDataState.签收
        Assert.True(fd.IsAllSigned())
    End Sub

    <Fact>
    Public Sub FiveData_TextRoundTripKeepsStateAndValidateResult()
        Dim d As New ClassFiveDetailData With {.Line_Id = 31, .Header_Id = "3", .item_desc = "叶片", .Load_Amount = 2,
                                               .currentState = EnumFiveDataState.StationIsLoadOver,
                                               .Validate_Result = EnumFiveDataValidateResult.签收数量不能为0}
        Dim back As New ClassFiveDetailData
        ' ToString joins the fields with commas and FromStr reads them back from index 0, so the
        ' round trip only works while no field contains a comma.
        Assert.True(back.FromStr(d.ToString().Split(","c), 0))
        Assert.Equal(EnumFiveDataState.StationIsLoadOver, back.currentState)
        Assert.Equal(EnumFiveDataValidateResult.签收数量不能为0, back.Validate_Result)
        Assert.Equal(31, back.Line_Id)
        ' Load_Amount is a Single, so the 2 set above comes back as 2.0F.
        Assert.Equal(2.0F, back.Load_Amount)

        Dim fd As New ClassFiveData With {.Doc_Number = "D1", .Gps_Num = " 123 ", .currentState = EnumFiveDataState.在途, .UNLOAD_DESC = "港口"}
        Dim fd2 As New ClassFiveData
        Assert.True(fd2.FromStr(fd.ToString().Split(","c), 0))
        Assert.Equal("D1", fd2.Doc_Number)
        ' The spaces around Gps_Num are dropped somewhere along the text round trip.
        Assert.Equal("123", fd2.Gps_Num)
        Assert.Equal(EnumFiveDataState.在途, fd2.currentState)
        ' RECEIVING_TYPE is expected to come back as the zone type named by UNLOAD_DESC.
        Assert.Equal(Mapx.EnumMapxZoneType.港口, fd2.RECEIVING_TYPE)
        ' An array with too few fields makes FromStr return False instead of throwing.
        Assert.False(fd2.FromStr({"too", "short"}, 0))
    End Sub
#End Region

#Region " report classes "
    <Fact>
    Public Sub DailyReportManager_ReadsTextFile_CollectsBadLines()
        Dim counts = String.Join(",", Enumerable.Range(1, 32))
        Dim path = System.IO.Path.GetTempFileName()
        Try
            ' The good line has 46 fields: 12 leading values, the 32 counts, then 0 and a; the
            ' second line cannot be parsed.
            System.IO.File.WriteAllText(path, "1,P,R,M,B,1,1,1,1,1,1,1," & counts & ",0,a" & vbCrLf & "bad line" & vbCrLf)
            Dim unformat As String = ""
            ' unformat is passed ByRef and collects the lines that could not be parsed, while the
            ' list holds only the parsed rows.
            Dim list = New ClassZenriRenDailyReportManager().GetZenrirenDailyReportFromTxtFile(path, unformat, False)
            Assert.Single(list)
            Assert.Contains("bad line", unformat)
        Finally
            ' Deleting in Finally removes the temp file even when an assert fails.
            System.IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub YearReport_TextRoundTrip()
        Dim contract As New ClassZenriRenContract With {.contractSn = 4, .project_no = "P4", .Rcv_Name = "R", .machine_model = "M", .blade_model = "B", .quantity = 9}
        Dim y As New ClassZenriRenYearReport
        Assert.True(y.InitFromContract(contract))
        y.currentYearPlanQty = 12 : y.lastYearArriveQty = 3 : y.YearSn = 77
        Dim back As New ClassZenriRenYearReport
        Assert.True(back.FromStr(y.ToStr().Split(","c), 0))
        ' The report's date is expected to be the current year as text, set during
        ' InitFromContract.
        Assert.Equal(Now.Year.ToString(), back.YearReportDate)
        Assert.Equal(12, back.currentYearPlanQty)
        Assert.Equal(4, back.contractSn)
        Assert.Equal(77, back.YearSn)
        Assert.Equal("P4", back.project_no)
    End Sub

    <Fact>
    Public Sub Project_NewProjectStatusIsLatest()
        Dim p As New ClassZenriRenProject
        ' A project with no status set reports 最新项目.
        Assert.Equal(EnumZenriRenProjectStatus.最新项目, p.ProjectStatus())
        p.status = "在建项目"
        Assert.Equal(EnumZenriRenProjectStatus.在建项目, p.ProjectStatus())
    End Sub

    <Fact>
    Public Sub Contract_FromModelNumber_AndCountsAndCategory()
        Dim g As New ClassGodlwindContractAldaNex With {.MODEL_NUMBER = "B45/WT2000", .PROJECT_NAME = "风场", .PROJECT_NUMBER = "P1", .QUANTITY = 3}
        ' MODEL_NUMBER is split at the slash: the part before it becomes blade_model and the part
        ' after it becomes machine_model.
        Dim c = g.ToZenrirenContract()
        Assert.Equal("B45", c.blade_model)
        Assert.Equal("WT2000", c.machine_model)
        g.MODEL_NUMBER = "B45"
        Dim c2 = g.ToZenrirenContract()
        ' With no slash in MODEL_NUMBER, blade_model comes out empty.
        Assert.Equal("", c2.blade_model)

        Dim counts As New ClassZenrirenTransitCategoryCountReports With {.bladeCount = 3, .motorCount = 1, .rotorCount = 1, .turbinCount = 2, .totalCount = 100}
        ' totalCount is expected to read as the sum of the four counts, 3+1+1+2=7, even though 100
        ' was assigned to it.
        Assert.Equal(7, counts.totalCount)

        Dim ct As New ClassZenrirenCategoryType
        ct.FromZenriRenCategory(New ClassZenriRenCategory With {.category_name = "自定义", .category_Type = 4})
        ' For category_Type 4 the description is 叶片 whatever name is given, while type 9 keeps the
        ' name it was given.
        Assert.Equal("叶片", ct.category_des)
        ct.FromZenriRenCategory(New ClassZenriRenCategory With {.category_name = "自定义", .category_Type = 9})
        Assert.Equal("自定义", ct.category_des)
    End Sub
#End Region
End Class
