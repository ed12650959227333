Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports WindowsControlLibrary

''' <summary>
''' 003 root servers, clients and protocol classes. Network only on 127.0.0.1, every wait
''' bounded.
''' </summary>
Public Class ServersTests

    Private Const WaitMs As Integer = 5000

    ''' <summary>Reads from the stream until count bytes arrived or the read times out.</summary>
    Private Shared Function ReadBytes(ns As NetworkStream, count As Integer) As Byte()
        ' Setting the timeout on every call means a stalled peer makes Read throw after WaitMs
        ' instead of blocking the test for ever.
        ns.ReadTimeout = WaitMs
        Dim buf(count - 1) As Byte
        Dim got As Integer = 0
        ' The loop is needed because one Read may return fewer bytes than asked: TCP keeps no
        ' message boundaries, so an answer can arrive in several pieces. With count 0 the array is
        ' empty and the loop never runs.
        While got < count
            Dim n = ns.Read(buf, got, count - got)
            ' A zero-byte read means the peer closed its side, so the bytes gathered so far are
            ' returned.
            If n = 0 Then Exit While
            got += n
        End While
        ' Trims the buffer to the bytes actually read. A short read then compares unequal to the
        ' expected array instead of passing with trailing zeros.
        Array.Resize(buf, got)
        Return buf
    End Function

#Region "TCP/UDP servers and clients"

    <Fact>
    Public Sub TcpServer_AcceptsTerminal_CutsItsPackets_AndAnswersEach()
        Dim port = FreeTcpPort()
        Dim server As New ClassTcpServer
        Dim pm As New ClassPacketManager
        Dim packets As New List(Of Byte())
        ' Set only for the connected state, so writing waits until the server has taken the
        ' terminal.
        Dim connected As New ManualResetEventSlim
        ' The caller joins them as the gateway does: data → packet cutter → answer on the same TITCP.
        AddHandler server.ConnectedState, Sub(s, st)
                                              If st.SocketConnState = EnumConnectState.已连接 Then connected.Set()
                                          End Sub
        ' Each received chunk goes to the packet manager together with the connection it came
        ' from, so the cutter can hand that connection back with each whole packet.
        AddHandler server.DataArrival, Sub(s, st, data) pm.BatchRecData(data, st.Itcp)
        AddHandler pm.RecEntireData, Sub(s, packet, itcp)
                                         SyncLock packets
                                             packets.Add(packet)
                                         End SyncLock
                                         ' The answer is AA plus the packet's first byte, framed
                                         ' by GetEscap. For body1 it goes out as 5B AA 01 5D,
                                         ' which the terminal reads back below.
                                         itcp.Send(CType(pm.GetEscap(New Byte() {&HAA, packet(0)}), Byte()))
                                     End Sub
        server.Listen(port)
        Try
            Using term As New TcpClient()
                term.Connect(IPAddress.Loopback, port)
                Assert.True(connected.Wait(WaitMs))
                ' Two frames in one write; their bodies hold the flag bytes 5B, 5D and 5A, which the
                ' framing escapes and the cutter restores.
                Dim body1 As Byte() = {&H1, &H5B, &H5D}
                Dim body2 As Byte() = {&H2, &H5A}
                ' The leading 00 lies outside any 5B..5D frame; the two-packet count below shows
                ' it produces no packet.
                Dim wire = Cat(New Byte() {&H0}, CType(pm.GetEscap(body1), Byte()), CType(pm.GetEscap(body2), Byte()))
                ' Traced from the expected wire: each frame opens with 5B and closes with 5D.
                ' Inside it 5B becomes 5A 01, 5D becomes 5E 01 and 5A becomes 5A 02, so body1 01
                ' 5B 5D travels as 01 5A 01 5E 01.
                Assert.Equal(New Byte() {&H0, &H5B, &H1, &H5A, &H1, &H5E, &H1, &H5D, &H5B, &H2, &H5A, &H2, &H5D}, wire)
                term.GetStream().Write(wire, 0, wire.Length)

                ' Eight bytes are two four-byte answers, one per frame, in the order the frames
                ' were sent.
                Dim answers = ReadBytes(term.GetStream(), 8)
                Assert.Equal(New Byte() {&H5B, &HAA, &H1, &H5D, &H5B, &HAA, &H2, &H5D}, answers)
                SyncLock packets
                    Assert.Equal(2, packets.Count)
                    Assert.Equal(body1, packets(0))
                    Assert.Equal(body2, packets(1))
                End SyncLock
                ' The server lists one connection: the terminal, still open inside the Using
                ' block.
                Assert.Equal(1, server.GetTcpListItems.Count)
            End Using
        Finally
            ' Closed in Finally, so the listening socket is released even when an assertion fails.
            server.Close()
        End Try
        ' Data bytes 5A 01 and 5E 01 travel as 5A 02 01 and 5E 02 01.
        Dim body As Byte() = {&H5A, &H1, &H5E, &H1}
        ' From here the packet manager is used on its own, after the server is closed, fed
        ' directly with no connection.
        packets.Clear()
        ' This body holds the escape markers themselves. It checks that a literal 5A 01 comes back
        ' as 5A 01 and is not restored to 5B.
        pm.BatchRecData(CType(pm.GetEscap(body), Byte()), Nothing)
        Assert.Equal(body, packets(0))
    End Sub

    <Fact>
    Public Sub TcpServer_StaysClosedAfterClose()
        Dim port = FreeTcpPort()
        Dim server As New ClassTcpServer
        Dim connected As New ManualResetEventSlim
        ' Any state change sets the event; only the first connection matters here.
        AddHandler server.ConnectedState, Sub(s, st) connected.Set()
        server.Listen(port)
        ' Close comes while the accept that follows the first client is pending.
        Using first As New TcpClient()
            first.Connect(IPAddress.Loopback, port)
            Assert.True(connected.Wait(WaitMs))
            ' Gives the server time to start its next accept before this client goes, so Close
            ' lands while that accept is pending.
            Thread.Sleep(300)
        End Using
        server.Close()
        ' Lets any work set off by the close finish before the port is probed.
        Thread.Sleep(500)
        Using term As New TcpClient()
            ' A refused connection throws SocketException. If the pending accept had brought
            ' listening back after Close, Connect would succeed and the assertion would fail.
            Assert.ThrowsAny(Of SocketException)(Sub() term.Connect(IPAddress.Loopback, port))
        End Using
    End Sub

    <Fact>
    Public Sub TcpServerAr_EchoesWhatArrives_AndCountsTheClient()
        Dim port = FreeTcpPort()
        Dim server As New ClassTcpServerAr(2, 1024)
        Dim arrived As Byte() = Nothing
        Dim count As Integer = 0
        Dim gotData As New ManualResetEventSlim
        ' Records the server's count of connected clients at each state change; with one terminal
        ' it must be 1.
        AddHandler server.ConnectedState, Sub(s, st) count = st.ConnectedCount
        AddHandler server.DataArrival, Sub(s, st, data)
                                           arrived = data
                                           gotData.Set()
                                       End Sub
        server.Listen(port)
        Try
            Using term As New TcpClient()
                term.Connect(IPAddress.Loopback, port)
                Dim msg = Encoding.ASCII.GetBytes("ping-1234")
                term.GetStream().Write(msg, 0, msg.Length)
                ' The server echoes what it gets, so reading the same bytes back shows the message
                ' went in and came out whole.
                Assert.Equal(msg, ReadBytes(term.GetStream(), msg.Length))
                ' DataArrival is raised on a server thread, so the test waits for it before
                ' reading arrived.
                Assert.True(gotData.Wait(WaitMs))
                Assert.Equal(msg, arrived)
                Assert.Equal(1, count)
                ' A longer message after a short one arrives whole.
                Dim longer = Encoding.ASCII.GetBytes("ping-1234567890")
                term.GetStream().Write(longer, 0, longer.Length)
                Assert.Equal(longer, ReadBytes(term.GetStream(), longer.Length))
                Assert.Equal(longer, arrived)
            End Using
        Finally
            server.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TcpClient_ConnectsSendsAndReceives()
        Dim client As New ClassTcpClient
        Dim gotData As New ManualResetEventSlim
        Dim received As Byte() = Nothing
        AddHandler client.DataArrival, Sub(s, st, data)
                                           received = data
                                           gotData.Set()
                                       End Sub
        ' The connect action receives the listener's port; the body gets the accepted server-side
        ' socket.
        WithPeer(Sub(port) client.Connect("127.0.0.1", port),
                 Sub(peer)
                     ' Polled rather than waiting for ConnectedState: the client writes a log line on
                     ' its connect thread before raising it.
                     WaitFor(Function() client.IsConnected AndAlso client.Client IsNot Nothing AndAlso client.Client.Connected, WaitMs)
                     Assert.True(client.IsConnected)
                     ' SendUtf8 encodes as UTF-8, where each of the two Chinese characters takes
                     ' three bytes. The expected length is therefore the byte count, not the
                     ' character count.
                     client.SendUtf8("hello 终端")
                     Dim expect = Encoding.UTF8.GetBytes("hello 终端")
                     Assert.Equal(expect, ReadBytes(peer.GetStream(), expect.Length))

                     Dim answer = Encoding.ASCII.GetBytes("world")
                     peer.GetStream().Write(answer, 0, answer.Length)
                     Assert.True(gotData.Wait(WaitMs))
                     Assert.Equal(answer, received)
                     ' Disposed inside the body while the peer socket is still open.
                     client.Dispose()
                 End Sub)

        ' The bound overload connects from the local port it is given.
        Dim bound As New ClassTcpClient
        ' A port free at this moment, given to the client as its local port.
        Dim localPort = FreeTcpPort()
        WithPeer(Sub(port) bound.Connect("127.0.0.1", port, "127.0.0.1", localPort),
                 Sub(peer)
                     ' The peer sees the client's source port as its remote port, so equality
                     ' shows the bound overload connected from localPort.
                     Assert.Equal(localPort, CType(peer.Client.RemoteEndPoint, IPEndPoint).Port)
                     bound.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub UdpServer_ReceivesADatagram_AndAnswersTheSender()
        Dim port = FreeUdpPort()
        Dim server As New ClassUdpServer
        Dim fromIp As String = Nothing
        ' The handler reads the sender's address and answers through the same state object,
        ' prefixing "ack:" to the datagram's bytes.
        AddHandler server.DataArrival, Sub(s, st)
                                           fromIp = st.RemoteIp
                                           st.Send(Cat(Encoding.ASCII.GetBytes("ack:"), st.buffer))
                                       End Sub
        server.Bind(port, "127.0.0.1")
        Try
            ' Port 0 lets the system pick the terminal's local port.
            Using term As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
                ' Bounds Receive, so a missing reply throws instead of hanging.
                term.Client.ReceiveTimeout = WaitMs
                Dim msg = Encoding.ASCII.GetBytes("hi")
                term.Send(msg, msg.Length, "127.0.0.1", port)
                Dim rep As New IPEndPoint(IPAddress.Any, 0)
                Dim answer = term.Receive(rep)
                Assert.Equal("ack:hi", Encoding.ASCII.GetString(answer))
                ' The reply comes from the server's bound port, not from another socket.
                Assert.Equal(port, rep.Port)
                Assert.Equal("127.0.0.1", fromIp)
            End Using
        Finally
            server.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BatchEntirePacketForMC8000_FrameSplitAcrossReads_IsRaisedWhole()
        ' 7E 7E is the frame start marker handed to the cutter.
        Dim cutter As New ClassBatchEntirePacket(New Byte() {&H7E, &H7E}, Nothing)
        Dim got As New List(Of String)
        ' Hex strings make whole frames easy to compare.
        AddHandler cutter.RecEntirePacket, Sub(s, p) got.Add(BitConverter.ToString(CType(p, Byte())))
        ' 7E 7E, the frame's whole length in two bytes, then the rest; reads cut the frame and a length field.
        cutter.BatchEntirePacketForMC8000(New Byte() {&H7E, &H7E, 0, 8, 1}, Nothing)
        ' Traced: the first read holds the marker, length 00 08 and one body byte. This read
        ' completes the 8-byte frame 7E 7E 00 08 01 02 03 04 and starts the next frame with only
        ' the high length byte. The third read brings the low byte 06, and the 6-byte frame 7E 7E
        ' 00 06 09 09 closes on that read.
        cutter.BatchEntirePacketForMC8000(New Byte() {2, 3, 4, &H7E, &H7E, 0}, Nothing)
        cutter.BatchEntirePacketForMC8000(New Byte() {6, 9, 9}, Nothing)
        ' Frames are raised in arrival order, each once, and nothing is raised for incomplete
        ' data.
        Assert.Equal({"7E-7E-00-08-01-02-03-04", "7E-7E-00-06-09-09"}, got)
    End Sub

#End Region

#Region "App communication server and transit clients"

    <Fact>
    Public Sub AppCommServer_AnswersLogin_SendsCommand_AndTakesTheAck()
        Dim port = FreeUdpPort()
        Dim udp As New ClassUdpServer
        Dim app As New ClassAppCommServer(False)
        Dim acks As New List(Of UShort)
        ' Joined as the app server program does: UDP in → BatchRec, NeedSendToTerminal → UDP out.
        AddHandler udp.DataArrival, Sub(s, st) app.BatchRec(st.buffer, st)
        ' Commands for the terminal go out through the same UDP socket, to the address and port
        ' the server passes.
        AddHandler app.NeedSendToTerminal, Sub(s, ip, p, bytes) udp.Send(bytes, ip, p)
        AddHandler app.RecClientAck, Sub(s, cmd, ackNo, aub)
                                         SyncLock acks
                                             acks.Add(ackNo)
                                         End SyncLock
                                         ' Removing by IMEI and serial takes the command off the
                                         ' server's resend list; the silence check at the end
                                         ' relies on this.
                                         app.RemoveCmdBySerialNo(aub.tidImei, ackNo)
                                     End Sub
        udp.Bind(port, "127.0.0.1")
        Const imei As String = "860000000000001"
        Try
            Using term As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
                term.Client.ReceiveTimeout = WaitMs
                Dim rep As New IPEndPoint(IPAddress.Any, 0)
                ' The terminal frames its login with the same packet layout: 7D7D, serial, cmd,
                ' user type, device type, IMEI, length, content, 7E7E.
                Dim loginSn As UShort
                ' Escape builds a whole frame and returns its serial through loginSn, which the
                ' login answer must echo.
                Dim login = app.Escape(imei, New Byte() {}, EnumAppUdpCmd.终端登录, EnumAccessDeviceType.安卓, EnumClientUserType.汇联出租车, loginSn)
                term.Send(login, login.Length, "127.0.0.1", port)
                Dim answer = term.Receive(rep)
                ' Content offset: two start bytes, two serial bytes, command, user type, device
                ' type and the IMEI length byte make 8. Then come the IMEI and the two-byte
                ' length, so with this 15-character IMEI the content starts at byte 25.
                Dim contentAt = 8 + imei.Length + 2
                Assert.Equal(New Byte() {&H7D, &H7D}, answer.Take(2).ToArray())
                Assert.Equal(CByte(EnumAppUdpCmd.终端登录应答), answer(4))
                ' Byte 7 holds the IMEI's length, used here to read the IMEI back.
                Assert.Equal(imei, Encoding.ASCII.GetString(answer, 8, answer(7)))
                ' The answer's content begins with the serial of the login it answers.
                Assert.Equal(loginSn, ModulePacket.GetShortFromByteArray(answer, contentAt))
                Assert.Equal(CByte(Voice.EnumTaxiCallAckResult.已应答_成功确认), answer(contentAt + 2))
                Assert.Equal(New Byte() {&H7E, &H7E}, answer.Skip(answer.Length - 2).ToArray())

                ' The server now knows where the terminal is and sends it a command.
                WaitFor(Function() app.GetLoginTerminalList().Contains(imei), WaitMs)
                app.SendAppUdpSubCmd(EnumAppUdpSubCmd.下发定位间隔, imei, EnumAccessDeviceType.安卓, EnumClientUserType.汇联出租车, "30")
                Dim cmd = term.Receive(rep)
                Assert.Equal(CByte(EnumAppUdpCmd.下发命令信息), cmd(4))
                ' Bytes 2 and 3 hold the frame serial, the same place the login serial went.
                Dim cmdSn = ModulePacket.GetShortFromByteArray(cmd, 2)
                ' The content is the sub-command as two bytes followed by its value text, so "30"
                ' sits at contentAt + 2.
                Assert.Equal(CUShort(EnumAppUdpSubCmd.下发定位间隔), ModulePacket.GetShortFromByteArray(cmd, contentAt))
                Assert.Equal("30", Encoding.ASCII.GetString(cmd, contentAt + 2, 2))

                ' The terminal acknowledges the command's serial; the caller drops it from the
                ' resend list, so nothing comes back.
                Dim unusedSn As UShort
                ' The acknowledgement's content is just the command's serial as two bytes.
                Dim ack = app.Escape(imei, CType(ModulePacket.ConvertShortToArray(cmdSn), Byte()), EnumAppUdpCmd.下发命令信息应答, EnumAccessDeviceType.安卓, EnumClientUserType.汇联出租车, unusedSn)
                term.Send(ack, ack.Length, "127.0.0.1", port)
                ' RecClientAck is raised on the UDP receive thread, so the list is read under its
                ' lock.
                WaitFor(Function()
                            SyncLock acks
                                Return acks.Count > 0
                            End SyncLock
                        End Function, WaitMs)
                SyncLock acks
                    Assert.Equal(New UShort() {cmdSn}, acks.ToArray())
                End SyncLock
                ' A short timeout, because silence is all that is expected now.
                term.Client.ReceiveTimeout = 500
                ' A receive timeout throws SocketException. A resent command or any other datagram
                ' would make Receive return, and the assertion would fail.
                Assert.Throws(Of SocketException)(Function() term.Receive(rep))
            End Using
        Finally
            udp.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DataTransitSingleServer_QueuesWhileDown_ThenHandsDataToTheSecondServer()
        Dim conn As New ClassTcpClientAsync(0)
        Dim transit As New ClassDataTransitManagerSingleServer
        ' Init joins the transit manager to the connection before any data is sent.
        transit.Init(conn)
        Try
            ' Not connected yet: the record waits in the queue.
            transit.SendData("13800000001", "POS,13800000001,113.5,22.5;")
            WithPeer(Sub(port) conn.Connect("127.0.0.1", port),
                     Sub(peer)
                         Dim expect = Encoding.Default.GetBytes("POS,13800000001,113.5,22.5;")
                         ' The record queued while down arrives first and unchanged, encoded with
                         ' the system default code page.
                         Assert.Equal(expect, ReadBytes(peer.GetStream(), expect.Length))
                         ' Connected now: the next record goes straight through.
                         WaitFor(Function() conn.IsConnected, WaitMs)
                         ' Once connected, this record goes out on its own after the queue.
                         transit.SendData("13800000001", "NEXT;")
                         Assert.Equal(Encoding.Default.GetBytes("NEXT;"), ReadBytes(peer.GetStream(), 5))
                     End Sub)
        Finally
            ' Disposed in Finally, so the connection closes even when an assertion inside WithPeer
            ' fails.
            conn.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ClientToVeltaRen_LogsIn_ThenForwardsTerminalDataAsBase64()
        Dim conn As New ClassTcpClientAsync(0)
        Dim velta As New ClassClientToVeltaRen(conn, False, "user1", "pwd1")
        ' Lines from the peer are fed back to the client, so it can see the login answer.
        AddHandler conn.DataArrival, Sub(s, st, data) velta.BatchRec(data)
        Try
            WithPeer(Sub(port) conn.Connect("127.0.0.1", port),
                     Sub(peer)
                         ' The client ends lines in CR LF, which ReadLine strips.
                         Dim reader As New StreamReader(peer.GetStream(), Encoding.UTF8)
                         ' Bounds ReadLine, since the reader blocks on this stream.
                         peer.GetStream().ReadTimeout = WaitMs
                         ' On connect the client sends its login request: ##serial,0002,user,pwd CR LF.
                         Assert.Equal("##1,0002,user1,pwd1", reader.ReadLine())
                         ' Data sent before the login is accepted waits in the queue.
                         velta.SendData(New Byte() {&H7E, &H1, &H2, &H7E}, "12345", False)
                         ' The drain timer (1 s) switches itself off while sending is not allowed.
                         Thread.Sleep(1500)
                         ' The answer carries the login's serial 1 and code 1002. After it the
                         ' queued record goes out with the next serial 2, code 1003, the terminal
                         ' ID padded with zeros to 11 digits ("12345" becomes "00000012345") and
                         ' the raw bytes in Base64.
                         Dim ok = Encoding.UTF8.GetBytes("##1,1002,1" & vbCrLf)
                         peer.GetStream().Write(ok, 0, ok.Length)
                         ' Accepted: the queue is drained by its timer.
                         Assert.Equal("##2,1003,00000012345," & Convert.ToBase64String(New Byte() {&H7E, &H1, &H2, &H7E}), reader.ReadLine())
                     End Sub)
        Finally
            conn.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub IxveVioGpsTrans_PositionPacketSentToSecondServer_IsReadBackThere()
        Dim port = FreeTcpPort()
        Dim server As New ClassTcpServer
        Dim reader As New ClassIxveVioGpsTrans
        Dim got As ClassSendMsg = Nothing
        Dim gotPos As New ManualResetEventSlim
        ' The reader gets raw received chunks, so BatchRecPacket does its own framing.
        AddHandler server.DataArrival, Sub(s, st, data) reader.BatchRecPacket(data, st.Itcp)
        AddHandler reader.recPosition, Sub(o, sm, overSpeed, emergency)
                                           got = sm
                                           gotPos.Set()
                                       End Sub
        server.Listen(port)
        Dim conn As New ClassTcpClientAsync(0)
        Try
            Dim connected As New ManualResetEventSlim
            AddHandler conn.ConnectedState, Sub(s, st)
                                                If st.SocketConnState = EnumConnectState.已连接 Then connected.Set()
                                            End Sub
            conn.Connect("127.0.0.1", port)
            ' Sending waits for the connected state, so the packet does not go out before the
            ' socket is up.
            Assert.True(connected.Wait(WaitMs))
            Dim sm As New ClassSendMsg
            With sm
                .MyTerminalID = "12345"
                .MyRecSpeed = 60
                .MyRecAngel = 90
                .MyRecLongtitude = 113.5
                .MyRecLatitude = 22.25
                .MyRecDate = New DateTime(2026, 1, 2, 3, 4, 5)
                .IsValideGpsInfo = EnumIsValideGps.高精度
                .IsLoadOn = EnumLoadOnState.正转
                .IsPowerOn = EnumIsPowerOn.点火
            End With
            Dim sender As New ClassIxveVioGpsTrans
            ' GetPositionEscapePacket returns an object, cast here to its byte array.
            Dim packet = CType(sender.GetPositionEscapePacket(sm), Byte())
            ' The packet starts with the text "@@DA", and byte 6 carries the command.
            Assert.Equal("@@DA", Encoding.ASCII.GetString(packet, 0, 4))
            Assert.Equal(CByte(EnumKMHGPSCommand.GPS数据包), packet(6))
            ' Sent over a real connection, so the server's DataArrival path drives the reader.
            conn.Send(packet)
            Assert.True(gotPos.Wait(WaitMs))
            ' The terminal ID comes back padded with zeros to 11 characters.
            Assert.Equal("00000012345", got.MyTerminalID)
            Assert.Equal(CByte(60), got.MyRecSpeed)
            Assert.Equal(CShort(90), got.MyRecAngel)
            ' 113.5 and 22.25 are exact in binary floating point, so Single equality holds without
            ' a tolerance.
            Assert.Equal(113.5F, got.MyRecLongtitude)
            Assert.Equal(22.25F, got.MyRecLatitude)
            Assert.Equal(New DateTime(2026, 1, 2, 3, 4, 5), got.MyRecDate)
            Assert.Equal(EnumIsValideGps.高精度, got.IsValideGpsInfo)
            Assert.Equal(EnumIsPowerOn.点火, got.IsPowerOn)
            ' The extension field after the terminal ID reads back with GetStatus: load 正转 stays 正转.
            Dim ext As New ClassSendMsg With {.IsLoadOn = EnumLoadOnState.反转}
            ' Byte 7 is the length of the comma-separated text starting at byte 8, and field 9 of
            ' that text is the extension GetStatus reads. ext starts as 反转, so ending at 正转 shows
            ' the field was parsed.
            reader.GetStatus(ext, Encoding.ASCII.GetString(packet, 8, packet(7)).Split(","c)(9))
            Assert.Equal(EnumLoadOnState.正转, ext.IsLoadOn)
            ' An overspeed alert does not read back as an emergency; an emergency alert does.
            Dim emergencies As New List(Of Boolean)
            ' A second handler: from here each position adds its emergency flag, and the first
            ' handler still runs as well.
            AddHandler reader.recPosition, Sub(o, r, overSpeed, emergency) emergencies.Add(emergency)
            ModuleFuctions.SetAlertType(sm, EnumAlertBit.超速报警)
            ' Fed directly with no connection; the alert type set just before is carried in the
            ' packet.
            reader.BatchRecPacket(CType(sender.GetPositionEscapePacket(sm), Byte()), Nothing)
            ModuleFuctions.SetAlertType(sm, EnumAlertBit.紧急报警信息)
            reader.BatchRecPacket(CType(sender.GetPositionEscapePacket(sm), Byte()), Nothing)
            ' One flag per packet, in the order fed.
            Assert.Equal({False, True}, emergencies)
        Finally
            conn.Dispose()
            ' The client is disposed before the server closes, both in Finally.
            server.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MultiMediaRecord_WithVehicleSupplyVoltage_StillSerializes()
        ' Byte 23 is the voltage byte in hundredths of a volt, as the app servers' BatchPosition reads it.
        Dim low As New ClassMultiMediaRecord With {.voltage = 1.25D, .multiMediaDir = "a.jpg"}
        ' 1.25 V is 125 hundredths of a volt.
        Assert.Equal(CByte(125), low.ToBytes()(23))
        Dim car As New ClassMultiMediaRecord With {.voltage = 12.5D, .multiMediaDir = "a.jpg"}
        Dim b = car.ToBytes()
        ' 12.5 V would be 1250 hundredths, beyond one byte; the record stores 255.
        Assert.Equal(CByte(255), b(23))
        ' Byte 25 holds the path's length, and the path text starts at byte 26.
        Assert.Equal("a.jpg", Encoding.ASCII.GetString(b, 26, b(25)))
    End Sub

    <Fact>
    Public Sub PGIS_PacketKeepsTheHeadingInItsAngleByte()
        ' Byte 27 follows the two header words, the 6 ID bytes, longitude, latitude and speed.
        Dim sm As New ClassSendMsg With {.MyTerminalID = "13800138000", .MyRecAngel = 270, .MyRecSpeed = 60}
        Dim b = sm.ToPGIS()
        ' The speed byte sits just before the angle byte.
        Assert.Equal(CByte(60), b(26))
        ' A heading of 270 is stored as 135, half the angle, so it fits in one byte.
        Assert.Equal(CByte(135), b(27))
    End Sub

#End Region

#Region "Packing: JSON as 002 reads it, dates, XML commands, address bytes"

    <Fact>
    Public Sub Json_ZippedPacking_IsReadBackAs002ReadsIt()
        Dim helper As New ClassJSONHelper
        Dim zts As New ClassZipTerminalServer With {.Zip = "528400", .Ip = "127.0.0.1", .Port = 9000, .createDate = New DateTime(2026, 1, 2, 3, 4, 5, DateTimeKind.Utc)}
        ' JsonSerializerZip wraps the object in a one-element array, zips it (ModuleZip), Base64 and
        ' URL-encodes it; 002 reads such a GResult as a list with JsonDeserializerUzip.
        Dim packed = helper.JsonSerializerZip(zts)
        ' No "{" shows the output is not readable JSON text but the zipped, encoded form.
        Assert.False(packed.Contains("{"))
        ' Read back as a list of one element, because the serializer wrapped the object in an
        ' array.
        Dim list = helper.JsonDeserializerUzip(Of List(Of ClassZipTerminalServer))(packed, Nothing)
        Assert.Single(list)
        Assert.Equal("528400", list(0).Zip)
        Assert.Equal("127.0.0.1", list(0).Ip)
        Assert.Equal(9000, list(0).Port)
        ' Compared in UTC, since the value read back may carry another DateTimeKind.
        Assert.Equal(zts.createDate, list(0).createDate.ToUniversalTime())

        ' Plain JSON, as ClassPlayVoice reads its message list.
        Dim plain = helper.JsonSerializer(New List(Of ClassZipTerminalServer) From {zts})
        ' JsonDeserializer takes a prototype object that fixes its result type.
        Assert.Equal("528400", helper.JsonDeserializer(plain, New List(Of ClassZipTerminalServer))(0).Zip)
        ' Text that is not zipped JSON gives Nothing rather than an exception.
        Assert.Null(helper.JsonDeserializerUzip(Of List(Of ClassZipTerminalServer))("not-zipped", Nothing))
    End Sub

    <Fact>
    Public Sub Zip_EndsWithTheGZipTrailer_AndUnzipsBack()
        ' After the 4-byte length comes the GZip data alone; its last 4 bytes hold the text's length.
        Dim zipped = ModuleZip.Zip("abc")
        Dim bytes = Convert.FromBase64String(zipped)
        ' 3 is the byte length of "abc", taken from the GZip trailer's size field. This holds only
        ' if nothing follows the GZip data in the decoded bytes.
        Assert.Equal(3, BitConverter.ToInt32(bytes, bytes.Length - 4))
        Assert.Equal("abc", ModuleZip.UnZip(zipped, False))
    End Sub

    <Fact>
    Public Sub ConvertDateToUtcMs_CountsWholeSecondsFromTheEpoch()
        ' 002 passes its picker dates as they are; milliseconds are dropped.
        Assert.Equal(86400000L, ModulePacket.ConvertDateToUtcMs(New DateTime(1970, 1, 2, 0, 0, 0, 999)))
        Dim d As New DateTime(2026, 12, 15, 8, 30, 0)
        ' A whole-second date survives the round trip exactly.
        Assert.Equal(d, ModulePacket.GetDateFromUtcMs(ModulePacket.ConvertDateToUtcMs(d)))
    End Sub

    <Fact>
    Public Sub XmlCommands_WrittenToFile_AreReadBack()
        Dim opr As New ClassXMLOpr
        ' Adds under the same command collect its sub-commands, so three adds give two commands.
        opr.Add(EnumXMLCommand.SERIALINFO, EnumXMLSubCommand.COMM3, "1")
        opr.Add(EnumXMLCommand.SERIALINFO, EnumXMLSubCommand.COMM5, "0")
        opr.Add(EnumXMLCommand.DOWNLOADSERIAL, EnumXMLSubCommand.DataType, "hex")
        Assert.Equal(2, opr.GetXmlCmdListCount())
        ' A unique temporary name, so concurrent runs do not share a file.
        Dim fn = Path.Combine(Path.GetTempPath(), "xwrj_" & Guid.NewGuid().ToString("N") & ".xml")
        Try
            ' WriteToFile returns True once the file is written.
            Assert.True(opr.WriteToFile(fn))
            Dim back = opr.ReadFromFile(fn)
            Assert.Equal(2, back.Count)
            Assert.Equal(EnumXMLCommand.SERIALINFO, back(0).Cmd)
            Assert.Equal(2, back(0).SubCmdList.Count)
            ' Sub-commands keep the order they were added in.
            Assert.Equal(EnumXMLSubCommand.COMM5, back(0).SubCmdList(1).SubCmd)
            Assert.Equal("0", back(0).SubCmdList(1).CmdValue)
            Assert.Equal(EnumXMLCommand.DOWNLOADSERIAL, back(1).Cmd)
            Assert.Equal("hex", back(1).SubCmdList(0).CmdValue)
            ' The short text form sent to the terminal: cmd~sub~value#.
            Assert.Equal("17~2~1#4~0#", back(0).ToString())
            ' The text form parses back; a value-only command prints without sub-commands.
            Dim parsed As New ClassXmlCmd(EnumXMLCommand.Vhl, "")
            ' A command with no sub-commands prints its number, then ~ and its value, which is
            ' empty here.
            Assert.Equal("0~", parsed.ToString())
            ' FromStr fills SubCmdList, so the list is created before parsing.
            parsed.SubCmdList = New List(Of ClassXmlSubCmd)
            ' The text carries the command's number once, then each sub-command as sub~value
            ' followed by #.
            Assert.True(parsed.FromStr("17~2~1#4~0#"))
            Assert.Equal("17~2~1#4~0#", parsed.ToString())
            ' Sub-commands written without whitespace between them, and an escaped value.
            File.WriteAllText(fn, "<root><SERIALINFO><COMM3>1</COMM3><COMM5>a&amp;b</COMM5></SERIALINFO></root>")
            back = opr.ReadFromFile(fn)
            Assert.Equal(2, back(0).SubCmdList.Count)
            ' The XML entity is decoded back to &.
            Assert.Equal("a&b", back(0).SubCmdList(1).CmdValue)
        Finally
            ' Deleted in Finally, so fn no longer exists in the checks below.
            File.Delete(fn)
        End Try
        ' An empty list writes nothing; a missing file reads as Nothing.
        Dim empty As New ClassXMLOpr
        ' With no commands there is nothing to write, and WriteToFile returns False.
        Assert.False(empty.WriteToFile(fn))
        ' fn was deleted above, so this reads a missing file.
        Assert.Null(empty.ReadFromFile(fn))
    End Sub

    <Fact>
    Public Sub AddressRequestAndResponse_BytesAreReadBack()
        Dim req As New ClassAddrReq With {.AddrCmd = EnumAddrCmd.请求地址, .VehicleNo = "粤A12345", .Lng = 113.5F, .Lat = 22.25F, .SocketID = 77, .IndexID = 5, .CmdSrc = EnumAddrReqCmdSrc.轨迹回放}
        Dim reqBytes = CType(req.ToBytes(), Byte())
        ' 19 fixed bytes plus the plate's UTF-8 bytes. "粤A12345" takes 9: three for the Chinese
        ' character and six ASCII.
        Assert.Equal(19 + Encoding.UTF8.GetByteCount("粤A12345"), reqBytes.Length)
        Dim req2 As New ClassAddrReq
        Assert.True(req2.FromBytes(reqBytes))
        ' ToString serves as a field-by-field comparison of the two requests.
        Assert.Equal(req.ToString(), req2.ToString())

        Dim rsp As New ClassAddrRsp With {.AddrCmd = EnumAddrCmd.返回地址请求结果, .VehicleNo = req.VehicleNo, .Lng = req.Lng, .Lat = req.Lat, .SocketID = 77, .IndexID = 5, .CmdSrc = req.CmdSrc, .AddrResult = EnumAddrResult.有, .Addr = "广东省中山市"}
        Dim rspBytes = rsp.ToBytes()
        ' The response is the request layout plus a result byte, a two-byte address length and the
        ' address's UTF-8 bytes.
        Assert.Equal(reqBytes.Length + 1 + 2 + Encoding.UTF8.GetByteCount("广东省中山市"), rspBytes.Length)
        Dim rsp2 As New ClassAddrRsp
        Assert.True(rsp2.FromBytes(rspBytes))
        Assert.Equal("广东省中山市", rsp2.Addr)
        Assert.Equal(EnumAddrResult.有, rsp2.AddrResult)
        Assert.Equal("粤A12345", rsp2.VehicleNo)
        ' The socket ID survives the round trip along with the text fields.
        Assert.Equal(77, rsp2.SocketID)

        ' Shorter than the smallest request: refused.
        Assert.False(New ClassAddrReq().FromBytes(New Byte(17) {}))
    End Sub

    <Fact>
    Public Sub LedXml_LoginRequestIsReadBack()
        Dim led As New ClassLedXml
        Dim name As String = Nothing, pass As String = Nothing
        ' The request string is parsed straight back; a non-ASCII name checks that the text
        ' encoding survives.
        led.GetLoginInfo(led.CreateLoginReqStr("张三", "pwd1"), name, pass)
        Assert.Equal("张三", name)
        Assert.Equal("pwd1", pass)
    End Sub

    <Fact>
    Public Sub LedServerManager_IdleCheckDropsEveryIdleServer_WhileAnotherLogsIn()
        ' Two idle servers; while the minute's check closes the first, another thread adds a server.
        Dim mgr As New ClassLedServerManager
        ' Each call builds a new idle server: a fresh connection and a last event ten minutes ago.
        Dim idle = Function() New ClassLedServer With {.ItcpLed = New TITCP, .LastEventTime = Now.AddMinutes(-10)}
        Dim a = idle(), b = idle(), c As New ClassLedServer With {.ItcpLed = New TITCP}
        mgr.Add(a) : mgr.Add(b)
        Dim adder As New Thread(Sub() mgr.Add(c))
        ' Closing a disposes its connection, which raises clientDispose while the tick is still
        ' running; the handler adds c at that moment.
        AddHandler a.ItcpLed.clientDispose, Sub(o, h)
                                               adder.Start()
                                               ' The join is bounded: if Add waits for something
                                               ' the tick holds, the tick goes on after 500 ms
                                               ' instead of deadlocking.
                                               adder.Join(500)
                                           End Sub
        ' The tick handler is private, so it is invoked by reflection with a null sender.
        GetType(ClassLedServerManager).GetMethod("TimerForLedServerLogin_Tick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mgr, {Nothing, EventArgs.Empty})
        ' Waits for the adder to finish before the list is read.
        adder.Join()
        ' Both idle servers are gone, and the one added during the check remains.
        Assert.Equal({c}, mgr.GetLEDServerList())
    End Sub

#End Region

#Region "Computations: WAV, curve fit, zones, alerts, CRC strings"

    <Fact>
    Public Sub PcmToWav_WritesA44ByteRiffHeader_AndReadsThePcmBack()
        ' 16 000 bytes, one second at the 16 000 bytes per second asserted below.
        Dim pcm(15999) As Byte
        For i = 0 To pcm.Length - 1
            ' Mod 251 gives a pattern that does not repeat every 256 bytes, so a shifted copy of
            ' the data would not match.
            pcm(i) = CByte(i Mod 251)
        Next
        Dim conv As New ClassPCMWavConverter
        Dim wav = conv.Escape(pcm)
        ' The 44-byte header plus 16 000 data bytes.
        Assert.Equal(16044, wav.Length)
        Assert.Equal("RIFF", Encoding.ASCII.GetString(wav, 0, 4))
        Assert.Equal(16036, BitConverter.ToInt32(wav, 4))    ' RIFF size: the file less 8
        Assert.Equal("WAVEfmt ", Encoding.ASCII.GetString(wav, 8, 8))
        ' The fmt chunk's size, 16 bytes.
        Assert.Equal(16, BitConverter.ToInt32(wav, 16))
        Assert.Equal(1, BitConverter.ToInt16(wav, 20))       ' PCM
        Assert.Equal(1, BitConverter.ToInt16(wav, 22))       ' mono
        Assert.Equal(8000, BitConverter.ToInt32(wav, 24))    ' samples per second
        ' 8000 samples × 1 channel × 2 bytes = 16 000 bytes per second.
        Assert.Equal(16000, BitConverter.ToInt32(wav, 28))   ' bytes per second
        Assert.Equal(16, BitConverter.ToInt16(wav, 34))      ' bits per sample
        Assert.Equal("data", Encoding.ASCII.GetString(wav, 36, 4))
        ' The data chunk's size equals the PCM length.
        Assert.Equal(16000, BitConverter.ToInt32(wav, 40))
        Assert.Equal(pcm, wav.Skip(44).ToArray())

        Dim back As New ClassPCMWavConverter
        ' Unescape strips the header, returns the samples and records the sample rate it read.
        Assert.Equal(pcm, back.Unescape(wav))
        Assert.Equal(CUInt(8000), back.frequency)

        Dim fn = Path.Combine(Path.GetTempPath(), "pcm_" & Guid.NewGuid().ToString("N") & ".pcm")
        File.WriteAllBytes(fn, pcm)
        Try
            ' Converting the file gives the same bytes as converting the array.
            Assert.Equal(wav, New ClassPCMWavConverter().ConvertPcmFile2Wav(fn))
        Finally
            File.Delete(fn)
        End Try
        ' The file was deleted above, so converting a missing file gives Nothing.
        Assert.Null(New ClassPCMWavConverter().ConvertPcmFile2Wav(fn))
    End Sub

    <Fact>
    Public Sub CurveFit_FindsTheLineThroughThePoints()
        ' The fit reads X(1) .. X(UBound - 1), as the VB6-style callers fill it.
        Dim x As Double() = {0, 1, 2, 3, 4, 5, 0}
        Dim y As Double() = {0, 5, 8, 11, 14, 17, 0}
        Dim fit As New ClassCurveFit(x, y, 1)
        ' Five points, indices 1 to 5.
        Assert.Equal(5, fit.PointCount)
        Dim p = fit.PolyFit()
        ' p(1) is the constant term, 2, and p(2) the slope, 3, each checked to 6 decimal places.
        Assert.Equal(2.0, p(1), 6)
        Assert.Equal(3.0, p(2), 6)
        ' 3 × 10 + 2 = 32.
        Assert.Equal(32.0, fit.PolyVal(p, 10), 6)
    End Sub

    <Fact>
    Public Sub ZoneReport_PairsEachOutWithTheInBeforeIt()
        Dim t0 As New DateTime(2026, 12, 1, 8, 0, 0)
        Dim states As EnumZoneState() = {EnumZoneState.入区域, EnumZoneState.入区域, EnumZoneState.出区域, EnumZoneState.出区域, EnumZoneState.入区域, EnumZoneState.出区域}
        Dim alerts As New List(Of ClassZoneAlert)
        For i = 0 To states.Length - 1
            ' Alerts ten minutes apart, in time order, all for one vehicle and zone.
            alerts.Add(New ClassZoneAlert With {.Vsn = 7, .ZoneSn = 3, .ZoneName = "站场", .ZoneAlertType = states(i), .SystemTime = t0.AddMinutes(10 * i)})
        Next
        Dim mgr As New ClassZoneReportManager
        mgr.Batch(alerts)
        Dim reports = mgr.GetZoneReport()
        ' Repeated states are filtered: in(0) out(2) in(4) out(5).
        Assert.Equal(2, reports.Count)
        Assert.Same(alerts(0), reports(0).InZoneAlert)
        Assert.Same(alerts(2), reports(0).OutZoneAlert)
        Assert.Same(alerts(4), reports(1).InZoneAlert)
        Assert.Same(alerts(5), reports(1).OutZoneAlert)
        ' The second report also keeps the out alert of the report before it.
        Assert.Same(alerts(2), reports(1).LastOutZoneAlert)
        Assert.Equal(7, reports(1).Vsn)
    End Sub

    <Fact>
    Public Sub LongTimeNotMoving_AlertsAfter24Hours_AndMovingResetsTheBaseline()
        Dim mon As New ClassLongTimeNotMovingOrNoDataAlert
        Dim alerts As New List(Of Tuple(Of ClassSendMsg, ClassSendMsg))
        AddHandler mon.LongTimeNotMovingAlert, Sub(o, firstSm, endSm) alerts.Add(Tuple.Create(firstSm, endSm))
        Dim t0 As New DateTime(2026, 12, 1, 8, 0, 0)
        ' Builds a fix for T1 at h hours after t0 and the given longitude.
        Dim mk = Function(h As Integer, lng As Single, valid As EnumIsValideGps) New ClassSendMsg With {.MyTerminalID = "T1", .MyRecLongtitude = lng, .MyRecLatitude = 22.5F, .MyRecDate = t0.AddHours(h), .IsValideGpsInfo = valid}
        ' Hour 0 is the baseline.
        mon.Add(mk(0, 113.5F, EnumIsValideGps.高精度))
        ' Ten hours at the same place, below 24.
        mon.Add(mk(10, 113.5F, EnumIsValideGps.高精度))
        Assert.Empty(alerts)
        ' An invalid fix is ignored.
        mon.Add(mk(30, 113.5F, EnumIsValideGps.无效))
        Assert.Empty(alerts)
        ' Hour 25 at the same place is 25 hours after the baseline, which gives the first alert.
        ' The invalid hour-30 fix before it moved nothing forward.
        Dim last = mk(25, 113.5F, EnumIsValideGps.高精度)
        mon.Add(last)
        Assert.Single(alerts)
        ' The alert's first item is the baseline fix from hour 0.
        Assert.Equal(t0, alerts(0).Item1.MyRecDate)
        Assert.Same(last, alerts(0).Item2)
        ' Moved far away: a new baseline, so 25 hours later still no second alert from the old place.
        mon.Add(mk(26, 114.5F, EnumIsValideGps.高精度))
        ' Hour 40 is only 14 hours after the new baseline at hour 26.
        mon.Add(mk(40, 114.5F, EnumIsValideGps.高精度))
        Assert.Single(alerts)
        ' One terminal is held in memory.
        Assert.Equal(1, mon.GetMemCount())
    End Sub

    <Fact>
    Public Sub AlertMsg_ConvertedTextWithCommas_IsReadBackFieldForField()
        ' Two text fields contain ASCII commas.
        Dim a As New ClassAlertMsg With {.Vsn = 7, .MsgContent = "超速,120", .Longtitude = 113.5F, .WhyAlert = "路段,限速"}
        Dim back As New ClassAlertMsg
        ' ConvertToStr joins fields with commas and turns commas inside fields into the full-width
        ' "，", so splitting on "," keeps every field in place.
        Assert.True(back.FromStr(a.ConvertToStr(False).Split(","c), False, "粤A1", 0))
        Assert.Equal("超速，120", back.MsgContent)
        Assert.Equal(113.5F, back.Longtitude)
        Assert.Equal("路段，限速", back.WhyAlert)
        ' True adds the name field given as the second argument, and the read must also pass True
        ' to expect it.
        Assert.True(back.FromStr(a.ConvertToStr(True, "王,五").Split(","c), True, "粤A1", 0))
        Assert.Equal("王，五", back.BatchCsnName)
        Assert.Equal(113.5F, back.Longtitude)
    End Sub

    <Fact>
    Public Sub StateReport_NoDataAlertKeepsTheStoredDate_AndALateMessageChangesNoUsage()
        Dim mgr As New ClassStateReportManager("", 0.01, False)
        Dim noData As Integer = 0, usage As Integer = 0
        AddHandler mgr.LongTimeNoDataAlert, Sub(o, sm) noData += 1
        AddHandler mgr.DataUsageChange, Sub(o, pre, cur) usage += 1
        ' Midnight on the first day of last month, far enough back that the silence check fires.
        Dim a As Date = New Date(Now.Year, Now.Month, 1).AddMonths(-1)
        ' An interval position message for T1 at time t.
        Dim mk = Function(t As Date) New ClassSendMsg With {.MyTerminalID = "T1", .MyProtocolNo = AckInfo.RecIntervalPosition, .MyRecDate = t}
        ' An hour before a, so in the month before a.
        mgr.Add(mk(a.AddHours(-1)), 10)
        ' The newest message, so a becomes the stored date.
        mgr.Add(mk(a), 10)
        ' A late message from the month before changes no usage totals.
        mgr.Add(mk(a.AddMinutes(-10)), 10)
        ' Exactly one usage change across the three adds.
        Assert.Equal(1, usage)
        ' Silent for more than 4 hours: one alert, and the stored date stays, so data sent later
        ' with later timestamps is still taken.
        mgr.Sync()
        ' The second Sync raises no further alert for the same silence.
        mgr.Sync()
        Assert.Equal(1, noData)
        ' The alert leaves the stored date at a.
        Assert.Equal(a, mgr.GetSendMsg("T1").MyRecDate)
        mgr.Add(mk(a.AddMinutes(30)), 10)
        ' A timestamp later than a is taken and stored.
        Assert.Equal(a.AddMinutes(30), mgr.GetSendMsg("T1").MyRecDate)
    End Sub

    <Fact>
    Public Sub CrcSendString_SendsOneCommandAtATime_OverTheTerminalConnection()
        WithTerminal(Sub(term, terminalItcp)
                         Dim crcSender As New ClassCrcSendString(60000, 60000)
                         ' Two commands for the same connection; only the first goes out until it
                         ' is acknowledged.
                         crcSender.Add("SET,1", terminalItcp)
                         crcSender.Add("SET,2", terminalItcp)
                         ' The line is "crc", the serial, the command with commas turned into ~,
                         ' the check from sender_Crc in decimal, then 1 and ;. For "SET,1" the
                         ' check is 0x53 xor 0x45 xor 0x54 xor 0x2C xor 0x31 = 0x5F, so the line
                         ' is "crc,1,SET~1,95,1;".
                         Dim first = "crc,1,SET~1," & sender_Crc("SET,1") & ",1;"
                         Assert.Equal(first, Encoding.Default.GetString(ReadBytes(term.GetStream(), first.Length)))
                         ' The second waits for the terminal's acknowledgement of serial 1.
                         crcSender.Remove(1, terminalItcp)
                         Dim second = "crc,2,SET~2," & sender_Crc("SET,2") & ",1;"
                         Assert.Equal(second, Encoding.Default.GetString(ReadBytes(term.GetStream(), second.Length)))
                         ' An acknowledged command is not sent again by its resend timer.
                         Dim quick As New ClassCrcSendString(60000, 500)
                         quick.Add("SET,3", terminalItcp)
                         Dim third = "crc,1,SET~3," & sender_Crc("SET,3") & ",1;"
                         Assert.Equal(third, Encoding.Default.GetString(ReadBytes(term.GetStream(), third.Length)))
                         quick.Remove(1, terminalItcp)
                         ' 1200 ms is more than twice 500 ms. After the acknowledgement, nothing
                         ' may arrive in that time.
                         Thread.Sleep(1200)
                         ' DataAvailable is False when nothing waits in the socket's receive
                         ' buffer.
                         Assert.False(term.GetStream().DataAvailable)
                     End Sub)
    End Sub

    <Fact>
    Public Sub XwrjVersionQuery_GoesOutFramedWithItsCrc16()
        WithTerminal(Sub(term, terminalItcp)
                         ' Call is needed in VB to invoke a method directly on a New expression.
                         Call New GpsProtocolHandler().SendVer(terminalItcp, "013912345678")
                         ' 7E, message definition, 4-byte body length, then the 17-byte body ending in its CRC16.
                         Dim packet = ReadBytes(term.GetStream(), 6 + 17)
                         Assert.Equal(23, packet.Length)
                         Assert.Equal(New Byte() {&H7E, EnumXWRJMsgDefine.消息}, packet.Take(2).ToArray())
                         Dim body = packet.Skip(6).ToArray()
                         ' The body starts with 26 26, then the terminal number "013912345678"
                         ' packed two digits per byte into six bytes, then 30.
                         Assert.Equal(New Byte() {&H26, &H26, &H1, &H39, &H12, &H34, &H56, &H78, &H30}, body.Take(9).ToArray())
                         ' Bytes 13 and 14 carry the command type and sub-command.
                         Assert.Equal(New Byte() {EnumXWRJCmdType.参数设置与参数查询, EnumXWRJCmdSubPARA.查询版本信息}, body.Skip(13).Take(2).ToArray())
                         ' The last two body bytes are the CRC16 of the 15 bytes before them.
                         Assert.Equal(GBPlatform.ModuleCRC16.CRC16(body.Take(15).ToArray()), body.Skip(15).ToArray())
                     End Sub)
    End Sub

    <Fact>
    Public Sub XwrjPositionReport_AlertsCarryTheReportsTimePositionAndTerminal()
        ' Para: status (byte 0 bit 1 emergency, byte 1 bit 4 overspeed), time, longitude, latitude,
        ' speed in knots, half the heading, then 11 bytes up to and with the mileage.
        Dim para = Cat(New Byte() {&H3, &H10, &H1, 0}, New Byte() {26, 1, 2, 3, 4, 5}, New Byte() {113, 30, 0, 0},
                       New Byte() {22, 15, 0, 0}, New Byte() {10, 45}, New Byte(10) {})
        ' 26 26 and the six packed terminal bytes as in the version query, then the clear-text
        ' code, 00 00 00 01, the command type and sub-command, the para and two closing bytes.
        Dim body = Cat(New Byte() {&H26, &H26, &H1, &H39, &H12, &H34, &H56, &H78, EnumXWRJOprAckCode.明文, 0, 0, 0, 1,
                                   EnumXWRJCmdType.定位监控, EnumXWRJCmdSubPos.定时上传应答}, para, New Byte() {0, 0})
        Dim handler As New GpsProtocolHandler
        ' One joined string per alert, in the order raised.
        Dim alerts As New List(Of String)
        ' Each alert's message is read as the handler gets it.
        AddHandler handler.recAlert, Sub(o, itcp, sm, alert) alerts.Add(String.Join("|", alert, sm.MyTerminalID, sm.MyRecDate.ToString("yyyy-MM-dd HH:mm:ss"),
                                                                                   sm.MyRecLongtitude, sm.MyRecLatitude, sm.MyRecSpeed, sm.MyRecAngel))
        ' 7E, the message definition and four length bytes holding the body length in the last
        ' one, then the body, with no connection. Traced: 03:04:05 + 8 h = 11:04:05, 10 knots ×
        ' 1.852 = 18.52 shown as 19, and 45 × 2 = 90. The terminal reads as the 11 digits
        ' 01391234567 taken from the twelve packed digits.
        handler.BatchRec(Cat(New Byte() {&H7E, EnumXWRJMsgDefine.消息, 0, 0, 0, CByte(body.Length)}, body), Nothing)
        ' Device time plus 8 hours; 10 knots is 19 km/h; the heading byte is doubled.
        Assert.Equal({"紧急报警信息|01391234567|2026-01-02 11:04:05|113.5|22.25|19|90",
                      "超速报警|01391234567|2026-01-02 11:04:05|113.5|22.25|19|90"}, alerts)
    End Sub

    ''' <summary>A terminal connected to a ClassTcpServer on 127.0.0.1; body gets its socket and the server's TITCP for it.</summary>
    Private Shared Sub WithTerminal(body As Action(Of TcpClient, TITCP))
        Dim port = FreeTcpPort()
        Dim server As New ClassTcpServer
        Dim terminalItcp As TITCP = Nothing
        Dim connected As New ManualResetEventSlim
        AddHandler server.ConnectedState, Sub(s, st)
                                              If st.SocketConnState = EnumConnectState.已连接 Then
                                                  ' Captures the server's connection object for this
                                                  ' client. connected.Wait below makes sure it is set
                                                  ' before body runs.
                                                  terminalItcp = st.Itcp
                                                  connected.Set()
                                              End If
                                          End Sub
        server.Listen(port)
        Try
            Using term As New TcpClient()
                term.Connect(IPAddress.Loopback, port)
                Assert.True(connected.Wait(WaitMs))
                ' The body runs while both the terminal socket and the server are open; the Using
                ' and Finally close them afterwards.
                body(term, terminalItcp)
            End Using
        Finally
            server.Close()
        End Try
    End Sub

    ''' <summary>A listener on 127.0.0.1: connect gets its port, body the client it accepted.</summary>
    Private Shared Sub WithPeer(connect As Action(Of Integer), body As Action(Of TcpClient))
        ' Port 0 lets the system choose the port, so the listener needs no separate free-port
        ' lookup.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            ' The connect action runs before the accept starts; the system queues the incoming
            ' connection until it is accepted.
            connect(CType(listener.LocalEndpoint, IPEndPoint).Port)
            Dim accepting = listener.AcceptTcpClientAsync()
            ' A bounded wait, whose message says which step failed.
            Assert.True(accepting.Wait(WaitMs), "the client did not connect")
            ' The accepted socket is closed after body and before the listener stops.
            Using peer = accepting.Result
                body(peer)
            End Using
        Finally
            listener.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' XOR of the string's UTF-16 code units, starting from 0. For ASCII text it equals the XOR of
    ''' its bytes, and an empty string gives 0.
    ''' </summary>
    Private Shared Function sender_Crc(s As String) As Integer
        Dim c As Integer = 0
        For Each ch In s
            c = c Xor AscW(ch)
        Next
        Return c
    End Function

#End Region

End Class

''' <summary>Test-side helpers shared by the protocol and server tests.</summary>
Friend Module TestHelpers
    Friend Function FreeTcpPort() As Integer
        ' Binding port 0 makes the system pick a port that is free at that moment. The listener is
        ' stopped so the caller can bind the port itself.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    Friend Function FreeUdpPort() As Integer
        ' The UDP counterpart. Using closes the socket as the function returns, leaving the port
        ' unbound.
        Using u As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            Return CType(u.Client.LocalEndPoint, IPEndPoint).Port
        End Using
    End Function

    Friend Function Cat(ParamArray parts As Byte()()) As Byte()
        ' Joins the arrays in argument order; with no arguments the result is an empty array.
        Return parts.SelectMany(Function(p) p).ToArray()
    End Function

    ''' <summary>XOR of all bytes (the check byte of several framings).</summary>
    Friend Function XorOf(bytes As IEnumerable(Of Byte)) As Byte
        ' Starts at 0, so an empty sequence gives 0.
        Dim x As Byte = 0
        For Each b As Byte In bytes
            x = x Xor b
        Next
        Return x
    End Function

    ''' <summary>Polls cond until it holds or ms pass.</summary>
    Friend Function WaitFor(cond As Func(Of Boolean), Optional ms As Integer = 3000) As Boolean
        ' The deadline is taken once, so ms bounds the whole wait, not each check.
        Dim deadline = Date.Now.AddMilliseconds(ms)
        ' The condition is checked before each 10 ms sleep, so one that already holds returns True
        ' at once.
        Do Until cond()
            ' Returns False once the deadline has passed; callers that ignore the result rely on
            ' their next assertion to fail.
            If Date.Now > deadline Then Return False
            Thread.Sleep(10)
        Loop
        Return True
    End Function
End Module
