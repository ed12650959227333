Imports System.Net
Imports System.Net.Sockets
Imports System.Drawing
Imports System.Threading
Imports WindowsControlLibrary

''' <summary>
''' Voice, MelmeMex and the small protocol folders of 003: each protocol run through the library's own
''' classes, on messages built by hand from the protocol layouts. Sockets only on 127.0.0.1.
''' </summary>
Public Class ProtocolFoldersTests

#Region "helpers"
    ''' <summary>A server-side TITCP joined to a loopback socket (peer) that the test reads.</summary>
    Private Shared Function Pair(ByRef peer As TcpClient) As TITCP
        ' Port 0 lets the system pick any free loopback port; LocalEndpoint is read only after
        ' Start so the connect below targets the port actually chosen.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim t As New TITCP()
        t.Connect(IPAddress.Loopback, CType(l.LocalEndpoint, IPEndPoint).Port)
        ' AcceptTcpClient blocks until the TITCP connect above reaches the listener; the accepted
        ' socket is the test's end of the pair and goes back to the caller through the ByRef peer.
        peer = l.AcceptTcpClient()
        ' Stopping the listener after its one accept leaves the accepted connection open, since
        ' each pair needs exactly one peer.
        l.Stop()
        ' The connected flag is set by hand after the handshake, so every TITCP handed to code
        ' under test is already marked connected.
        t.SetConnected(True)
        Return t
    End Function

    ''' <summary>All bytes that reach peer within waitMs (returns once they stop coming).</summary>
    Private Shared Function Received(peer As TcpClient, Optional waitMs As Integer = 2000) As Byte()
        Dim got As New List(Of Byte)
        ' Polls every 10 ms until waitMs runs out, or until data has arrived and then 300 ms pass
        ' with nothing more; if nothing ever arrives it waits the full time and returns an empty
        ' array, which the Assert.Empty checks below depend on.
        Dim deadline = Date.Now.AddMilliseconds(waitMs)
        Dim lastData = Date.Now
        Do While Date.Now < deadline
            If peer.Available > 0 Then
                ' The buffer is sized to what is available now; Read may still return fewer bytes,
                ' so only the first n are kept.
                Dim b(peer.Available - 1) As Byte
                Dim n = peer.GetStream().Read(b, 0, b.Length)
                got.AddRange(b.Take(n))
                lastData = Date.Now
            ElseIf got.Count > 0 AndAlso (Date.Now - lastData).TotalMilliseconds > 300 Then
                Exit Do
            End If
            Thread.Sleep(10)
        Loop
        Return got.ToArray()
    End Function

    ''' <summary>Splits voice-server replies: 126, cmd, result, length(2), data, 127.</summary>
    Private Shared Function VoiceFrames(b As Byte()) As List(Of Byte())
        Dim list As New List(Of Byte())
        Dim i = 0
        ' A frame needs at least six bytes from i and a leading 126; parsing stops at the first
        ' position that fails either test, so trailing bytes that do not start a frame are
        ' ignored.
        Do While i + 5 < b.Length AndAlso b(i) = 126
            ' The data length is big-endian in bytes 3 and 4; for example {126, &H88, 1, 0, 6, …}
            ' gives len 6, so the frame is 6 + 6 = 12 bytes, the size of the talk frame checked
            ' below.
            Dim len = b(i + 3) * 256 + b(i + 4)
            list.Add(b.Skip(i).Take(6 + len).ToArray())
            i += 6 + len
        Loop
        Return list
    End Function

    ''' <summary>
    ''' CUInt throws OverflowException for a negative v, so only non-negative values can be turned
    ''' into the library's four-byte form.
    ''' </summary>
    Private Shared Function Int32Bytes(v As Integer) As Byte()
        Return CType(ModulePacket.ConvertInt32ToArray(CUInt(v)), Byte())
    End Function

    ''' <summary>
    ''' CUShort limits v to 0..65535; this gives the two-byte fields used as lengths, packet indexes
    ''' and the port 9000 below.
    ''' </summary>
    Private Shared Function ShortBytes(v As Integer) As Byte()
        Return CType(ModulePacket.ConvertShortToArray(CUShort(v)), Byte())
    End Function
#End Region

#Region "Voice"
    <Fact>
    Public Sub TaxiVoice_LoginSwitchSpeakVoiceListenLogout()
        ' One manager serves four loopback connections; each rec call hands it a packet as though
        ' it had been read from that connection's TITCP.
        Dim vm As New Voice.ClassTaxiVoiceManager(False)
        Const user = "12345"
        Dim pa, pb, pc, pd As TcpClient
        Dim a = Pair(pa), b = Pair(pb), c = Pair(pc), d = Pair(pd)
        ' remain starts empty and goes to every BatchRec through rec; the heartbeat step below
        ' shows the manager leaves an unfinished trailing packet in it.
        Dim remain(-1) As Byte
        ' Every connection shares the same remain variable through this lambda, so a leftover from
        ' one connection is still in place for the next call, whichever connection makes it.
        Dim rec = Sub(pkt As Byte(), t As TITCP) vm.BatchRec(pkt, t, False, False, remain, 0, "", "", "", "")
        ' pack always uses the fixed user id; the end-speak step builds its packet directly so
        ' that it can carry a different one.
        Dim pack = Function(cmd As Voice.EnumVoiceCmd, tid As String, ch As Byte, content As Byte()) Voice.ModuleFunction.EscapeTerminalPack(cmd, tid, user, ch, content)

        ' A logs into channel 1; B into channel 2 and then switches to channel 1; C stays in 2;
        ' D logs into channel 0 and listens to channel 1.
        rec(Voice.ModuleFunction.SendLogin(user, "13800000001", 1), a)
        ' B first logs into channel 2; the channel-switch confirmation on the next line carries
        ' channel 1 in the header and 2 in its content.
        rec(Voice.ModuleFunction.SendLogin(user, "13800000002", 2), b)
        rec(pack(Voice.EnumVoiceCmd.频道切换通知确认, "13800000002", 1, {2}), b)
        rec(Voice.ModuleFunction.SendLogin(user, "13800000003", 2), c)
        rec(Voice.ModuleFunction.SendLogin(user, "13800000004", 0), d)
        rec(pack(Voice.EnumVoiceCmd.监听确认, "13800000004", 0, {1}), d)
        ' A's login is answered by one bare frame with no data: command &H81 and 1 as its third
        ' byte.
        Dim loginA = VoiceFrames(Received(pa))
        Assert.Equal(New Byte() {126, &H81, 1, 0, 0, 127}, loginA.Single())
        ' B gets two frames in order, the login reply &H81 and then &H85 for the switch, and both
        ' carry 1 as their third byte.
        Dim framesB = VoiceFrames(Received(pb))
        Assert.Equal({CByte(&H81), CByte(&H85)}, framesB.Select(Function(f) f(1)))
        Assert.All(framesB, Sub(f) Assert.Equal(1, f(2)))
        ' D's frames are the login reply &H81 followed by &H89 answering the listen request.
        Assert.Equal({CByte(&H81), CByte(&H89)}, VoiceFrames(Received(pd)).Select(Function(f) f(1)))
        ' C's login replies are read and discarded so that the later Assert.Empty on C sees only
        ' traffic from the talk step.
        Received(pc)

        ' A asks to speak and talks; B, asking while A holds the channel, is refused. The voice
        ' reaches B (same channel) and the listener D, not C (channel 2).
        rec(pack(Voice.EnumVoiceCmd.申请通话确认, "13800000001", 1, {}), a)
        ' The six content bytes are the voice data that the manager forwards unchanged to the
        ' others on channel 1.
        rec(pack(Voice.EnumVoiceCmd.通话确认, "13800000001", 1, {0, 0, 0, 9, 8, 7}), a)
        rec(pack(Voice.EnumVoiceCmd.申请通话确认, "13800000002", 1, {}), b)
        ' Single requires that A gets only the &H83 grant; its own voice is not echoed back to it.
        Assert.Equal(New Byte() {126, &H83, 1, 0, 0, 127}, VoiceFrames(Received(pa)).Single())
        ' The forwarded voice uses command &H88 with length 6 and A's six bytes, so it is 12 bytes
        ' long.
        Dim talk = New Byte() {126, &H88, 1, 0, 6, 0, 0, 0, 9, 8, 7, 127}
        Dim toB = VoiceFrames(Received(pb))
        Assert.Contains(toB, Function(f) f.SequenceEqual(talk))
        ' B's refused request is answered under &H83 with 失败_通道被占用 as the result byte, in among
        ' the forwarded voice.
        Assert.Contains(toB, Function(f) f.SequenceEqual(New Byte() {126, &H83, CByte(Voice.EnumVoiceCmdResult.失败_通道被占用), 0, 0, 127}))
        Assert.Contains(VoiceFrames(Received(pd)), Function(f) f.SequenceEqual(talk))
        ' A shorter 500 ms wait is enough here because Received returns empty only after its full
        ' wait when no byte comes.
        Assert.Empty(Received(pc, 500))

        ' A logs out of channel 1.
        rec(Voice.ModuleFunction.SendLogOut(user, "13800000001", 1), a)
        ' The logout reply uses command 2, not one of the &H8x confirmation codes seen above.
        Assert.Equal(New Byte() {126, 2, 1, 0, 0, 127}, VoiceFrames(Received(pa)).Single())

        ' An end-speak from a user that is not logged in is refused with the end-speak code.
        rec(Voice.ModuleFunction.EscapeTerminalPack(Voice.EnumVoiceCmd.结束通话确认, "13800000001", "99999", 1, {}), a)
        Assert.Equal(New Byte() {126, &H84, CByte(Voice.EnumVoiceCmdResult.失败_用户不存在), 0, 0, 127}, VoiceFrames(Received(pa)).Single())

        ' D barges into all channels, then into channel 2 alone: both are granted.
        rec(pack(Voice.EnumVoiceCmd.强插通话确认, "13800000004", 0, {0}), d)
        rec(pack(Voice.EnumVoiceCmd.强插通话确认, "13800000004", 0, {2}), d)
        Dim granted = CByte(Voice.EnumVoiceCmdResult.成功)
        ' The replies are filtered by command byte so that other frames D may receive do not
        ' affect the check; exactly two grants with result 成功 are expected.
        Assert.Equal({granted, granted}, VoiceFrames(Received(pd)).Where(Function(f) f(1) = CByte(Voice.EnumVoiceCmd.强插通话确认)).Select(Function(f) f(2)))

        ' A packet that has its data but not yet its end byte is kept for the next read.
        Dim part = pack(Voice.EnumVoiceCmd.心跳包确认, "13800000001", 1, {1, 2})
        ' Only the final byte (the 127 end byte) is removed, so header and data are complete but
        ' the packet is not; BatchRec must keep all of it in remain and send no reply.
        part = part.Take(part.Length - 1).ToArray()
        rec(part, a)
        Assert.Equal(part, remain)
        Assert.Empty(Received(pa, 500))

        ' SendCmd frames have no result byte: 126, cmd, length(2), data, 127.
        Voice.ModuleFunction.SendCmd(Voice.EnumVoiceCmd.结束通话确认, {5}, a, False, "")
        Assert.Equal(New Byte() {126, &H84, 0, 1, 5, 127}, Received(pa))

        ' The send cache hands out its oldest pending command first.
        Dim cache As New Voice.ClassTaxiVoiceSendCache(False)
        ' Entries are added in this order with 20 ms gaps so that each has a distinct time; the
        ' first is &H84, which is 132, so the oldest head's Tid is "t" & 132 = "t132".
        For Each k In {&H84, &H83, &H81, &H85, &H89, &H86, &H87, &H82}
            cache.Add({1}, CType(k, Voice.EnumVoiceCmd), "t" & k, Nothing)
            Thread.Sleep(20)
        Next
        Assert.Equal("t132", cache.GetHeadCache().Tid)
    End Sub

    <Fact>
    Public Sub TaxiVoiceUserID_AwardsTheAcceptedCallNotTheNewestOne()
        Dim u As New Voice.ClassTaxiVoiceUserID("u", "t0", 1, Nothing, False)
        Dim first = u.AddCallVoice("139", EnumAccessDeviceType.安卓, 1, "u", 0)
        ' u now has two open calls; only the first is named in the bid list below, and t1 is its
        ' only bidder.
        Dim second = u.AddCallVoice("138", EnumAccessDeviceType.安卓, 1, "u", 0)
        Dim bids As New SortedList(Of String, Voice.ClassCallAckVehicle)
        bids.Add("t1", New Voice.ClassCallAckVehicle With {.tid = "t1", .vno = "A1", .callIndex = first})
        ' With t1 the sole bid for the first call, the delay window gives that call to t1.
        u.BatchDoCallDelaySub("t1", bids, Nothing, 1, "A1", "")
        Assert.Equal("t1", u.GetCallVoice(first).AckTid)
        Dim third = u.AddCallVoice("137", EnumAccessDeviceType.安卓, 1, "u", 0)
        ' A forced accept names the second call by index, so t2 gets it even though the third call
        ' is newer; the third stays unacked.
        u.BatchDoCallDelaySubForceAck("t2", Nothing, 1, "A2", "", New Voice.ClassCallAckVehicle With {.tid = "t2", .callIndex = second})
        Assert.Equal("t2", u.GetCallVoice(second).AckTid)
        Assert.False(u.GetCallVoice(third).IsAcked)
        ' Of two first-time drivers the earlier acceptor gets the call; of two drivers with
        ' earlier awards, the one whose last award is older gets it.
        Dim fourth = u.AddCallVoice("136", EnumAccessDeviceType.安卓, 1, "u", 0)
        ' t4 and t3 both accept the fourth call 20 ms apart; neither has an award from u, so the
        ' earlier acceptor, t4, is expected to win.
        u.SetCallVoiceAcked(fourth, "t4", "A4", Nothing, 1, 0, 0, Nothing, {}, "136", "", "u", False)
        Thread.Sleep(20)
        u.SetCallVoiceAcked(fourth, "t3", "A3", Nothing, 1, 0, 0, Nothing, {}, "136", "", "u", False)
        Dim v As New Voice.ClassTaxiVoiceUserID("v", "t0", 1, Nothing, False)
        ' v's award record has t1 awarded now and t2 an hour ago, so t2's last award is the older
        ' one.
        v.SetdriverAckRecordHash(New SortedDictionary(Of String, Date) From {{"t1", Now}, {"t2", Now.AddHours(-1)}})
        Dim call5 = v.AddCallVoice("135", EnumAccessDeviceType.安卓, 1, "v", 0)
        v.SetCallVoiceAcked(call5, "t1", "A1", Nothing, 1, 0, 0, Nothing, {}, "135", "", "v", False)
        ' t1 accepts first, but t2 is expected to win call5 because of the older award set above.
        v.SetCallVoiceAcked(call5, "t2", "A2", Nothing, 1, 0, 0, Nothing, {}, "135", "", "v", False)
        ' A forced accept (t6) keeps the call when the window picks another driver (t5): t5 is
        ' told it lost, t6 is not, and only t6's award is recorded.
        Dim sixth = u.AddCallVoice("134", EnumAccessDeviceType.安卓, 1, "u", 0)
        Dim failed As New Collections.Concurrent.ConcurrentQueue(Of String)
        ' Only loss notices for the sixth call are queued, so notices raised by the earlier
        ' windows cannot enter failed.
        AddHandler u.SendQiangDanFailAckToDriverVoice, Sub(o, cav, vno, atid) If cav.callIndex = sixth Then failed.Enqueue(cav.tid)
        u.SetCallVoiceAcked(sixth, "t5", "A5", Nothing, 1, 0, 0, Nothing, {}, "134", "", "u", False)
        Thread.Sleep(20)
        ' The final True marks t6's accept as forced, unlike every other SetCallVoiceAcked call in
        ' this test.
        u.SetCallVoiceAcked(sixth, "t6", "A6", Nothing, 1, 0, 0, Nothing, {}, "134", "", "u", True)
        Dim awarded = u.GetdriverAckRecordHash()
        Dim deadline = Now.AddSeconds(10)
        ' The windows settle apart from the test thread, so it polls every 100 ms until both calls
        ' are acked and t5 or t6 shows up in the award record, for up to 10 seconds.
        While Not (u.GetCallVoice(fourth).IsAcked AndAlso v.GetCallVoice(call5).IsAcked AndAlso (awarded.ContainsKey("t5") OrElse awarded.ContainsKey("t6"))) AndAlso Now < deadline
            Thread.Sleep(100)
        End While
        Assert.Equal("t4", u.GetCallVoice(fourth).AckTid)
        Assert.Equal("t2", v.GetCallVoice(call5).AckTid)
        ' Exactly one loss notice, for t5: the forced acceptor t6 is never told it lost.
        Assert.Equal({"t5"}, failed)
        Assert.Equal("t6", u.GetCallVoice(sixth).AckTid)
        Assert.False(awarded.ContainsKey("t5"))
    End Sub

    <Fact>
    Public Sub TaxiVoiceUserID_QueuedCallsGoOutPastARemovedCall()
        Dim u As New Voice.ClassTaxiVoiceUserID("u", "t0", 1, Nothing, False)
        Dim started As New Collections.Concurrent.ConcurrentQueue(Of UShort)
        ' Only the call index of each started call is kept; that is the value compared with c
        ' below.
        AddHandler u.TaxiCallVoiceRcvEnd, Sub(o, phone, src, ch, r, id, cid, d, sn) started.Enqueue(id)
        Dim up = Function(phone As String) As UShort
                     ' up adds a hotline call and at once ends its voice upload, which puts the
                     ' call in the send queue; a, b and c are queued in that order.
                     Dim ci = u.AddCallVoice(phone, EnumAccessDeviceType.普通热线, 1, "u", 0)
                     u.BatchEndUpLoadVoice(False, ci, "t0", 255, {}, False, {}, Nothing, Nothing, phone, EnumAccessDeviceType.普通热线, 0, -1, 0, 0, Nothing)
                     Return ci
                 End Function
        Dim a = up("131")
        Dim b = up("132")
        ' b is removed while it is still waiting in the queue, so starting it later finds no call.
        u.RemoveCallVoice(b)
        Dim c = up("133")
        ' The ack drops a and starts b, whose call is gone; the queue timer then drops b and starts c.
        u.BatchSendQueueOnAckTimer()
        Dim deadline = Now.AddSeconds(10)
        ' The queue timer runs apart from the test thread, so the test polls every 100 ms for c to
        ' start, for up to 10 seconds.
        While Not started.Contains(c) AndAlso Now < deadline
            Thread.Sleep(100)
        End While
        Assert.Contains(c, started)
    End Sub

    <Fact>
    Public Sub TaxiCompanyInfo_TextRoundTripUnderACommaCulture()
        ' The culture is saved and put back in Finally so that the comma-decimal culture set here
        ' does not carry into later tests on this thread.
        Dim saved = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            ' Under this culture 12.5 would be written with a comma, the same character that
            ' separates fields; getting 12.5 back shows that write and read agree.
            Dim ci As New Voice.ClassTaxiCompanyInfo With {.addr = "a", .companyID = "C1", .fei = 12.5, .servicePhone2 = "", .isSendSms = True}
            Dim back As New Voice.ClassTaxiCompanyInfo
            Assert.True(back.FromStr(ci.ToString()))
            Assert.Equal(12.5, back.fei)
            Assert.True(back.isSendSms)
            ' A comma in the address is written as "，" and moves no later field.
            ci.addr = "中山路1号,2栋"
            Assert.True(back.FromStr(ci.ToString()))
            ' The address comes back with the full-width comma, not as first written, and the
            ' company id and fee after it stay in place.
            Assert.Equal("中山路1号，2栋", back.addr)
            Assert.Equal("C1", back.companyID)
            Assert.Equal(12.5, back.fei)
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub TaxiNetCallServer_LoginAndPassengerCancelOverUdpLoopback()
        Dim server As New Voice.ClassTaxiNetCallServer(False, "", "")
        Dim udp As New ClassUdpServer()
        ' The UDP server and the simulated phone share this port; the phone sends to it and the
        ' server listens on it.
        Dim port = FreeUdpPort()
        ' BatchRec gets its own copy of the received bytes, separate from st.buffer.
        AddHandler udp.DataArrival, Sub(s, st) server.BatchRec(CType(st.buffer.Clone(), Byte()), st)
        ' Server replies leave through the same UDP server, addressed to the ip and port given
        ' with each reply.
        AddHandler server.NeedSendToTerminal, Sub(s, ip, p, bytes) udp.Send(bytes, ip, p)
        udp.Bind(port, "127.0.0.1")
        ' A passenger's call 7 of company C1, offered to one driver and not yet taken.
        Dim company = server.companyManager.GetAndroidUdpComany("C1")
        company.AddCallHash(7, New ClassTaxiCallMsg With {.callPhone = "13900000009", .companyID = "C1"}, "13900000009")
        ' Call 7 is marked as sent to a single driver and not taken, the state in which a
        ' passenger may cancel.
        company.GetCallHash(7).SaveDriverListSendedTo(7, New List(Of String) From {"13700000001"})
        Dim cancels As New List(Of UShort)
        AddHandler server.RecPassengerCancelOrder, Sub(s, idx, reason, cid, m, r, dt) cancels.Add(idx)

        Using phone As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            ' The 3000 ms ReceiveTimeout makes Receive throw instead of hanging if the server
            ' never replies.
            phone.Client.ReceiveTimeout = 3000
            ' sn is declared outside send, so every Escape call gets the same variable.
            Dim sn As UShort
            Dim send = Function(cmd As EnumAppUdpCmd, content As Byte()) As Byte()
                           Dim pkt = server.Escape("13900000009", content, cmd, EnumAccessDeviceType.手机APP, EnumClientUserType.出租车乘客, sn)
                           phone.Send(pkt, pkt.Length, New IPEndPoint(IPAddress.Loopback, port))
                           Dim from As IPEndPoint = Nothing
                           Return phone.Receive(from)
                       End Function
            ' reply: 7D 7D, sn(2), cmd, user type, device type, tid length, tid, length(2), content
            Dim login = send(EnumAppUdpCmd.终端登录, {})
            Assert.Equal(CByte(EnumAppUdpCmd.终端登录应答), login(4))
            ' With an 11-character tid from index 8, the two length bytes sit at 19 and 20 and
            ' content starts at 21, so 8 + 11 + 4 = 23 is the third content byte, read here as the
            ' result.
            Assert.Equal(CByte(Voice.EnumTaxiCallAckResult.已应答_成功确认), login(8 + 11 + 4))
            ' The cancel content is the call index 7 as two bytes, the bytes 1 and 2, and then the
            ' company id in ASCII.
            Dim cancel = send(EnumAppUdpCmd.乘客取消叫车, Cat(ShortBytes(7), {1, 2}, System.Text.Encoding.ASCII.GetBytes("C1")))
            Assert.Equal(CByte(EnumAppUdpCmd.乘客取消叫车应答), cancel(4))
            Assert.Equal(CByte(Voice.EnumTaxiCallAckResult.已应答_成功确认), cancel(8 + 11 + 4))
        End Using
        udp.Close()
        ' The event may be raised on another thread, so WaitFor polls until the single cancel has
        ' been recorded.
        Assert.True(WaitFor(Function() cancels.Count = 1))
        Assert.Equal(7US, cancels(0))
        ' Besides raising the event, the server marks the stored call 7 with 用户取消订单.
        Assert.Equal(Voice.EnumTaxiCallAckResult.用户取消订单, company.GetCallHash(7).isAcked)
    End Sub

    <Fact>
    Public Sub AndroidUdpCallMessages_DriversNearbyAndDriversSentTo()
        Dim manager As New Voice.ClassAndroidUdpCompanyManager()
        Dim company = manager.GetAndroidUdpComany("C2")
        ' A second lookup with the same id returns the very object made by the first.
        Assert.Same(company, manager.GetAndroidUdpComany("C2"))
        ' Only free drivers (反转) near the passenger are offered the call.
        company.DriversPositionUpdate(New ClassSendMsg With {.MyTerminalID = "driver1", .MyRecLongtitude = 113.3, .MyRecLatitude = 22.5, .IsLoadOn = EnumLoadOnState.反转})
        company.DriversPositionUpdate(New ClassSendMsg With {.MyTerminalID = "driver2", .MyRecLongtitude = 113.301, .MyRecLatitude = 22.501, .IsLoadOn = EnumLoadOnState.正转})
        company.DriversPositionUpdate(New ClassSendMsg With {.MyTerminalID = "driver3", .MyRecLongtitude = 114.3, .MyRecLatitude = 23.5, .IsLoadOn = EnumLoadOnState.反转})
        ' The search point lies between driver1 and driver2, but driver2's load state is not 反转,
        ' and driver3 is a whole degree off on both axes, so only driver1 is expected.
        Assert.Equal({"driver1"}, company.GetSmListByDistance(113.3005, 22.5005, 1).Select(Function(s) s.MyTerminalID))

        company.AddCallHash(3, New ClassTaxiCallMsg With {.callPhone = "13900000003"}, "p3")
        Dim cm = company.GetCallHash(3)
        Assert.Equal("p3", cm.passengerTid)
        cm.SaveDriverListSendedTo(3, New List(Of String) From {"d1", "d4"})
        ' Removing d4 from call 3's sent-to list leaves d1 alone.
        cm.RemoveSendCallInfoToDriver("d4", 3)
        Assert.Equal({"d1"}, cm.GetTidListSendCalInfoToDriver(3))
    End Sub
#End Region

#Region "MelmeMex"
    <Fact>
    Public Sub MelmeMex_PhotoPacketsAreAckedAndJoined()
        Dim mm As New MelmeMex.ClassMelmeMexManager(False)
        Dim peer As TcpClient
        Dim itcp = Pair(peer)
        Dim photos As New List(Of Byte())
        AddHandler mm.recEntireTerminalPhoto, Sub(s, tid, photo) photos.Add(photo)
        Const pass As UInteger = 123456
        Dim msgId As Byte = &H20
        ' upload: 7E, escaped(pass(4) + encrypted(19-byte header + body) + xor), 7E
        Dim upload = Function(body As Byte()) As Byte()
                         ' The 19-byte header is 1, serial 1, the 16-digit terminal id in eight
                         ' BCD bytes, seven fixed bytes and the message id; msgId is read when the
                         ' lambda runs, so changing it later changes later uploads.
                         Dim head = Cat({1}, ShortBytes(1), CType(ModulePacket.GetBCDArray("1380000000100000", 16, ""), Byte()), {0, 86, 0, 0, 1, 0, 2}, {msgId})
                         ' The pass goes in front in clear form; only the header and body are run
                         ' through encrype with it.
                         Dim inner = Cat(Int32Bytes(CInt(pass)), mm.encrype(pass, Cat(head, body)))
                         ' The check byte is the XOR of the pass and the ciphertext, appended
                         ' before escaping.
                         Dim escaped = Cat(inner, {XorOf(inner)})
                         ' Escaping uses 7E and 7D and is applied before the 7E frame bytes are
                         ' added, so the frame bytes themselves stay unescaped.
                         mm.Escap(escaped, 0, &H7E, &H7D)
                         Return Cat({&H7E}, escaped, {&H7E})
                     End Function
        ' The same track manager is passed to every BatchRecData call in this test.
        Dim track As New ClassTrackTidManager()
        ' photo packet: picture index(2), total(2), length(2), data
        mm.BatchRecData(upload(Cat(ShortBytes(1), ShortBytes(2), ShortBytes(3), {1, 2, 3})), itcp, Nothing, track)
        mm.BatchRecData(upload(Cat(ShortBytes(2), ShortBytes(2), ShortBytes(2), {4, 5})), itcp, Nothing, track)
        Assert.True(WaitFor(Function() photos.Count = 1))
        Assert.Equal(New Byte() {1, 2, 3, 4, 5}, photos(0))

        ' Each packet is acknowledged with 照片传输确认收到 carrying its index.
        Dim reply = Received(peer)
        ' The first reply frame is the bytes between the opening 7E and the next 7E.
        Dim first = reply.Skip(1).TakeWhile(Function(v) v <> &H7E).ToList()
        ' Code page 28591 maps each byte 0–255 to the char with the same value, so string Replace
        ' undoes escaping byte for byte; 7D 02 must become 7E before 7D 01 becomes 7D, otherwise
        ' an escaped 7D followed by 02 would wrongly turn into 7E.
        Dim unescaped = System.Text.Encoding.GetEncoding(28591).GetBytes(System.Text.Encoding.GetEncoding(28591).GetString(first.ToArray()).Replace(ChrW(&H7D) & ChrW(2), ChrW(&H7E)).Replace(ChrW(&H7D) & ChrW(1), ChrW(&H7D)))
        ' The four-byte pass and the final XOR byte are removed, and the remainder is decrypted by
        ' calling encrype again with the same pass.
        Dim plain = mm.encrype(pass, unescaped.Skip(4).Take(unescaped.Length - 5).ToArray())
        ' In the reply the message id sits at index 8, and the acknowledged packet index is in the
        ' two bytes after it.
        Assert.Equal(CByte(MelmeMex.EnumMelmeMexDownloadMsgID.照片传输确认收到), plain(8))
        Assert.Equal(ShortBytes(1), plain.Skip(9).Take(2).ToArray())

        ' The next photo arrives with its last packet first; it is joined only once complete.
        mm.BatchRecData(upload(Cat(ShortBytes(2), ShortBytes(2), ShortBytes(1), {9})), itcp, Nothing, track)
        mm.BatchRecData(upload(Cat(ShortBytes(1), ShortBytes(2), ShortBytes(2), {7, 8})), itcp, Nothing, track)
        Assert.True(WaitFor(Function() photos.Count >= 2))
        ' Exactly two photos, which shows the lone out-of-order packet raised nothing by itself.
        Assert.Equal(2, photos.Count)
        Assert.Equal(New Byte() {7, 8, 9}, photos(1))

        ' A state upload: time(6), controller id 7, work mode 5, device state, alert(2), reserved 9, reason.
        Dim states As New List(Of String)
        ' Only work mode and controller id are kept, joined with "|", so a swap of the two fields
        ' would show up as "7|5".
        AddHandler mm.StateUploadEvent, Sub(s, m, t, d, work, dev, alert, ctrl, reason, raw) states.Add(work & "|" & ctrl)
        msgId = MelmeMex.EnumMelmeMexUploadMsgID.状态上报消息
        ' After the time bytes come controller id 7, work mode 5, device state 0, a two-byte alert
        ' of 0, reserved 9 and reason 1.
        mm.BatchRecData(upload(Cat(ModulePacket.ConvertDateToBytes(New Date(2024, 5, 6, 7, 8, 9)), {7, 5, 0, 0, 0, 9, 1})), itcp, Nothing, track)
        Assert.True(WaitFor(Function() states.Count = 1))
        Assert.Equal("5|7", states(0))
    End Sub

    <Fact>
    Public Sub TrackTid_RoutesEachIdToTheSocketThatLastClaimedIt()
        Dim peerA, peerB As TcpClient
        Dim a = Pair(peerA), b = Pair(peerB)
        Dim track As New ClassTrackTidManager()
        ' A drops A01 from its list; B then claims B02, and A goes away.
        track.SetTrack("A01 B02", a)
        ' A's new list names only B02, so A01 is no longer routed to A and the data sent to A01
        ' reaches no one.
        track.SetTrack("B02", a)
        track.BatchTrack("A01", New Byte() {1})
        Assert.Empty(Received(peerA, 300))
        ' B claims B02 after A did, so B02's data now goes to B.
        track.SetTrack("B02", b)
        ' A is disposed before the send, so the data can only arrive at B.
        a.Dispose()
        track.BatchTrack("B02", New Byte() {2})
        Assert.Equal(New Byte() {2}, Received(peerB))
    End Sub

    <Fact>
    Public Sub MelmeMex_LoginAckCarriesAddressOnlyWhenParametersChange()
        Dim mm As New MelmeMex.ClassMelmeMexManager(False)
        Dim allow = mm.GetLoginAckData("1380000000100000", 1, MelmeMex.EnumMelmeMexLoginAck.允许登录, "127.0.0.1", 9000, EnumTerminalLoginMode.tcp)
        ' The two calls differ only in the ack code and the login mode, tcp against udp.
        Dim change = mm.GetLoginAckData("1380000000100000", 1, MelmeMex.EnumMelmeMexLoginAck.修改参数, "127.0.0.1", 9000, EnumTerminalLoginMode.udp)
        ' Both bodies are 8 bytes; only 修改参数 fills ip, port and mode after the result byte.
        Dim body = Function(f As Byte()) mm.encrype(1, f.Skip(5).Take(f.Length - 7).ToArray()).Skip(9).Take(8).ToArray()
        ' With 允许登录 only the first byte, 1, is set; ip, port and mode stay zero.
        Assert.Equal(New Byte() {1, 0, 0, 0, 0, 0, 0, 0}, body(allow))
        ' With 修改参数 the first byte is 2, then the four ip bytes, port 9000 as two bytes, and 1 for
        ' udp mode.
        Assert.Equal(Cat({2, 127, 0, 0, 1}, ShortBytes(9000), {1}), body(change))
        ' The upgrade command carries the server's ip(4) and port(2), then the serial number.
        Assert.Equal(Cat({127, 0, 0, 1}, ShortBytes(9000), ShortBytes(5)), body(mm.GetUpgradeData("1380000000100000", 1, "127.0.0.1", 9000, 5)))
        ' Heartbeats go on past serial 32767, each with the XOR of its unescaped bytes.
        For i As Integer = 1 To 33000
            Dim hb = mm.GetServerHeart("1380000000100000", 1)
            If i Mod 37 <> 0 AndAlso i < 32760 Then Continue For
            Assert.NotNull(hb)
            ' The first and last bytes (the 7E frame bytes) are skipped and escaping is undone in
            ' the same order as above.
            Dim raw = System.Text.Encoding.GetEncoding(28591).GetString(hb, 1, hb.Length - 2).Replace(ChrW(&H7D) & ChrW(2), ChrW(&H7E)).Replace(ChrW(&H7D) & ChrW(1), ChrW(&H7D))
            Dim un = System.Text.Encoding.GetEncoding(28591).GetBytes(raw)
            ' The last unescaped byte must equal the XOR of all the bytes before it.
            Assert.Equal(XorOf(un.Take(un.Length - 1)), un.Last())
        Next
    End Sub
#End Region

#Region "TELVILIN, LordaVo, MC8000, JT606, TordaTor"
    <Fact>
    Public Sub TELVILIN_LoginAndHeartbeatReplies()
        Dim tv As New TELVILIN.ClassTELVILIN("user", "pw", 60)
        Dim peer As TcpClient
        Dim itcp = Pair(peer)
        ' A header is four four-byte fields: magic, message id, sequence number and body length.
        Dim header = Function(msg As TELVILIN.EnumMsgID, seq As Integer, len As Integer) Cat(Int32Bytes(TELVILIN.EnumMagicCommand.一般通讯包), Int32Bytes(msg), Int32Bytes(seq), Int32Bytes(len))
        ' Each login field is padded with spaces to eight ASCII bytes, so user plus password make
        ' the body length of 16.
        Dim field = Function(s As String) System.Text.Encoding.ASCII.GetBytes(s.PadRight(8))
        tv.BatchRec(Cat(header(TELVILIN.EnumMsgID.登陆请求, 7, 16), field("user"), field("pw")), itcp)
        ' The reply repeats sequence 7 and has a four-byte body holding the error code 成功.
        Assert.Equal(Cat(header(TELVILIN.EnumMsgID.登陆回应, 7, 4), Int32Bytes(TELVILIN.EnumErrorCode.成功)), Received(peer))
        tv.BatchRec(Cat(header(TELVILIN.EnumMsgID.登陆请求, 8, 16), field("user"), field("bad")), itcp)
        ' A wrong password gets the same layout with 查询失败, echoing sequence 8.
        Assert.Equal(Cat(header(TELVILIN.EnumMsgID.登陆回应, 8, 4), Int32Bytes(TELVILIN.EnumErrorCode.查询失败)), Received(peer))
        tv.BatchRec(header(TELVILIN.EnumMsgID.心跳消息, 9, 0), itcp)
        ' The heartbeat reply uses the 成功响应包 magic and has only three fields: no length field and
        ' no body.
        Assert.Equal(Cat(Int32Bytes(TELVILIN.EnumMagicCommand.成功响应包), Int32Bytes(TELVILIN.EnumMsgID.心跳消息), Int32Bytes(9)), Received(peer))
    End Sub

    <Fact>
    Public Sub LordaVo_ParameterAnswerIsAckedAndReadQueryIsBuilt()
        Dim lv As New LordaVo.ClassLordaVo()
        Dim acks As New List(Of Byte())
        Dim answers As New List(Of String)
        AddHandler lv.NeedSendAck, Sub(o, ip, port, bytes) acks.Add(bytes)
        AddHandler lv.RecCommandACK, Sub(o, info, tid) answers.Add(tid & ":" & info)
        ' 40 40 50 65, length(2), id(4), sequence(4), command 22, content length, content, sum(2), 0D 0A
        Dim content = Cat({CByte(LordaVo.EnumQueryCommand.查询车台ID号)}, System.Text.Encoding.ASCII.GetBytes("123"))
        ' The length 24 is the whole packet: 4 + 2 + 4 + 4 for header, length, id and sequence, 2
        ' for command and content length, 4 for content, 2 for the sum and 2 for 0D 0A.
        Dim pkt = Cat({&H40, &H40, &H50, &H65}, ShortBytes(24), Int32Bytes(1001), Int32Bytes(5), {&H22, CByte(content.Length)}, content, {0, 0, &HD, &HA})
        lv.BatchRec(pkt, "127.0.0.1", 6000)
        Assert.True(WaitFor(Function() answers.Count = 1))
        ' The tid comes from id 1001 and the answer from the content after the query code, "123".
        Assert.Equal("1001:123", answers(0))
        Dim ack = acks.Single()
        ' The ack's command sits at index 14, where the received packet has its command.
        Assert.Equal(CByte(LordaVo.EnumLordaVoCommand.下发确认信息), ack(14))
        ' The ack's content, from index 16, repeats the received packet's length, id and sequence,
        ' bytes 4 to 15.
        Assert.Equal(pkt.Skip(4).Take(12), ack.Skip(16).Take(12))

        Dim query = CType(lv.QueryPara("1001", 6, LordaVo.EnumQueryCommand.查询车台端口号), Byte())
        ' The query uses command &H4A with a one-byte content holding the query code.
        Assert.Equal(New Byte() {&H4A, 1, CByte(LordaVo.EnumQueryCommand.查询车台端口号)}, query.Skip(14).Take(3).ToArray())
        Assert.Equal(New Byte() {&HD, &HA}, query.Skip(query.Length - 2).ToArray())
        ' The length field holds the whole packet's length, as in the received packet above.
        Assert.Equal(ShortBytes(query.Length), query.Skip(4).Take(2).ToArray())
    End Sub

    <Fact>
    Public Sub MC8000_DataChannelFrameIsCheckedAndRead()
        Dim mc As New MC8000.ClassMC8000()
        Dim got As New List(Of String)
        ' Each record holds tid, command name and data as hyphenated hex, so one string checks all
        ' three.
        AddHandler mc.RecDataProtocolPacket, Sub(s, data, cmd, tid, t) got.Add(String.Format("{0},{1},{2}", tid, cmd, BitConverter.ToString(data)))
        ' after version(2) and id(4): FF D9, two ids, command, 0, length (little-endian), 0, data
        Dim body = Cat({&HFF, &HD9, 1, 2, CByte(MC8000.EnumTerminalCommand.应答内容), 0, 3, 0, 0}, {7, 8, 9})
        ' 12345 is the id that the handler must report as tid.
        Dim frame = mc.EscapDataChannel(12345, 0, body)
        Assert.Equal(New Byte() {&H7E, &H7E}, frame.Take(2).ToArray())
        ' The two bytes after 7E 7E hold the length of the whole frame.
        Assert.Equal(frame.Length, CInt(ModulePacket.GetShortFromByteArray(frame, 2)))
        mc.BatchRecDataChannelPacket(Nothing, frame)
        Assert.Equal({"12345,应答内容,07-08-09"}, got)
        ' A frame whose CRC does not match is dropped.
        frame(6) = frame(6) Xor &HFF
        mc.BatchRecDataChannelPacket(Nothing, frame)
        Assert.Single(got)
    End Sub

    <Fact>
    Public Sub JT606_FrameLayout()
        Dim jt As New JT606.ClassJT606 With {.ID = 5}
        Dim s = jt.EscapeBasic(JT606.EnumCommand.读当前油位值, "AB")
        ' The frame starts with @ and the ID as two digits, then the command text and the "AB"
        ' data, two hex check digits and a closing #.
        Assert.Matches("^@05E02AB[0-9A-F]{2}#$", s)
    End Sub

    <Fact>
    Public Sub TordaTorJet_RegisterPositionAndSync()
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        ' The listener only supplies a port for the simulated terminal's constructor; it never
        ' accepts and is stopped at the end.
        Dim terminal As New TordaTor.ClassJetTerminalProtocol("T1234567890123456789", "127.0.0.1", CType(l.LocalEndpoint, IPEndPoint).Port)
        Dim jet As New TordaTor.ClassJetProtocol()
        Dim peer As TcpClient
        Dim itcp = Pair(peer)
        Dim positions As New List(Of ClassSendMsg)
        AddHandler jet.RecPosPacket, Sub(s, cmd, m, data) positions.Add(m)

        ' A position before registration is answered with a registration request.
        jet.BatchRec(terminal.GeneratePos(113.5, 22.25, 90, 40), itcp)
        ' An unregistered terminal's position is answered with a frame starting AA 75 and the
        ' 设备注册包 command, and raises no position event, as the later Single confirms.
        Assert.Equal(New Byte() {&HAA, &H75, CByte(TordaTor.EnumCommand.设备注册包)}, Received(peer).Take(3).ToArray())
        jet.BatchRec(terminal.EscapBasicPakcet(TordaTor.EnumCommand.设备注册包, terminal.GenerateRegisterPacket()), itcp)
        jet.BatchRec(terminal.GeneratePos(113.5, 22.25, 90, 40), itcp)
        Dim sm = positions.Single()
        Assert.Equal("T1234567890123456789", sm.MyTerminalID)
        ' Longitude and latitude are compared to four decimal places.
        Assert.Equal(113.5, sm.MyRecLongtitude, 4)
        Assert.Equal(22.25, sm.MyRecLatitude, 4)
        Assert.Equal(90, CInt(sm.MyRecAngel))
        Assert.Equal(40, CInt(sm.MyRecSpeed))
        ' A heading above 327 degrees is built and read back as it is.
        jet.BatchRec(terminal.GeneratePos(113.5, 22.25, 350, 40), itcp)
        ' 350 degrees comes back unchanged.
        Assert.Equal(350, CInt(positions.Last().MyRecAngel))
        jet.BatchRec(terminal.GetEmptyPacket(TordaTor.EnumCommand.同步包), itcp)
        Assert.Equal(New Byte() {&HAA, &H75, CByte(TordaTor.EnumCommand.同步包)}, Received(peer).Take(3).ToArray())
        ' The reply to 取消报警 comes under the alert command; its result marks it as a reply, not a position.
        Dim results As New List(Of String)
        AddHandler jet.RecCancelAlertCutOilResult, Sub(s, cmd, r, data, tid) results.Add(r.ToString() & "|" & tid)
        ' A position-shaped packet built under the alert command, with two content bytes.
        Dim ack = terminal.EscapBasicPakcet(TordaTor.EnumCommand.报警包, {&H10, 0})
        ' Byte 5 is overwritten with the result code, which marks the packet as a reply.
        ack(5) = TordaTor.EnumResult.取消报警成功
        ' Changing byte 5 invalidates the check, so the last byte is recomputed as the XOR check
        ' over the packet.
        ack(ack.Length - 1) = ModuleFuctions.GetXorCrcLastIsCrc(ack)
        jet.BatchRec(ack, itcp)
        Assert.Equal({"取消报警成功|T1234567890123456789"}, results)
        ' Still only two positions: the reply under the alert command was not read as a position.
        Assert.Equal(2, positions.Count)
        l.Stop()
    End Sub
#End Region

#Region "Solnetro, XFGPSConvert, ZJXL"
    <Fact>
    Public Sub Solnetro_FlowMeterRecordIsReadAndAcked()
        Dim sa As New SolnetroProtocol.ClassSolnetroProtocolAnalyze()
        Dim peer As TcpClient
        Dim itcp = Pair(peer)
        ' The message is disposed after the event, so its fields are read in the handler.
        Dim got As New List(Of String)
        ' Every field is captured as text inside the handler, with latitude and longitude rounded
        ' to four places to match the expected values.
        AddHandler sa.RecLLJOilMsg, Sub(s, m) got.Add(String.Join("|", m.MyTerminalID, Math.Round(m.MyRecLatitude, 4), Math.Round(m.MyRecLongtitude, 4), m.MyRecSpeed, m.MyRecAngel, m.Distance, m.MyRecDate.ToString("yyyy-MM-dd HH:mm:ss"), m.IsPowerOn, m.IsLoadOn))
        ' '&', id(5), time(3), date(3), lat 22 33.4567', ?, lng 113 31.23455' (no fix), speed 012 / angle 090,
        ' status(4), ?, voltage, ?, then mileage(5), temperature, date(6) and four 4-byte values.
        Dim rec = Cat({&H26, &H13, &H80, 0, 0, 1, &H12, &H30, 0, &H6, &H5, &H24, &H22, &H33, &H45, &H67, 0,
                       &H11, &H33, &H12, &H34, &H50, &H1, &H20, &H90, &H60, 0, &H4, 0, 0, &H8C, 0},
                      {0, 0, 1, &H23, &H45}, {25}, {&H24, &H5, &H6, &H7, &H8, &H9},
                      {0, 0, 0, 1}, {0, 0, 0, 2}, {0, 0, 0, 3}, {0, 0, 0, 4})
        sa.BatchTcp(itcp, rec)
        ' The latitude bytes 22 33 45 67 give 22 degrees and 33.4567 minutes, so 22 + 33.4567 /
        ' 60; the mileage bytes 00 00 01 23 45 give 12345; the raw speed field 012 is expected to
        ' come out as 22, while the angle 090 stays 90.
        Assert.Equal(String.Join("|", "1380000001", Math.Round(22 + 33.4567 / 60, 4), Math.Round(113 + 31.23455 / 60, 4), 22, 90, 12345,
                                 "2024-05-06 07:08:09", EnumIsPowerOn.点火, EnumLoadOnState.停转), got.Single())
        ' The record is answered with one byte, 170 (&HAA).
        Assert.Equal(New Byte() {170}, Received(peer))
    End Sub

    <Fact>
    Public Sub I2_PassThroughPayloadMayHoldACommaByte()
        Dim m As New ClassI2Manager()
        Dim got As New List(Of String)
        AddHandler m.recI2TransMitData, Sub(o, tid, content) got.Add(tid & "|" & System.Text.Encoding.ASCII.GetString(content))
        ' The frame BatchSend writes: *HQ,tid,I2,time,T interval,flag,length,payload#
        Dim frame As String = "*HQ,1380000001,I2,120000,T5,1,3,a,b#"
        m.BatchRecI2(frame, System.Text.Encoding.ASCII.GetBytes(frame), Nothing)
        Assert.Equal("1380000001|a,b", got.Single())
    End Sub

    <Fact>
    Public Sub XFGPSConvert_PositionBecomesXmlCommand()
        Dim xf As New XFGPSConvert.ClassXFGPSConvert()
        Dim sm As New ClassSendMsg With {.MyRecLongtitude = 113.5, .MyRecLatitude = 22.25, .MyRecAngel = 0, .MyRecSpeed = 30, .IsLoadOn = EnumLoadOnState.正转}
        ' With an empty plate the number 12345 is zero-padded to 11 digits and used for both SJHM
        ' and CPH.
        Dim doc = XDocument.Parse(xf.ConvertForGaldaRex(sm, "", "12345"))
        Dim content = doc.Root.Element("MsgContent")
        Assert.Equal("GPS99", doc.Root.Element("MsgType").Value)
        Assert.Equal("00000012345", content.Element("SJHM").Value)
        Assert.Equal("00000012345", content.Element("CPH").Value)
        ' An angle of 0 gives FX 90 here, while Convert below gives 270 for the same angle.
        Assert.Equal("90", content.Element("FX").Value)
        ' CLZT is 0302 for the 正转 load state.
        Assert.Equal("0302", content.Element("CLZT").Value)
        ' Convert rotates the other way and reports 出水 for a vehicle with ignition on.
        sm.IsLoadOn = EnumLoadOnState.停转
        sm.IsPowerOn = EnumIsPowerOn.点火
        Dim doc2 = XDocument.Parse(xf.Convert(sm, "粤A1", "12345"))
        Assert.Equal("270", doc2.Root.Element("MsgContent").Element("FX").Value)
        ' With the 停转 load state and ignition 点火, CLZT becomes 0303.
        Assert.Equal("0303", doc2.Root.Element("MsgContent").Element("CLZT").Value)
        Assert.Equal("粤A1", doc2.Root.Element("MsgContent").Element("CPH").Value)
        ' A command file with no whitespace between sub-commands reads back every one of them.
        Dim fn = IO.Path.Combine(IO.Path.GetTempPath(), "xf_" & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.WriteAllText(fn, "<MainMsg><MsgContent><SJHM>1</SJHM><CPH>粤A1</CPH><FX>90</FX></MsgContent></MainMsg>")
        Try
            Dim back = New XFGPSConvert.ClassXFXMLOpr().ReadFromFile(fn)
            Assert.Equal({"1", "粤A1", "90"}, back.Single().SubCmdList.Select(Function(c) c.CmdValue))
        Finally
            IO.File.Delete(fn)
        End Try
    End Sub

    <Fact>
    Public Sub ZJXL_DesTranscodingAndResults()
        Dim tc As New ZJXL.ClassTransCode()
        ' Encode gives upper-case hex, and Decode reverses it exactly for the JSON text below.
        Assert.Equal("67C87CC96639CFE7", tc.Encode("abc"))
        Dim json = "{""status"":1001,""result"":""ok""}"
        Assert.Equal(json, tc.Decode(tc.Encode(json)))
        Dim login = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ZJXL.ClassLoginResult)(tc.Decode(tc.Encode(json)))
        Assert.Equal(ZJXL.EnumLoginResult.接口执行成功, login.status)
        ' ToString combines the login label, the status name and the result text.
        Assert.Equal("登录:接口执行成功,结果:ok", login.ToString())

        ' Track results carry 1/600000 degree and UTC milliseconds.
        Dim track = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ZJXL.ClassHisTrackPositionResult)(
            "{""status"":1016,""result"":[{""lat"":13500000,""lon"":68100000,""spd"":40,""drc"":90,""utc"":""0"",""Vno"":""浙A1""}]}")
        Assert.Equal(ZJXL.EnumLoginResult.令牌失效, track.status)
        Dim p = track.result.Single()
        ' Coordinates are in 1/600000 degree: 13500000 / 600000 = 22.5 and 68100000 / 600000 =
        ' 113.5.
        Assert.Equal(22.5D, p.lat)
        Assert.Equal(113.5D, p.lon)
        ' drc maps to agl, kept at 90.
        Assert.Equal(90US, p.agl)
        ' A utc of "0" is expected to equal GetDateFromUtcMs applied to the local base UTC offset
        ' in milliseconds, so the reader shifts the zero time by the local offset.
        Assert.Equal(ModulePacket.GetDateFromUtcMs(CLng(TimeZoneInfo.Local.BaseUtcOffset.TotalMilliseconds)), CDate(p.utc))
    End Sub
#End Region

#Region "watermark, work sheet, WuLiu, landaVel, Mapx"
    <Fact>
    Public Sub ImageWaterMark_TextLandsInTheChosenCorner()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "watermark" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim src = IO.Path.Combine(dir, "a.png"), dst = IO.Path.Combine(dir, "b.png")
        ' A plain white 400 × 200 image, so any strongly red pixel can only come from the
        ' watermark.
        Using bmp As New Bitmap(400, 200)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
            End Using
            bmp.Save(src, Imaging.ImageFormat.Png)
        End Using
        Dim wm As New Imag_writer.ClassImageWaterMark()
        wm.AddWaterMarkText(src, dst, Imag_writer.EnumWaterMarkType.文字水印, "WM", Imag_writer.EnumWaterMarkPosition.右下角, 20, Color.Red)
        Using img As New Bitmap(dst)
            Dim red = Function(x0 As Integer, y0 As Integer) As Boolean
                          ' Scans a 200 × 100 quadrant for a pixel with R above 150 and G and B
                          ' below 120, which accepts anti-aliased red text.
                          For x = x0 To x0 + 199
                              For y = y0 To y0 + 99
                                  Dim c = img.GetPixel(x, y)
                                  If c.R > 150 AndAlso c.G < 120 AndAlso c.B < 120 Then Return True
                              Next
                          Next
                          Return False
                      End Function
            ' The bottom-right quadrant must hold red text and the top-left quadrant none.
            Assert.True(red(200, 100))
            Assert.False(red(0, 0))
        End Using
        ' The directory is deleted only after the Bitmap above is disposed, since a Bitmap loaded
        ' from a file holds that file open.
        IO.Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub TerminalWorkSheet_PointBytesRoundTrip()
        Dim ws As New TerminalWorkSheet.ClassTerminalWorkSheet()
        Dim pt As New TerminalWorkSheet.ClassTerminalWorkSheetPoint With {.StartTime = "0930", .WorkTime = 600}
        pt.workProperty.GpsWorkState = TerminalWorkSheet.EnumGpsWorkStateForWorkSheet.GPS不开
        pt.workProperty.PowerOffMod = TerminalWorkSheet.EnumPowerOffForWorkSheet.GPS定位成功
        pt.workProperty.IsWorkSheetEnabled = TerminalWorkSheet.EnumIsWorkSheetEnabled.有效
        ' The point goes into slot 2; the other slots are left as they were.
        ws.UpdateData(pt, 2)
        Dim hex = ws.ToBytesString()
        ' 720 hex characters are 360 bytes; each point takes five bytes, ten hex characters, so
        ' slot 2 starts at character 20.
        Assert.Equal(720, hex.Length)
        ' Slot 2 is the property byte 30, the start time 0930 and the two work-time bytes for 600.
        Assert.Equal("300930" & BitConverter.ToString(ShortBytes(600)).Replace("-", ""), hex.Substring(20, 10))
        ' Slot 0, never filled, reads as five FF bytes.
        Assert.Equal("FFFFFFFFFF", hex.Substring(0, 10))

        Dim back As New TerminalWorkSheet.ClassTerminalWorkSheet()
        ' The reader gets a copy of WorkSheetData, so nothing it does can touch ws.
        Assert.True(back.FromBytesString(CType(ws.WorkSheetData.Clone(), Byte())))
        With back.workSheetPoint(2)
            Assert.Equal("0930", .StartTime)
            Assert.Equal(600US, .WorkTime)
            Assert.Equal(TerminalWorkSheet.EnumGpsWorkStateForWorkSheet.GPS不开, .workProperty.GpsWorkState)
            Assert.Equal(TerminalWorkSheet.EnumPowerOffForWorkSheet.GPS定位成功, .workProperty.PowerOffMod)
        End With
        ws.RemoveData(2)
        ' After RemoveData slot 2 reads as five zero bytes, not the FF of a never-filled slot.
        Assert.Equal("0000000000", ws.ToBytesString().Substring(20, 10))
    End Sub

    <Fact>
    Public Sub WuLiuAndLandaVel_RecordsRoundTripThroughText()
        Dim v As New WuLiu.ClassWuLiuVendors With {.sn = 4, .vendorId = "V4", .vendorName = "顺丰", .vendorTel = "95338", .createDate = New Date(2024, 1, 2, 3, 4, 5)}
        Dim v2 As New WuLiu.ClassWuLiuVendors()
        ' ToString's comma-separated text, split, is what FromStr reads; writing again must give
        ' the same text.
        Assert.True(v2.FromStr(v.ToString().Split(","c)))
        Assert.Equal(v.ToString(), v2.ToString())
        Assert.Equal(New Date(2024, 1, 2, 3, 4, 5), v2.createDate)
        ' Two fields are too few, so FromStr returns False.
        Assert.False(v2.FromStr({"1", "2"}))

        Dim s As New WuLiu.ClassWuLiuStore With {.sn = 2, .storeId = "S2", .storeDesc = "仓", .lng = 113.5, .lat = 22.5, .createDate = New Date(2024, 1, 2)}
        Dim s2 As New WuLiu.ClassWuLiuStore()
        Assert.True(s2.FromStr(s.ToString().Split(","c)))
        Assert.Equal(s.ToString(), s2.ToString())

        Dim o As New landaVel.ClassObjLib With {.Sn = 1, .CreateDate = New Date(2024, 3, 4), .Memo = "m", .Types = 2, .ObjName = "松", .LocalLevel = 3, .ObjCode = "C", .ObjLatinName = "Pinus", .UpLevelId = 9}
        Dim o2 As New landaVel.ClassObjLib()
        ' The landaVel classes read the whole string rather than a field array.
        Assert.True(o2.FromStr(o.ToString()))
        Assert.Equal(o.ToString(), o2.ToString())
        Dim t As New landaVel.ClassTypeCode With {.Sn = 5, .CreateDate = New Date(2024, 3, 4), .Memo = "m", .TypeCode = 7, .TypeName = "科", .UpLevel = 1}
        Dim t2 As New landaVel.ClassTypeCode()
        Assert.True(t2.FromStr(t.ToString()))
        Assert.Equal(t.ToString(), t2.ToString())
        ' "a,b" is rejected, as two fields are not enough.
        Assert.False(t2.FromStr("a,b"))
    End Sub

    <Fact>
    Public Sub Mapx_PointsAndZoneLines()
        Dim zone As New Mapx.MMLine With {.infoName = "Z1", .sn = 3, .lineType = 401, .lineWidth = 2, .isVisible = True}
        ' The four corners of a one-degree square from 113 to 114 east and 22 to 23 north.
        For Each p In {New Mapx.MMapPoint(113, 22), New Mapx.MMapPoint(114, 22), New Mapx.MMapPoint(114, 23), New Mapx.MMapPoint(113, 23)}
            zone.AddPt(p)
        Next
        Assert.True(zone.IsPointInPolyGon(New Mapx.MMapPoint(113.5, 22.5)))
        Assert.False(zone.IsPointInPolyGon(New Mapx.MMapPoint(114.5, 22.5)))
        ' A point in line with an edge but beyond its ends is not on it; a point inside is at 0.
        Assert.False(zone.IsContainsPoint(New Mapx.MMapPoint(116, 22), 1))
        Assert.Equal(0.0, zone.GetPointToRegionDistance(New Mapx.MMapPoint(113.5, 22.5)))
        ' Points added one by one travel in the transfer text.
        Dim sent As New Mapx.MMLine()
        ' The transfer text from the zone's points fills a new line with all four of them.
        Assert.True(sent.FromStrForTrans(zone.ToStringRoadPointsForTrans()))
        Assert.Equal(4, sent.GetPts().Length)
        ' A new points text replaces the old segments.
        Dim road As New Mapx.MMLine With {.points = "113//22*114//22*"}
        ' Setting points again replaces the segments built from the first text.
        road.points = "120//30*121//30*"
        ' A point on the old segment no longer counts, and one on the new segment does.
        Assert.False(road.IsContainsPoint(New Mapx.MMapPoint(113.5, 22), 1))
        Assert.True(road.IsContainsPoint(New Mapx.MMapPoint(120.5, 30), 1))
        Dim pl As New Mapx.MMLine With {.points = "113.5//22.5"}
        ' A single "X//Y" text is read as one point with float coordinates.
        Assert.Equal(113.5F, pl.GetPointFromPointstr().X)
        Assert.Equal(22.5F, pl.GetPointFromPointstr().Y)
        ' A repeated point in the received segments does not drop the points after it.
        Dim rec As New Mapx.MMLine()
        ' Of the four points sent, the third repeats the first; three distinct points are kept,
        ' and the last is not lost.
        rec.AddRecLineStr(0, "113//22*114//22*113//22*115//23*")
        rec.FinishAddRecLineStr()
        Assert.Equal(3, rec.GetPts().Length)

        Dim mp As New Mapx.MMapPoint()
        ' FromMML copies the line's name and sn and takes the zone's first point, saved with five
        ' decimals.
        Assert.True(mp.FromMML(zone))
        Assert.Equal("Z1", mp.PtName)
        Assert.Equal(3, mp.LineSn)
        Assert.Equal("113.00000//22.00000", mp.ToSaveStr())
        Dim back As New Mapx.MMapPoint()
        ' ToString's comma-separated text, split, reads back into an equal point.
        Assert.True(back.FromStr(mp.ToString().Split(","c)))
        Assert.Equal(mp.ToString(), back.ToString())
        Assert.False(New Mapx.MMapPoint().FromStr({"a"}))
        ' Even with a name set, two fields are rejected.
        Assert.False((New Mapx.MMapPoint With {.PtName = "P"}).FromStr({"a", "b"}))

        Dim zones As New List(Of ClassZoneAlertSet) From {New ClassZoneAlertSet With {.PtSn = 8}, New ClassZoneAlertSet With {.PtSn = 9}}
        ' The result is the list index of the entry with PtSn 9, which is 1, and -1 when no entry
        ' matches.
        Assert.Equal(1, New Mapx.ClassMMLineManager().IsMaplistContainsPtsn(zones, 9))
        Assert.Equal(-1, New Mapx.ClassMMLineManager().IsMaplistContainsPtsn(zones, 1))
    End Sub
#End Region

End Class
