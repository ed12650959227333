Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports WindowsControlLibrary
Imports WindowsControlLibrary.BaiduApi
Imports WebApiStub

''' <summary>
''' Starts the web API stand-in (stubs/WebApiStub) on 127.0.0.1 once and points every client's
''' address setting at it (the ZenriRen five-data and weather ones too).
''' </summary>
Public Class WebApiStubFixture
    Implements IDisposable
    ''' <summary>
    ''' Through IClassFixture one instance is made for all the tests in WebApiTests, so they all
    ''' share this server.
    ''' </summary>
    Public ReadOnly Server As StubServer

    ''' <summary>
    ''' Port 0 lets the system pick a free loopback port. The listener is stopped so that the stub
    ''' server can take it.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    Public Sub New()
        ' Two free ports are taken; the server then exposes both BaseUrl and FtpBaseUrl.
        Server = StubServer.Start(FreePort(), FreePort())
        Dim b = Server.BaseUrl
        ' These address settings are Shared, so each change holds for the whole process until it
        ' is set again. For that reason ConvertIP2Addr's test puts BaseUrl back in Finally.
        ClassBaiduAPI.BaseUrl = b
        ClassBaiduVoiceInterfaceManager.TokenUrl = b & "/oauth/2.0/token"
        ClassBaiduVoiceInterfaceManager.VoiceUrl = b & "/server_api"
        Mapabc.ClassMapAbcApi.MapAbcBaseUrl = b
        GaoDe.ClassGetGaoDeAddrSync.GaoDeBaseUrl = b
        Sogou.ClassSogouApi.BaseUrl = b
        QQApi.ClassQQApi.BaseUrl = b
        ClassGoogleAddrManager.GoogleApisBaseUrl = b
        ClassGoogleAddrManager.GoogleMapsBaseUrl = b
        ClassCellIDLoc.BaseUrl = b
        LcqxtSms.ClassLcqxtSmsAsync.BaseUrl = b
        ObsetSms.ClassObsetSmsAsync.BaseUrl = b
        ClassHighWayBlockInfoManager.BaseUrl = b
        ClassMyAutoUpdate.FtpBase = Server.FtpBaseUrl
        ' ZJXL is given only host:port, so its scheme must be http to reach the stub server.
        ZJXL.ClassZJXLManager.Scheme = "http"
        ZenriRen.ClassZenriRenWebApiAddress.FiveDataBaseUrl = b
        ZenriRen.ClassZenriRenWebApiAddress.WeatherBaseUrl = b
        ZenriRen.ClassZenriRenWebApiAddress.WeatherWarningBaseUrl = b
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server stops once all of the class's tests have run.
        Server.Stop()
    End Sub
End Class

Public Class WebApiTests
    Implements IClassFixture(Of WebApiStubFixture)
    Private ReadOnly stub As StubServer

    Public Sub New(f As WebApiStubFixture)
        stub = f.Server
    End Sub

    ''' <summary>Runs start, then waits up to 15 s for the first event it reports through done.</summary>
    Friend Shared Function Await(Of T)(start As Action(Of Action(Of T))) As T
        ' Only the first reported value is kept: once ev is set, later calls to done are ignored.
        ' If nothing arrives within 15000 ms, the assertion fails.
        Dim got As T = Nothing
        Dim ev As New ManualResetEventSlim(False)
        start(Sub(v)
                  If Not ev.IsSet Then got = v : ev.Set()
              End Sub)
        Assert.True(ev.Wait(15000), "no event from the client")
        Return got
    End Function

    <Fact>
    Public Sub Baidu_ReverseGeocode_PlaceSearch_IpLocation()
        Dim api As New ClassBaiduAPI
        ' The handler is added before the request is made, so a quick reply cannot be missed.
        Dim addr = Await(Of Object())(Sub(done)
                                          AddHandler api.recBaiduAddr, Sub(o, a, lng, lat) done({a, lng, lat})
                                          api.GetBaiDuAddr(120.15, 30.28, "key")
                                      End Sub)
        Dim rsp = CType(addr(0), ClassBaiduGeocoderSearchResponse)
        Assert.Equal("OK", rsp.status)
        Assert.StartsWith("经度", rsp.result.formatted_address)
        Assert.False(String.IsNullOrEmpty(rsp.result.addressComponent.city))
        Assert.Equal(120.15, CDbl(addr(1)))   ' the event reports the caller's coordinates
        Assert.Equal(30.28, CDbl(addr(2)))

        Dim place = Await(Of Object())(Sub(done)
                                           AddHandler api.recBaiduJsonAddr, Sub(o, r, q) done({r, q})
                                           api.GetBaiduCoord("西湖", "key")
                                       End Sub)
        Dim pr = CType(place(0), ClassBaiduGeocoderJsonResponse)
        Assert.Equal("西湖", place(1))
        Assert.Equal("0", pr.status)
        Assert.Equal("西湖", pr.results(0).name)
        ' total must equal the number of results returned.
        Assert.Equal(pr.total, pr.results.Count)

        ' This is the synchronous form. It returns a point whose Tag is the IP and whose X lies
        ' between 73 and 135.
        Dim mp = api.ConvertIp2AddrSyn("key", "1.2.3.4")
        Assert.Equal("IP1.2.3.4所在地", mp.PtName)
        Assert.Equal("1.2.3.4", mp.Tag)
        Assert.InRange(CDbl(mp.X), 73, 135)
        Assert.Null(api.ConvertIp2AddrSyn("", "1.2.3.4"))          ' nonzero status gives Nothing
        ' The stand-in's QQ geocoder answers a request without key with status 311, above a byte.
        ClassBaiduAPI.BaseUrl = stub.BaseUrl & "/ws/geocoder/v1?to="
        ' Finally puts BaseUrl back, so the later tests reach the normal paths.
        Try
            Dim failed = Await(Of Object())(Sub(done)
                                                AddHandler api.recBaiduIp2Addr, Sub(o, p, st, t) done({p, st})
                                                api.ConvertIP2Addr("key", "1.2.3.4")
                                            End Sub)
            ' The failure is reported as no point with 失败.
            Assert.Equal({Nothing, CObj(EnumACKResult.失败)}, failed)
        Finally
            ClassBaiduAPI.BaseUrl = stub.BaseUrl
        End Try
    End Sub

    <Fact>
    Public Sub BaiduVoice_TokenThenTranscription_AndRefusalReadThroughErrEnum()
        Dim voice As New ClassBaiduVoiceInterfaceManager("apiKey", "secretKey")
        ' InitConnect fetches the token from TokenUrl before any conversion.
        voice.InitConnect()
        ' 16000 bytes of 16-bit PCM at 8000 Hz are 8000 samples, or 1.0 s, and the result text
        ' reports exactly that.
        Dim r = voice.BatchVoiceConvert(EnumBaiduVoiceFormat.pcm, 8000, New Byte(15999) {})
        Assert.True(r.success)
        Assert.Equal(0, r.err_no)
        Assert.StartsWith("16000字节pcm音频8000Hz约1.0秒", r.result(0))

        ' Without a secret no token is had, and the service refuses the request.
        Dim refused As New ClassBaiduVoiceInterfaceManager("apiKey", "")
        refused.InitConnect()
        Dim e = refused.BatchVoiceConvert(EnumBaiduVoiceFormat.pcm, 8000, New Byte(99) {})
        Assert.False(e.success)
        ' A refusal's err_no must be one of EnumVoiceErrMsg's values, so its name can be read from
        ' the enum.
        Assert.True([Enum].IsDefined(GetType(EnumVoiceErrMsg), e.err_no))
        Assert.Equal("验证失败", [Enum].GetName(GetType(EnumVoiceErrMsg), e.err_no))
    End Sub

    <Fact>
    Public Sub MapabcSogouQQ_ReverseGeocoding()
        Dim mapabc As New Mapabc.ClassMapAbcApi("key")
        Dim m = Await(Of Object())(Sub(done)
                                       ' Only the result, the longitude and the text are passed
                                       ' on; the latitude is dropped.
                                       AddHandler mapabc.recMapAbcAddr, Sub(o, r, lng, lat, txt) done({r, lng, txt})
                                       mapabc.GetMapAbcAddr(120.15, 30.28, 0)
                                   End Sub)
        Assert.Equal(1, CType(m(0), Mapabc.MapAbcAddrResult).count)
        Assert.Equal(120.15, CDbl(m(1)))
        Assert.StartsWith("省12市120区", CStr(m(2)))

        Dim sogou As New Sogou.ClassSogouApi("key")
        Dim s = Await(Of Object())(Sub(done)
                                       AddHandler sogou.recSogouAddr, Sub(o, r, lng, lat, a) done({r, lng, a})
                                       sogou.GetSogouAddr(120.15, 30.28)
                                   End Sub)
        Assert.Equal("ok", CType(s(0), Sogou.SogouAddrResult).status)
        Assert.Equal(120.15, CDbl(s(1)))
        Assert.StartsWith("省12 市120 区", CStr(s(2)))

        Dim qq As New QQApi.ClassQQApi("key")
        Dim q = Await(Of Object())(Sub(done)
                                       AddHandler qq.recQQAddr, Sub(o, r, lng, lat, a) done({r, a})
                                       qq.GetQQAddr(120.15, 30.28)
                                   End Sub)
        Assert.Equal(0, CType(q(0), QQApi.qqAddrResult).status)
        Assert.Contains("千米", CStr(q(1)))
        Assert.Contains(" 离点", CStr(q(1)))
    End Sub

    <Fact>
    Public Sub GaoDe_ReverseGeocode_GivesTheAddressAndNearestRoad()
        ' GetAddr blocks until the reply has been parsed.
        Dim r = New GaoDe.ClassGetGaoDeAddrSync().GetAddr("key", 120.15, 30.28, 0)
        Assert.Equal("OK", r.info)
        Assert.StartsWith("省12市120区", r.regeocode.formatted_address)
        Assert.StartsWith("路302东", r.regeocode.roads(0).ToString)
    End Sub

    <Fact>
    Public Sub GoogleAndCellId_Lookups()
        Dim google As New ClassGoogleAddrManager
        Dim byPlace = Await(Of ClassAddrResult)(Sub(done)
                                                    AddHandler google.FindResult_Arrival, Sub(o, r) done(r)
                                                    google.GetAddr("杭州")
                                                End Sub)
        Assert.True(byPlace.IsFind)
        Assert.Equal("杭州", byPlace.Details)
        Assert.InRange(byPlace.Lat, 20.0F, 45.0F)

        ' A fresh manager keeps the first handler from seeing the second reply.
        Dim google2 As New ClassGoogleAddrManager
        Dim byPoint = Await(Of ClassAddrResult)(Sub(done)
                                                    AddHandler google2.FindResult_Arrival, Sub(o, r) done(r)
                                                    google2.GetAddr(120.15F, 30.28F)
                                                End Sub)
        Assert.True(byPoint.IsFind)
        Assert.Equal(2, byPoint.Total)
        Assert.StartsWith("省12市120", byPoint.Details)

        Dim cell As New ClassCellIDLoc
        Dim found = Await(Of ClassCellIDLocJson)(Sub(done)
                                                     AddHandler cell.RecLacCell, Sub(o, j) done(j)
                                                     cell.GetLoc("4301", "12345", "token")
                                                 End Sub)
        Assert.Equal(EnumClassCellIdLoc.成功, found.SrvError)
        ' The reply echoes back the cell id that was asked for.
        Assert.Equal(12345UI, found.cell_id)
        Assert.InRange(found.lat, 20, 45)

        ' A cell the service does not know is remembered and not asked again.
        Dim cell2 As New ClassCellIDLoc
        ' events counts how many times RecLacCell is raised. Interlocked is used because the event
        ' may come on another thread.
        Dim events As Integer = 0
        Dim missing = Await(Of ClassCellIDLocJson)(Sub(done)
                                                       AddHandler cell2.RecLacCell, Sub(o, j)
                                                                                        Interlocked.Increment(events)
                                                                                        done(j)
                                                                                    End Sub
                                                       cell2.GetLoc("4301", "12340", "token")
                                                   End Sub)
        Assert.Equal(EnumClassCellIdLoc.未查询到结果, missing.SrvError)
        ' The same unknown cell is asked for again; it must raise no second event.
        cell2.GetLoc("4301", "12340", "token")
        ' The 500 ms wait gives any second event time to arrive before the count is checked.
        Thread.Sleep(500)
        Assert.Equal(1, events)
    End Sub

    <Fact>
    Public Sub SmsSenders_ReportTheGatewayAnswer()
        Dim lcqxt As New LcqxtSms.ClassLcqxtSmsManager
        ' Two numbers joined by a comma give successCounts 2.
        Dim r = lcqxt.SendSms("1", "account", "pwd", "13800000001,13800000002", "测试短信", Nothing)
        Assert.Equal("Success", r.returnstatus)
        Assert.Equal(2, r.successCounts)

        Dim obset As New ObsetSms.ClassObsetSmsManager
        Assert.StartsWith("1,", obset.SendSms("corp", "login", "pwd", "13800000001", "测试短信", Nothing))
    End Sub

    <Fact>
    Public Sub HighwayBlockInfo_ListThenEveryDetail()
        Dim hw As New ClassHighWayBlockInfoManager("")   ' no database here: the insert only logs
        Dim sender As Object = Nothing
        ' The event's sender is the list of blocks that was fetched first.
        Dim details = Await(Of List(Of ClassHighWayBlockDetailInfo))(Sub(done)
                                                                         AddHandler hw.recHighWayTotalDetailInfo, Sub(o, l, js)
                                                                                                                      sender = o
                                                                                                                      done(l)
                                                                                                                  End Sub
                                                                         hw.BatchGetHighWayInfo()
                                                                     End Sub)
        Dim blocks = CType(sender, List(Of ClassHighWayBlockInfo))
        Assert.InRange(blocks.Count, 2, 4)
        ' The details come back in the same order as the blocks.
        Assert.Equal(blocks.Select(Function(b) b.block_id), details.Select(Function(d) d.block_id))
        Assert.All(details, Sub(d) Assert.Equal("施工" & d.id, d.block_reason))
        Assert.True(blocks(0).lng > 0 AndAlso blocks(0).StartTimeDate.Date = Date.Today)
        ' A detail reply with no record (the stand-in's answer to an empty id) still leads on to
        ' the next block: through the shared counter, every block is asked for and stored again.
        Dim again = Await(Of List(Of ClassHighWayBlockDetailInfo))(Sub(done)
                                                                       AddHandler hw.recHighWayTotalDetailInfo, Sub(o, l, js) done(l)
                                                                       ' An empty id still walks through every block again.
                                                                       hw.BatchGetHighWayDetailInfo("")
                                                                   End Sub)
        Assert.Equal(blocks.Select(Function(b) b.block_id), again.Select(Function(d) d.block_id))
    End Sub

    <Fact>
    Public Sub AutoUpdate_ListsTheUpdateDirectory()
        ' (The downloads go through My.Computer.Network.DownloadFile with its progress dialog, which
        ' Mono's Visual Basic runtime cannot show, so only the listing is run here.)
        Dim up As New ClassMyAutoUpdate
        ' This is the file list of the update directory for carA.
        Dim files = up.GetFtpFileList("carA", "pwd")
        Assert.Equal({"carA.ini", "update.ini"}, files)
    End Sub

    <Fact>
    Public Sub HttpImage_FetchedThroughSyncWrapper()
        ' Three in a row: each response must be closed, or the third waits for a free connection.
        For k As Integer = 1 To 3
            ' A new wrapper on each turn; the three calls still share the connection limit.
            Dim img = New ClassGetHttpImageSync().GetTips(stub.BaseUrl & "/image/tips.png?w=40&h=20")
            Assert.NotNull(img)
            Assert.Equal(New Drawing.Size(40, 20), img.Size)
        Next
    End Sub

    <Fact>
    Public Sub HttpImage_EachCallGetsOnlyItsOwnImage()
        ' One wrapper serves all three calls, so any image carried over from a previous call would
        ' show.
        Dim sync As New ClassGetHttpImageSync
        ' A request that fails after one that succeeded gives no image, not the earlier one.
        Assert.NotNull(sync.GetTips(stub.BaseUrl & "/image/tips.png?w=40&h=20"))
        Assert.Null(sync.GetTips(stub.BaseUrl & "/missing.png"))
        ' A reply that comes after its call has timed out is not taken as the next call's image.
        Dim late = New WebClient().DownloadData(stub.BaseUrl & "/image/late.png?w=50&h=50")
        Dim slow As New TcpListener(IPAddress.Loopback, 0)
        slow.Start()
        Dim sent As New ManualResetEventSlim
        ' This bare TCP server reads the request headers up to the blank line, then waits 11 s
        ' before answering. That is long enough for GetTips to give up first, as the Null check
        ' below shows.
        Dim server As New Thread(Sub()
                                     Using c = slow.AcceptTcpClient(), s = c.GetStream(), r As New IO.StreamReader(s)
                                         Do While r.ReadLine() <> ""
                                         Loop
                                         Thread.Sleep(11000)
                                         Dim head = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: image/png" & vbCrLf &
                                                                                 "Content-Length: " & late.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                                         s.Write(head, 0, head.Length)
                                         s.Write(late, 0, late.Length)
                                     End Using
                                     sent.Set()
                                 End Sub) With {.IsBackground = True}
        server.Start()
        Assert.Null(sync.GetTips("http://127.0.0.1:" & CType(slow.LocalEndpoint, IPEndPoint).Port & "/slow.png"))
        ' Once the late reply is out, the 2 s pause lets it land before the next call.
        Assert.True(sent.Wait(5000))
        Thread.Sleep(2000)
        slow.Stop()
        ' The next call must give its own 30x10 image, not the late 50x50 one.
        Dim own = sync.GetTips(stub.BaseUrl & "/image/tips.png?w=30&h=10")
        Assert.NotNull(own)
        Assert.Equal(New Drawing.Size(30, 10), own.Size)
    End Sub

    <Fact>
    Public Sub ZJXL_LoginThenPosition_AndRefusedToken()
        ' The manager gets only host:port; the fixture has set the scheme.
        Dim server = "127.0.0.1:" & stub.Port
        Dim zj As New ZJXL.ClassZJXLManager(server, "user", "pwd", "client")
        Dim pos = zj.GetLastestPositionSingleCar("浙A12345")
        Assert.Equal(ZJXL.EnumLoginResult.接口执行成功, pos.status)
        Assert.Equal("浙A12345", pos.result.Vno)
        Assert.InRange(pos.result.lat, 28D, 31.1D)

        ' A refused login leaves no token: the query reports 令牌失效 and keeps the raw reply.
        Dim bad As New ZJXL.ClassZJXLManager(server, "user", "", "client")
        Dim refused = bad.GetLastestPositionSingleCar("浙A12345")
        Assert.Equal(ZJXL.EnumLoginResult.令牌失效, refused.status)
        ' resultStr keeps the service's raw reply text.
        Assert.Contains("1016", refused.resultStr)
    End Sub
End Class
