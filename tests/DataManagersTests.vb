Imports System.Data
Imports System.IO
Imports ClosedXML.Excel
Imports WindowsControlLibrary

''' <summary>
''' What the root data managers compute without SQL Server (no server can be had here, so their
''' queries and bulk copies are not run): a report's pairs and sums over rows held in memory, the
''' grid's row map, and the Excel export of a report.
''' </summary>
Public Class DataManagersTests

    ''' <summary>
    ''' Builds one flow-meter record, always for vehicle 7, the same number the text records below
    ''' carry in field 1; a and b go to oils A and B.
    ''' </summary>
    Private Shared Function Llj(ByVal t As Date, ByVal powerOn As EnumIsPowerOn, ByVal a As Single, ByVal b As Single, ByVal dist As Double) As ClassLiuLiangJi
        Dim r As New ClassLiuLiangJi
        r.VehicleSN = 7
        r.SystemTime = t
        r.IsPowerOn = powerOn
        r.POilA = a
        r.POilB = b
        r.Distance = dist
        Return r
    End Function

    <Fact>
    Public Sub FlowMeterRecordsPairIgnitionOnWithOffAndSumTheTripOil()
        ' The records follow t0 at 10-minute steps, so the paired on at 8:10 and off at 8:20 are
        ' 600 s apart.
        Dim t0 As New Date(2026, 3, 1, 8, 0, 0)
        Dim m As New ClassLiuLiangJiReportManager
        ' on, on, off, off: the lone first on and the last off are orphans, the middle two a pair.
        m.BatchLiuLiangJi(New List(Of ClassLiuLiangJi) From {
            Llj(t0, EnumIsPowerOn.点火, 90, 0, 0),
            Llj(t0.AddMinutes(10), EnumIsPowerOn.点火, 100, 0, 1000),
            Llj(t0.AddMinutes(20), EnumIsPowerOn.熄火, 110, 2, 4000),
            Llj(t0.AddMinutes(30), EnumIsPowerOn.熄火, 110, 2, 4000)})

        ' One pair comes from the 8:10 on and the 8:20 off. The 8:00 on meets another on before
        ' any off, and the 8:30 off has no on left before it, so both go to the orphan list.
        Assert.Equal(1, m.liuLiangJiReportList.Count)
        Assert.Equal(2, m.liuLiangJiOrphantReportList.Count)
        Dim trip = m.liuLiangJiReportList(0)
        ' The expected 8 is the rise of oil A less the rise of oil B across the pair: (110 − 100)
        ' − (2 − 0) = 8.
        Assert.Equal(8.0, trip.InTimeOil)
        Assert.Equal(600, trip.TotalTime)
        ' Distance goes from 1000 to 4000, and 3.0 is that rise of 3000 divided by 1000.
        Assert.Equal(3.0, trip.TotalDistance)
        ' Each orphan keeps the side it lacks as Nothing: the lone on has no end record and the
        ' lone off no previous one.
        Assert.Null(m.liuLiangJiOrphantReportList(0).EndLiuLiangJi)
        Assert.Null(m.liuLiangJiOrphantReportList(1).PreLiuLiangJi)

        ' The meter's text records: fields 0 to 15 as ClassSendMsg reads them (1 the vehicle, 13
        ' the ignition), then oils A to D.
        m.BatchRecLiuLiangJi("0*7*127.0.0.1*13800001111*1*2026-03-01 08:00:00*116.1*39.9*30*90*1*60*0*1*5000*25.5*100*0*0*0")
        ' The same vehicle ten minutes later, with field 13 now 0 (ignition off) and oils 110 and
        ' 2 against 100 and 0. The pair again gives (110 − 100) − (2 − 0) = 8.
        m.BatchRecLiuLiangJi("0*7*127.0.0.1*13800001111*2*2026-03-01 08:10:00*116.1*39.9*30*90*1*60*0*0*5000*25.5*110*2*0*0")
        ' Pairs the text records gathered for vehicle 7 by BatchRecLiuLiangJi.
        m.BatchLiuLiangJi(7)
        ' Assert.Single also requires the list to hold this pair alone, so the pair from the
        ' earlier batch must not remain beside it.
        Assert.Equal(8.0, Assert.Single(m.liuLiangJiReportList).InTimeOil)
    End Sub

    <Fact>
    Public Sub AccManagerCountsEachEndOfIgnitionOnAndOff()
        ' off, on, off, on, off: two ends of ignition-off and two of ignition-on, counted 1 and 2.
        Dim m As New ClassACCReportManager(True)
        ' Minutes 0 to 4 alternate, with even minutes 熄火 and odd minutes 点火, which gives off, on,
        ' off, on, off for terminal t1.
        For i = 0 To 4
            m.Add(New ClassSendMsg With {.MyTerminalID = "t1", .MyRecDate = New Date(2026, 3, 1, 8, i, 0),
                                         .IsPowerOn = If(i Mod 2 = 0, EnumIsPowerOn.熄火, EnumIsPowerOn.点火)}, Nothing)
        Next
        ' Each listed end carries its running count in CurExtendInfo, so the two off ends read 1
        ' and 2 in the order added, and the on ends the same.
        Assert.Equal({1, 2}, m.ACCPowerOffList.Select(Function(r) r.CurExtendInfo.AccPowerOffCount).ToArray())
        Assert.Equal({1, 2}, m.ACCPowerOnList.Select(Function(r) r.CurExtendInfo.AccPowerOnCount).ToArray())
    End Sub

    <Fact>
    Public Sub LoadOnManagerTimesAStateFromItsFirstReport()
        ' Loaded at 8:00, 8:01 and 8:02, empty at 8:03: the loaded state lasted 180 s.
        Dim m As New ClassLoadOnReportManager(True)
        Dim sm As ClassSendMsg = Nothing
        ' Minutes 0, 1 and 2 report 正转 and minute 3 reports 反转; sm holds the last message after
        ' the loop.
        For i = 0 To 3
            sm = New ClassSendMsg With {.MyTerminalID = "t1", .MyRecDate = New Date(2026, 3, 1, 8, i, 0),
                                        .IsLoadOn = If(i < 3, EnumLoadOnState.正转, EnumLoadOnState.反转)}
            m.Add(sm)
            ' At 8:02 the state has run 120 s since its first report at 8:00, and the message just
            ' added carries that time.
            If i = 2 Then Assert.Equal(120.0, sm.CurLoadOnTime)
        Next
        ' The change at 8:03 closes the state on the message that ended it: 8:03 − 8:00 = 180 s.
        Assert.Equal(180.0, sm.LastLoadOnTime)
    End Sub

    <Fact>
    Public Sub GridRowMapFollowsTheTableAndCountsOnlyOnlineChanges()
        ' The two columns give each terminal id its row: t1 is row 0 and t2 is row 1.
        Dim dt As New DataTable
        dt.Columns.Add("ColumnTerminalID", GetType(String))
        dt.Columns.Add("colVehicleName", GetType(String))
        dt.Rows.Add("t1", "A1001")
        dt.Rows.Add("t2", "A1002")
        Dim m As New ClassDatagridDispRowManager
        Dim counts As New List(Of Integer)
        ' Only the online count n of each event is kept, so counts lists the counts in the order
        ' the events came.
        AddHandler m.onlineCountEvent, Sub(s, n, st, tid) counts.Add(n)

        m.Sort(dt)
        ' An id that is not in the table gives -1.
        Assert.Equal(1, m.GetRowNum("t2"))
        Assert.Equal(-1, m.GetRowNum("t9"))

        ' t2 online gives 1, and the same state again raises no event. t1 online then gives 2, and
        ' t2 offline brings it back to 1, hence {1, 2, 1}.
        m.UpdateOnline("t2", "在线")
        m.UpdateOnline("t2", "在线")
        m.UpdateOnline("t1", "在线")
        m.UpdateOnline("t2", "离线")
        Assert.Equal({1, 2, 1}, counts.ToArray())
        ' Removing an offline terminal leaves the count alone.
        m.Remove("t2")
        ' With t2 gone, t1 going offline drops the count from 1 to 0.
        m.UpdateOnline("t1", "离线")
        Assert.Equal(0, counts.Last())
    End Sub

    <Fact>
    Public Sub InfoPointNetworksKeepEveryLinkedPointInLinkOrder()
        ' P builds one point from its network number, its own number and the number of the point
        ' it leads to; B, D and X2 have no next number.
        Dim P = Function(g As String, no As String, nxt As String) New ClassInfoPoint With {.guanWangNo = g, .jingBianHao = no, .nextJings = nxt}
        ' G1: two separate links A>B and C>D. G2: Y's downstream "X12" is no point, and only holds "X1" as text.
        Dim nets = New ClassInfoPointManager().GetGuanWangRoadListFromMemory({P("G1", "A", "B"), P("G1", "B", ""), P("G1", "C", "D"),
            P("G1", "D", ""), P("G2", "X1", "X2"), P("G2", "X2", ""), P("G2", "Y", "X12")})
        ' G1 keeps all four points, each link in its own order: A before B and C before D.
        Assert.Equal({"A", "B", "C", "D"}, nets("G1").Select(Function(ip) ip.jingBianHao).ToArray())
        ' Y must be left out of G2 even though "X12" contains "X1" as text.
        Assert.Equal({"X1", "X2"}, nets("G2").Select(Function(ip) ip.jingBianHao).ToArray())
    End Sub

    <Fact>
    Public Sub PLZManagerDoesNotOverwriteALineFileItCannotRead()
        Dim plz As New ClassPLZManager
        ' The line file's path comes from the manager itself, so the test works on the real file
        ' and puts it back in Finally.
        Dim xml As String = plz.GetxmlFile(Mapx.EnumMapxObjectType.Line)
        ' before is Nothing when no file existed, and Finally then deletes the file rather than
        ' rewriting it.
        Dim before As String = If(File.Exists(xml), File.ReadAllText(xml), Nothing)
        Try
            ' Deleting first means the next save starts from no file, so it writes one holding
            ' line L1 alone.
            File.Delete(xml)
            plz.SaveLineToXmlFile(New Mapx.MMLine With {.sn = 1, .infoName = "L1"}, "", Mapx.EnumMapxObjectType.Line)
            ' The file as another save leaves it half written: it cannot be read now.
            Dim half As String = File.ReadAllText(xml)
            ' Keeping half the text cuts the XML short, so the file can no longer be read as a
            ' whole.
            half = half.Substring(0, half.Length \ 2)
            File.WriteAllText(xml, half)
            Dim saved As Integer = 0
            AddHandler plz.SaveLineToXmlFileOK, Sub(s, t) saved += 1
            plz.SaveLineToXmlFile(New Mapx.MMLine With {.sn = 2, .infoName = "L2"}, "", Mapx.EnumMapxObjectType.Line)
            ' The second save must leave the half file exactly as it was and raise no
            ' SaveLineToXmlFileOK event.
            Assert.Equal(half, File.ReadAllText(xml))
            Assert.Equal(0, saved)
        Finally
            If before Is Nothing Then File.Delete(xml) Else File.WriteAllText(xml, before)
        End Try
    End Sub

    <Fact>
    Public Sub GateParsesTheCommandStringsTheCommandBuilderWritesAndAcksThem()
        Dim gate As New ClassNormalGate
        Dim cut As New List(Of EnumCmdCutMode)
        Dim acks As New List(Of String)
        AddHandler gate.RecCommCmdCut, Sub(o, ti, mode) cut.Add(mode)
        AddHandler gate.RecCommCmdAck, Sub(o, sm) acks.Add(sm.MyProtocolNo.ToString() & "/" & sm.MyRecBytesTotal & "/" & sm.MyTerminalID)
        Dim tm As New ClassTerminalLoginInfoManager(60000, 10)

        ' The text from GetCmdCut is fed back as received text. The parse must yield the same mode
        ' and one ack naming AckCutOk, 12 and the terminal id given to the builder.
        gate.BatchCommStr(ModuleTerminalCommand.GetCmdCut(12, "13800001111", EnumCmdCutMode.切断, "粤A1"), 11, True, tm)
        Assert.Equal({EnumCmdCutMode.切断}, cut.ToArray())
        Assert.Equal({"AckCutOk/12/13800001111"}, acks.ToArray())

        ' A name the enum does not declare, or a terminal id of the wrong length, gets no ack.
        gate.BatchCommStr("position,12,13800001111;", 11, True, tm)
        ' Lower-case "position" is no name of the enum, and this seven-digit terminal id is
        ' shorter than the eleven digits above, so neither gets an ack and only one ack remains.
        gate.BatchCommStr(ModuleTerminalCommand.GetCmdPosition(12, "1380000"), 11, True, tm)
        Assert.Single(acks)
    End Sub

    <Fact>
    Public Sub DriverManagerDropsTheDriverOfADeletedLinkFromItsNames()
        Dim dm As New ClassDriverManager
        ' driverListHash and the change handler are private, so both are reached by reflection,
        ' and renaming either breaks this test only at run time.
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim cache = CType(GetType(ClassDriverManager).GetField("driverListHash", flags).GetValue(dm), Hashtable)
        ' Seeds the cache so that t1 maps to driver 3 on vehicle 7, named 王.
        cache("t1") = New List(Of ClassDriver) From {New ClassDriver With {.DriverID = 3, .VehicleSN = 7, .terminalid = "t1", .DriverName = "王"}}
        ' The monitor reports the link deleted; the joined lookup (no database here) finds nothing.
        Dim rows As New List(Of ClassDriverVehicle) From {New ClassDriverVehicle With {.DriverID = 3, .vehiclesn = 7, .OprState = EnumDatabaseOprState.删除}}
        ' Calls the handler as the monitor would, with the deleted link as the third argument.
        GetType(ClassDriverManager).GetMethod("driverVehicleTableMonitor_driverVehicleTableChanged", flags).Invoke(dm, {Nothing, Nothing, rows})
        ' Driver 3 must be gone from t1's names, which leaves an empty string.
        Assert.Equal("", dm.GetDriverNames("t1"))
    End Sub

    <Fact>
    Public Sub GroupAndWorkDayRecordsParseOnlyTheFieldsTheyHold()
        ' Eight fields: IsShare is read, the optional CreateDate is left out.
        Dim g As New ClassGroup
        ' The last of the eight fields, 1, is read as IsShare being true.
        Assert.True(g.FromStr("5,车队,王,中山,0760,-1,3,1"))
        Assert.True(g.IsShare)
        ' A work-day record short of its five fields is refused.
        Assert.False(New ClassWorkDaySet().FromStr({"1", "2026-03-01", "t1"}, 0))
    End Sub

    <Fact>
    Public Sub UserInfoTextKeepsItsFieldsWhenTheAddressHoldsAComma()
        ' The address holds an ASCII comma, the same mark that ToString places between fields.
        Dim u As New ClassUserInfo With {.UserName = "u1", .Address = "中山路1号,2栋", .OrgCode = 9}
        Dim back As New ClassUserInfo(True)
        ' Splitting the text on ASCII commas must not shift any field.
        Assert.True(back.FromStr(u.ToString().Split(","c), 0))
        ' The address comes back with a full-width comma where the ASCII one was.
        Assert.Equal("中山路1号，2栋", back.Address)
        ' Fields that are equal after the round trip show that the split kept each field in its
        ' place.
        Assert.Equal(u.RightExt, back.RightExt)
        Assert.Equal(9, back.OrgCode)
    End Sub

    <Fact>
    Public Sub SharePointTextKeepsItsFieldsWhenTheMemoAndTerminalListHoldCommas()
        Dim p As New ClassSharePoint With {.shareMan = 3, .sn = 9, .lat = 22.5, .lng = 113.25,
            .tidList = "13800001111,13800002222", .memo = "东门,北侧", .groupName = "一队"}
        Dim back As New ClassSharePoint
        ' The thread culture is saved and restored in Finally, so later tests do not run under
        ' de-DE.
        Dim saved = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' A culture whose decimal mark is a comma, too.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Assert.True(back.FromStr(p.ToString()))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = saved
        End Try
        Assert.Equal(113.25, back.lng)
        ' The terminal list comes back with its ASCII commas, while the memo's comma becomes
        ' full-width.
        Assert.Equal("13800001111,13800002222", back.tidList)
        Assert.Equal("东门，北侧", back.memo)
        Assert.Equal("一队", back.groupName)
    End Sub

    <Fact>
    Public Sub PhotoManagerStartsOnlyOnFfD8AndForgetsACompletedPhoto()
        Dim pm As New ClassPhotoManager
        Dim done As Integer = 0
        AddHandler pm.RecEntirePhotoData, Sub(s, c) done += 1
        ' FF followed by anything but D8 starts no photo.
        Assert.Null(pm.Add("13800001111", 1, 1, 0, New Byte() {&HFF, 0, 1, 2}, EmptyFlag.FF, Now))
        ' FF 00 is no JPEG start, so Add returned Nothing and left no camera entry.
        Assert.Equal(0, pm.GetCameraListCount())
        ' FF D8 opens a photo for this terminal and camera.
        Assert.NotNull(pm.Add("13800001111", 1, 1, 0, New Byte() {&HFF, &HD8, 1, 2}, EmptyFlag.FF, Now))
        ' The packet ending in FF D9 completes the photo: RecEntirePhotoData fires once and the
        ' entry is dropped, so the count falls back to 0.
        Assert.NotNull(pm.Add("13800001111", 1, 1, 1, New Byte() {3, &HFF, &HD9}, EmptyFlag.FF, Now))
        Assert.Equal(1, done)
        Assert.Equal(0, pm.GetCameraListCount())
    End Sub

    <Fact>
    Public Sub TerminalLoginManagerKeepsTheLoginModeAndDropsTerminalsPastTheOfflineMinutes()
        Dim tm As New ClassTerminalLoginInfoManager(50, 1)
        ' Logs t1 in over udp, and the stored entry must keep that login mode.
        tm.UpDateVehicle("t1", "127.0.0.1", 9000, Nothing, EnumIsValideGps.高精度, EnumTerminalLoginMode.udp)
        Assert.Equal(EnumTerminalLoginMode.udp, tm.IsContainsTerminal("t1").LoginMode)
        ' Moves t1's last event five minutes back, past the offline limit the manager was built
        ' with.
        tm.IsContainsTerminal("t1").lastEventTime = Now.AddMinutes(-5)
        ' Nothing else is called here, so the manager must drop t1 on its own while WaitFor waits.
        Assert.True(WaitFor(Function() tm.GetTerminalCount() = 0))
    End Sub

    <Fact>
    Public Sub RoadTransReportExportsItsTripsAndTotalsToAnExcelFile()
        Dim t0 As New Date(2026, 3, 2, 8, 0, 0)
        Dim pts As New List(Of ClassRoadTransPoint)
        Dim i As Integer = 0
        ' Three stops, 库区, 工地 and 库区, at mileage 0, 12500 and 25000. Each is reached an hour after
        ' the one before and left 15 minutes after arrival.
        For Each z In {"库区", "工地", "库区"}
            Dim p As New ClassRoadTransPoint
            p.zoneName = z
            p.mile = i * 12500
            p.ArriveTime = t0.AddHours(i)
            p.LeaveTime = t0.AddHours(i).AddMinutes(15)
            pts.Add(p)
            i += 1
        Next
        Dim report As New ClassRoadTransReport With {.VehicleNo = "粤A12345", .GroupName = "一队"}
        ' FromPts turns the stops into the legs that the export writes, one per row from row 4.
        report.FromPts(pts)

        ' A fresh folder under the temp path keeps each run apart, and Finally deletes it.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "export" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim saved As String = New ClassRoadTransReportManager().ExportDataGridViewToExcelRoadTransDetail(
            New List(Of ClassRoadTransReport) From {report}, "运输", dir, "road.xlsx", t0, t0.AddDays(1))
        Try
            Assert.True(File.Exists(saved), saved)
            Using wb As New XLWorkbook(saved)
                Dim sh = wb.Worksheets.First()
                ' The title must hold the start and end dates given to the export, 2026-03-02 and
                ' 2026-03-03.
                Assert.Equal("运输线路明细报表从2026-03-02到2026-03-03", sh.Cell(1, 1).GetString())
                Assert.Equal("粤A12345", sh.Cell(4, 3).GetString())
                Assert.Equal("库区", sh.Cell(4, 5).GetString())
                ' The 15 minutes between arrival and leaving show as 0小时15分0秒, at the leg's start
                ' and at its destination alike.
                Assert.Equal("0小时15分0秒", sh.Cell(4, 8).GetString())     ' stay at the start
                Assert.Equal("0小时15分0秒", sh.Cell(4, 12).GetString())    ' stay at the destination
                Assert.Equal("工地", sh.Cell(5, 5).GetString())
                ' The first leg runs from 0 to 12500 in mileage, written as 12500 / 1000 = 12.5.
                Assert.Equal(12.5, sh.Cell(4, 15).GetDouble())
                ' 25 is the whole run, 25000 / 1000, and it is read back as text.
                Assert.Equal("25", sh.Cell(4, 21).GetString())
            End Using
        Finally
            File.Delete(saved)
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
