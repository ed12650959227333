Imports WindowsControlLibrary
Imports WindowsControlLibrary.GBPlatform

''' <summary>
''' JT/T 808 terminal protocol (GBPlatform): frames are built here by hand from the protocol's
''' layout (0x7E flags, 0x7D escapes, XOR check, message head) and run through the library's own
''' classes the way a caller joins them. Replies go over TITCP on 127.0.0.1 and are decoded here.
''' </summary>
Public Class GBPlatformTests
    ''' <summary>
    ''' The SIM number as six BCD bytes, which every frame head built here carries.
    ''' </summary>
    Private Shared ReadOnly Sim As Byte() = {&H1, &H38, &H0, &H13, &H80, &H0}
    ''' <summary>
    ''' The same number in the form Decode rebuilds: the hex text of those bytes without dashes.
    ''' </summary>
    Private Const SimStr As String = "013800138000"

#Region "protocol helpers (test side)"
    ''' <summary>
    ''' One decoded frame holds its head fields, the packet total and index when bit 0x2000 of Props
    ''' is set, and the body without the check byte.
    ''' </summary>
    Private Class Msg
        Public Id As Integer
        Public Props As Integer
        Public SimCard As String
        Public Serial As Integer
        Public Total As Integer
        Public Index As Integer
        Public Body As Byte()
    End Class

    ''' <summary>Head, body and XOR, escaped and framed with 0x7E.</summary>
    Private Shared Function Frame(id As Integer, serial As Integer, body As Byte(), Optional total As Integer = 0, Optional index As Integer = 0, Optional badCheck As Boolean = False) As Byte()
        ' raw collects head, body and check byte, and the flags and escapes are added after it is
        ' complete.
        Dim raw As New List(Of Byte)
        ' The low bits of the properties give the body length, and 0x2000 marks one packet of
        ' several. A 3-byte body sent as packet 1 of 3 gives 3 Or 0x2000 = 0x2003.
        Dim props As Integer = body.Length Or If(total > 0, &H2000, 0)
        ' Id and properties are 2 bytes each, big-endian, followed by the 6 SIM bytes and the
        ' 2-byte serial. That makes a 12-byte head, or 16 bytes with the packet fields.
        raw.AddRange(New Byte() {CByte(id >> 8), CByte(id And &HFF), CByte(props >> 8), CByte(props And &HFF)})
        raw.AddRange(Sim)
        raw.AddRange(New Byte() {CByte(serial >> 8), CByte(serial And &HFF)})
        If total > 0 Then raw.AddRange(New Byte() {CByte(total >> 8), CByte(total And &HFF), CByte(index >> 8), CByte(index And &HFF)})
        raw.AddRange(body)
        ' The check byte is the XOR of the whole head and body, taken before escaping.
        Dim x As Byte = XorOf(raw)
        ' badCheck inverts every bit of the check byte, so it can never match.
        raw.Add(If(badCheck, CByte(x Xor &HFF), x))
        Dim f As New List(Of Byte) From {&H7E}
        ' Escaping covers head, body and check byte: 7E becomes 7D 02 and 7D becomes 7D 01. The
        ' only 7E bytes left are the two flags.
        For Each b As Byte In raw
            If b = &H7E Then
                f.Add(&H7D) : f.Add(2)
            ElseIf b = &H7D Then
                f.Add(&H7D) : f.Add(1)
            Else
                f.Add(b)
            End If
        Next
        f.Add(&H7E)
        Return f.ToArray()
    End Function

    ''' <summary>Cuts 0x7E frames, unescapes, checks the XOR and splits the head.</summary>
    Private Shared Function Decode(data As List(Of Byte)) As List(Of Msg)
        ' Frames are taken from flag to flag. Bytes before the first flag are skipped, and a frame
        ' without its closing flag is left out.
        Dim result As New List(Of Msg)
        Dim i As Integer = data.IndexOf(&H7E)
        While i >= 0
            Dim j As Integer = data.IndexOf(&H7E, i + 1)
            If j < 0 Then Exit While
            Dim u As New List(Of Byte)
            Dim k As Integer = i + 1
            While k < j
                If data(k) = &H7D Then
                    ' 7D 02 gives 7E, and 7D followed by any other byte gives 7D; either way two
                    ' bytes are used.
                    u.Add(If(data(k + 1) = 2, CByte(&H7E), CByte(&H7D))) : k += 2
                Else
                    u.Add(data(k)) : k += 1
                End If
            End While
            ' The last unescaped byte is the check byte, and it must equal the XOR of all the
            ' bytes before it.
            Assert.Equal(XorOf(u.Take(u.Count - 1)), u(u.Count - 1))
            ' The head offsets are the ones Frame writes: id at 0, properties at 2, SIM from 4 to
            ' 9, serial at 10.
            Dim m As New Msg With {.Id = u(0) * 256 + u(1), .Props = u(2) * 256 + u(3), .Serial = u(10) * 256 + u(11)}
            m.SimCard = BitConverter.ToString(u.GetRange(4, 6).ToArray()).Replace("-", "")
            Dim pos As Integer = 12
            ' With bit 0x2000 the packet total and index follow the serial, so the body starts at
            ' 16 instead of 12.
            If (m.Props And &H2000) <> 0 Then
                m.Total = u(12) * 256 + u(13) : m.Index = u(14) * 256 + u(15) : pos = 16
            End If
            m.Body = u.GetRange(pos, u.Count - 1 - pos).ToArray()
            ' The length held in the low 10 bits of the properties must match the body actually
            ' found.
            Assert.Equal(m.Props And &H3FF, m.Body.Length)
            result.Add(m)
            ' After a closing flag the search moves on to the next opening flag, so frames sent
            ' back to back each yield one Msg.
            i = j + 1
            If i >= data.Count Then Exit While
            i = data.IndexOf(&H7E, i)
        End While
        Return result
    End Function

    ''' <summary>
    ''' Each two-digit group is parsed as hex, which gives packed BCD: "251215" becomes 25 12 15.
    ''' </summary>
    Private Shared Function Bcd(s As String) As Byte()
        Dim b(s.Length \ 2 - 1) As Byte
        For i As Integer = 0 To b.Length - 1
            b(i) = Convert.ToByte(s.Substring(i * 2, 2), 16)
        Next
        Return b
    End Function

    ''' <summary>
    ''' Gives the low n bytes of v, most significant first; BE(&amp;H8300, 2) gives 83 00.
    ''' </summary>
    Private Shared Function BE(v As Long, n As Integer) As Byte()
        Dim b(n - 1) As Byte
        For i As Integer = 0 To n - 1
            b(i) = CByte((v >> (8 * (n - 1 - i))) And &HFF)
        Next
        Return b
    End Function

    ''' <summary>Position block: alarm 4, status 4, lat 4, lng 4, elevation 2, speed 2, heading 2, BCD time 6.</summary>
    Private Shared Function Position(alarm As Long, status As Long, lat As Long, lng As Long) As Byte()
        ' Elevation 10, speed 600, heading 90 and the time 25-12-15 10:30:00 are fixed, and the
        ' tests read these values back.
        Return Cat(BE(alarm, 4), BE(status, 4), BE(lat, 4), BE(lng, 4), BE(10, 2), BE(600, 2), BE(90, 2), Bcd("251215103000"))
    End Function

    ''' <summary>A terminal connected on 127.0.0.1 to a platform-side TITCP (accepted as ClassTcpServer does).</summary>
    Private Class Link
        Implements IDisposable
        Private ReadOnly listener As System.Net.Sockets.TcpListener
        Public ReadOnly Terminal As New System.Net.Sockets.TcpClient
        Public ReadOnly Itcp As New TITCP("GBPlatformTests")
        Private ReadOnly buf As New List(Of Byte)
        Public Sub New()
            ' Port 0 lets the system pick a free port, which is read back from LocalEndpoint for
            ' the connect.
            listener = New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
            listener.Start()
            Terminal.Connect(System.Net.IPAddress.Loopback, CType(listener.LocalEndpoint, System.Net.IPEndPoint).Port)
            ' The accepted socket becomes the TITCP's client, the platform side of the link, while
            ' the TcpClient plays the terminal.
            Itcp.Client = listener.AcceptSocket()
            Itcp.SetConnected(True)
            ' Reads time out after 3 s, so a reply that never comes ends ReadUntil instead of
            ' blocking the test.
            Terminal.ReceiveTimeout = 3000
        End Sub
        ''' <summary>Reads until the received bytes hold n copies of the end byte (3 s bound).</summary>
        Public Function ReadUntil(endByte As Byte, n As Integer) As List(Of Byte)
            Dim deadline As DateTime = Now.AddSeconds(3)
            Dim tmp(4095) As Byte
            ' The loop stops at n end bytes, at the deadline, on a read timeout or on a closed
            ' stream. Whatever has arrived is returned, so a short reply fails the caller's
            ' assertions rather than hanging.
            While buf.FindAll(Function(b) b = endByte).Count < n AndAlso Now < deadline
                Dim r As Integer = 0
                Try
                    r = Terminal.GetStream().Read(tmp, 0, tmp.Length)
                Catch ex As System.IO.IOException
                    Exit While
                End Try
                If r <= 0 Then Exit While
                buf.AddRange(tmp.Take(r))
            End While
            ' buf is emptied on every return, so bytes that arrived in the last read past the nth
            ' end byte go to this caller and not to the next call.
            Dim got As New List(Of Byte)(buf)
            buf.Clear()
            Return got
        End Function
        Public Function ReadFrames(n As Integer) As List(Of Msg)
            ' Every frame brings two 7E flags and no other 7E survives escaping, so n frames need
            ' 2n flags.
            Return Decode(ReadUntil(&H7E, n * 2))
        End Function
        ''' <summary>Confirms that nothing more arrives within a short wait.</summary>
        Public Function Quiet() As Boolean
            ' Waits 300 ms; any byte then waiting on the terminal socket counts as more traffic.
            Threading.Thread.Sleep(300)
            Return Terminal.Available = 0
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
            ' The terminal closes first, then the platform side, then the listener.
            Terminal.Close()
            Itcp.Dispose()
            listener.Stop()
        End Sub
    End Class
#End Region

#Region "messages in and out"
    <Fact>
    Public Sub FrameIsCutUnescapedCheckedAndBadCheckRefused()
        Dim mgr As New ClassGBTerminalMsgManager(False)
        Dim heart As ClassGBMsgContent = Nothing
        Dim txtGot As String = Nothing
        Dim errors As New List(Of Byte())
        ' Each handler keeps what its event delivers, so the assertions can tell which frame
        ' reached which event.
        AddHandler mgr.recTerminalHeart, Sub(o, mc) heart = mc
        AddHandler mgr.recTxtMsgUpload, Sub(o, mc, flag, t) txtGot = t
        AddHandler mgr.RecErrorPacket, Sub(o, rec, itcp, ori) errors.Add(rec)
        ' Junk before the first flag; a text upload whose body holds 7E and 7D; a heartbeat whose
        ' serial number is 0x007E; a general ack with a wrong check byte.
        Dim buffer As Byte() = Cat(New Byte() {&H11, &H22}, Frame(&H300, 1, Cat(New Byte() {1}, Text.Encoding.ASCII.GetBytes("a~}b"))), Frame(&H2, &H7E, New Byte() {}), Frame(&H1, 3, Cat(BE(5, 2), BE(&H8300, 2), New Byte() {0}), badCheck:=True))
        ' Junk and three frames go in one buffer and one call, so the manager must cut all three
        ' frames out of it.
        mgr.BatchRecData(buffer, Nothing, Nothing, New ClassTrackTidManager)

        ' '~' and '}' are 0x7E and 0x7D; Frame escaped them, and they must be restored before the
        ' text is decoded.
        Assert.Equal("a~}b", txtGot)
        Assert.NotNull(heart)
        ' The serial 0x007E sits in the head, so unescaping has to come before the head is split.
        Assert.Equal(&H7E, CInt(heart.SerialNo))
        Assert.Equal(SimStr, heart.SimCard)
        Assert.Equal(EnumGBMsgDefine.终端心跳, heart.MsgID)
        ' Only the frame with the bad check reaches RecErrorPacket. Its first two bytes are the
        ' message id 0x0001, so the packet handed over starts at the head and not at the flag.
        Assert.Equal(1, errors.Count)
        Assert.Equal(&H1, errors(0)(0) * 256 + errors(0)(1))
    End Sub

    <Fact>
    Public Sub RegisterAuthenticationAndHeartbeatAreAnswered()
        Using link As New Link
            Dim mgr As New ClassGBTerminalMsgManager(False)
            Dim tm As New ClassTerminalManager
            Dim reg As ClassGBTerminalRegister = Nothing
            ' The register handler answers at once with 成功 and the code AUTH01, echoing the
            ' register's serial.
            AddHandler mgr.recTerminalRegMsg, Sub(o, r, mc)
                                                  reg = r
                                                  mgr.TerminalRegisterACK(mc, New ClassGBTerminalRegisterAck With {.SerialNo = mc.SerialNo, .Result = EnumTerminalRegisterACKResult.成功, .Pwd = "AUTH01"})
                                              End Sub
            ' Authentication is acked 成功_确认 only for the code handed out at registration.
            AddHandler mgr.recTerminalJianQuan, Sub(o, pass, mc) mgr.SendNormalACKToTerminal(mc, mc.SerialNo, EnumGBMsgDefine.终端鉴权, If(pass = "AUTH01", EnumACKResult.成功_确认, EnumACKResult.失败))
            ' The heartbeat reply goes through ClassTerminalManager after the message has been
            ' added to it.
            AddHandler mgr.recTerminalHeart, Sub(o, mc)
                                                 tm.Add(mc)
                                                 tm.SendHeart(mc, tm.CrcTerminal)
                                             End Sub
            ' The register body holds province 44 and city 301 (2 bytes each), the 5-byte maker, a
            ' 20-byte model and 7-byte terminal id left zero, plate colour 2, then the plate in
            ' GBK.
            Dim regBody As Byte() = Cat(BE(44, 2), BE(301, 2), Text.Encoding.ASCII.GetBytes("MAKER"), New Byte(19) {}, New Byte(6) {}, New Byte() {2}, Text.Encoding.GetEncoding("GBK").GetBytes("粤B12345"))
            ' Serials 21, 22 and 23 let each reply be matched to its request.
            mgr.BatchRecData(Frame(&H100, 21, regBody), link.Itcp, Nothing, New ClassTrackTidManager)
            mgr.BatchRecData(Frame(&H102, 22, Text.Encoding.ASCII.GetBytes("AUTH01")), link.Itcp, Nothing, New ClassTrackTidManager)
            mgr.BatchRecData(Frame(&H2, 23, New Byte() {}), link.Itcp, Nothing, New ClassTrackTidManager)

            Assert.Equal("粤B12345", reg.CarNo)
            Assert.Equal(CUShort(44), reg.SYID)
            Assert.Equal("MAKER", reg.ManufacturerID)
            ' Three replies come back in request order: the register answer, then two general
            ' acks.
            Dim replies = link.ReadFrames(3)
            Assert.Equal(3, replies.Count)
            Assert.Equal(&H8100, replies(0).Id)
            Assert.Equal(SimStr, replies(0).SimCard)
            ' The register answer body holds the register's serial 21, result 0 and then the auth
            ' code.
            Assert.Equal(Cat(BE(21, 2), New Byte() {0}, Text.Encoding.ASCII.GetBytes("AUTH01")), replies(0).Body)
            Assert.Equal(&H8001, replies(1).Id)
            ' A general ack body holds the serial answered, the message id answered (0x0102 here)
            ' and result 0.
            Assert.Equal(Cat(BE(22, 2), BE(&H102, 2), New Byte() {0}), replies(1).Body)
            Assert.Equal(&H8001, replies(2).Id)
            Assert.Equal(Cat(BE(23, 2), BE(&H2, 2), New Byte() {0}), replies(2).Body)
        End Using
    End Sub

    <Fact>
    Public Sub PositionReportWithAlarmsAndExtrasAndBatchUploadAreRead()
        Dim mgr As New ClassGBTerminalMsgManager(False)
        Dim ext As New List(Of ClassGBExtPositionInfo)
        Dim basic As New List(Of ClassGBBasicPositionInfo)
        Dim flags As New List(Of String)
        ' The ack and batch flags of both events go into one list, so the order of events is
        ' checked as well.
        AddHandler mgr.recTerminalExtPositionInfo, Sub(o, p, mc, ack, batch, body)
                                                       ext.Add(p) : flags.Add(ack.ToString & "/" & batch)
                                                   End Sub
        AddHandler mgr.recTerminalBasicPositionInfo, Sub(o, p, mc, ack, batch, body, ori)
                                                         basic.Add(p) : flags.Add(ack.ToString & "/" & batch)
                                                     End Sub
        ' Alarm bits 0 and 1 (emergency, overspeed); status ACC on and located; extras: mileage
        ' 0x01, oil 0x02, speed 0x03, and an IO-status item 0x2A that is skipped.
        Dim extras As Byte() = Cat(New Byte() {1, 4}, BE(12345, 4), New Byte() {2, 2}, BE(500, 2), New Byte() {&H2A, 2, 0, 1}, New Byte() {3, 2}, BE(612, 2))
        ' Alarm 3 sets bits 0 and 1, and status 3 sets ACC and located. Each extra is an id, a
        ' length byte and a value. Item 0x2A sits between oil and speed and has to be passed over
        ' by its length.
        Dim report As Byte() = Cat(Position(3, 3, 31230000, 121470000), extras)
        ' Message 0x0200 with serial 7; its extras send it to the extended event and not the basic
        ' one.
        mgr.BatchRecData(Frame(&H200, 7, report), Nothing, Nothing, New ClassTrackTidManager)

        Assert.Single(ext)
        Dim p1 As ClassGBExtPositionInfo = ext(0)
        Assert.Equal(ClassGBPositionAlert.EnumGBIsBitAlert.是, p1.AlertFlag.紧急报警)
        Assert.Equal(ClassGBPositionAlert.EnumGBIsBitAlert.是, p1.AlertFlag.超速报警)
        Assert.Equal(ClassGBPositionAlert.EnumGBIsBitAlert.否, p1.AlertFlag.疲劳驾驶)
        Assert.Equal(EnumGBACCStatus.开, p1.Status.ACC状态)
        ' Lat and Lng stay the raw integers that were sent.
        Assert.Equal(31230000, p1.Lat)
        Assert.Equal(121470000, p1.Lng)
        Assert.Equal(CUShort(600), p1.Speed)
        Assert.Equal(CUShort(90), p1.Angle)
        Assert.Equal("251215103000", p1.DateBCD)
        Assert.Equal(SimStr, p1.SimCard)
        ' Item 0x01 carries 12345 in 4 bytes, read back as 12345.0.
        Assert.Equal(12345.0, p1.vMile)
        Assert.Equal(CUShort(500), p1.VOil)
        Assert.Equal(CUShort(612), p1.VSpeed)
        ' ToString begins with alarm, heading, time, elevation, lat, lng, SIM and speed, separated
        ' by commas in that order.
        Assert.StartsWith(p1.AlertFlag.ToString & ",90,251215103000,10,31230000,121470000," & SimStr & ",600,", p1.ToString)

        ' Batch upload: count 2, type 0, then length-prefixed items; one basic, one extended.
        Dim item1 As Byte() = Position(0, 1, 22540000, 114050000)
        ' The batch body holds count 2 and type 0, then each item behind its 2-byte length. item1
        ' has no extras and report has them.
        Dim batchBody As Byte() = Cat(BE(2, 2), New Byte() {0}, BE(item1.Length, 2), item1, BE(report.Length, 2), report)
        mgr.BatchRecData(Frame(&H704, 8, batchBody), Nothing, Nothing, New ClassTrackTidManager)

        ' The item without extras goes to the basic event, and the one with extras to the extended
        ' event.
        Assert.Single(basic)
        Assert.Equal(22540000, basic(0).Lat)
        Assert.Equal(114050000, basic(0).Lng)
        Assert.Equal(ClassGBPositionAlert.EnumGBIsBitAlert.否, basic(0).AlertFlag.紧急报警)
        Assert.Equal(2, ext.Count)
        Assert.Equal(12345.0, ext(1).vMile)
        ' First comes the single report (需要确认, not batch), then the two batch items in upload
        ' order, both flagged as batch.
        Assert.Equal(New String() {"需要确认/False", "不用确认/True", "需要确认/True"}, flags.ToArray())
    End Sub

    <Fact>
    Public Sub CommandsGoOutAsFramesOnTheTerminalConnection()
        Using link As New Link
            Dim mgr As New ClassGBTerminalMsgManager(False)
            ' mc ties the SIM to the link. Adding it to tm lets the phone-book set, which gets tm
            ' rather than a TITCP, reach the same connection.
            Dim mc As New ClassGBMsgContent With {.SimCard = SimStr, .TITCP = link.Itcp}
            Dim tm As New ClassTerminalManager
            tm.Add(mc)
            Dim it As TITCP = link.Itcp

            ' Thirteen commands go out in a row, and the frames must arrive in this same order.
            mgr.QueryTerminalParameter(SimStr, it, Nothing, "", 0)
            Dim pm As New ClassGBTerminalParameterManager
            pm.AddParameter(EnumGBTerminalParameterID.心跳发送间隔, 30)
            mgr.CmdSendTerminalParameterSet(SimStr, it, pm, Nothing, "", 0)
            mgr.CmdTerminalControlReset(SimStr, it, Nothing, "", 0)
            Dim txt As New ClassTextMsg With {.TxtMsg = "你好"}
            txt.TxtMsgFlag.紧急 = 1
            mgr.CmdSendTextMsgToTerminal(txt, SimStr, it, Nothing, "", 0)
            Dim book As New ClassTelePhoneBookSet
            book.Add(ClassTelePhoneBookSet.SetType.追加电话本)
            book.AddSubItem(ClassTelephoneBookSubItem.CallRightFlag.呼入_呼出, "Li", "10086")
            mgr.CmdTelePhoneBookSet(book, SimStr, tm, tm.CrcTerminal)
            mgr.CmdTelephoneCallBack(SimStr, ClassTelephoneCallBack.CallType.监听, "13800138000", it, Nothing, "", 0)
            Dim ev As New ClassEventSet With {.EventSetType = ClassEventSet.EnumEventSetType.追加事件}
            ev.EventSetlist.Add(New ClassEventSetSubContent With {.EventSetSubID = 3, .EventSetSubContent = "jam"})
            mgr.CmdEventBatchEvent(ev, SimStr, it, Nothing, "", 0)
            Dim qd As New ClassQuestionDownload With {.MsgFlag = GBTextMsgFlag.紧急, .Questions = "ok?"}
            mgr.CmdQuestionDownload(qd, SimStr, it, Nothing, "", 0)
            Dim circle As New ClassCircleRegion
            circle.Add(ClassCircleRegion.EnumSetType.追加区域, 9, 31.23F, 121.47F, 500, #12/15/2025 8:00:00 AM#, #12/15/2025 6:00:00 PM#, 60, 10, New ClassRegionRoadProperty)
            mgr.CmdBatchCircleRegion(circle, SimStr, it, Nothing, "", 0)
            Dim road As New ClassRoad
            road.Add(77, #12/15/2025 8:00:00 AM#, #12/15/2025 6:00:00 PM#, New ClassRegionRoadProperty)
            road.AddSubItem(1, 1, 31.23F, 121.47F, 20, 0, 0, 0, 0, New ClassSubRoadProperty)
            mgr.CmdBatchRoadSet(road, SimStr, it, Nothing, "", 0)
            mgr.CmdPositionTrack(SimStr, it, Nothing, "", 0)
            mgr.CmdTakePhoto(SimStr, it, New ClassMultiMediaTakePhoto With {.ChannelID = 1, .TakeCmd = 2}, Nothing, "", 0)
            mgr.CmdSavedMultimediaSearch(mc, GBPlatform.EnumMultiMediaType.图像, 1, CType(0, EnumActionType), #12/15/2025 8:00:00 AM#, #12/15/2025 9:00:00 AM#)

            Dim f = link.ReadFrames(13)
            ' The message ids follow call order: query and set parameters, control, text, phone
            ' book, call back, events, question, circle, route, tracking, photo and media search.
            Assert.Equal(New Integer() {&H8104, &H8103, &H8105, &H8300, &H8401, &H8400, &H8301, &H8302, &H8600, &H8606, &H8202, &H8801, &H8802}, f.Select(Function(m) m.Id).ToArray())
            Assert.True(f.All(Function(m) m.SimCard = SimStr))
            Assert.Empty(f(0).Body)
            ' Count 1, then the parameter id as 4 bytes, value length 4 and the value 30.
            Assert.Equal(Cat(New Byte() {1}, BE(1, 4), New Byte() {4}, BE(30, 4)), f(1).Body)
            ' Control command word 4, for reset.
            Assert.Equal(New Byte() {4}, f(2).Body)
            ' Flag byte 1, the 紧急 bit, followed by the text in GBK.
            Assert.Equal(Cat(New Byte() {1}, Text.Encoding.GetEncoding("GBK").GetBytes("你好")), f(3).Body)
            ' Type 2 and count 1, then flag 3, number length 5, the number, name length 2 and the
            ' name.
            Assert.Equal(Cat(New Byte() {2, 1, 3, 5}, Text.Encoding.ASCII.GetBytes("10086"), New Byte() {2}, Text.Encoding.ASCII.GetBytes("Li")), f(4).Body)
            ' Flag 1 followed by the number, with no length byte.
            Assert.Equal(Cat(New Byte() {1}, Text.Encoding.ASCII.GetBytes("13800138000")), f(5).Body)
            ' Type 2 and count 1, then event id 3, length 3 and the text.
            Assert.Equal(Cat(New Byte() {2, 1, 3, 3}, Text.Encoding.ASCII.GetBytes("jam")), f(6).Body)
            ' Flag 0 and question length 3, then the text. The whole body is compared, so nothing
            ' follows the question.
            Assert.Equal(Cat(New Byte() {0, 3}, Text.Encoding.ASCII.GetBytes("ok?")), f(7).Body)
            ' Only the head is compared: set type 1, count 1 and region id 9 as 4 bytes.
            Assert.Equal(New Byte() {1, 1, 0, 0, 0, 9}, f(8).Body.Take(6).ToArray())
            ' Route id 77, property 0, start and end in BCD, and point count 1 make the first 20
            ' bytes; the single point brings the body to 45.
            Assert.Equal(Cat(BE(77, 4), BE(0, 2), Bcd("251215080000"), Bcd("251215180000"), BE(1, 2)), f(9).Body.Take(20).ToArray())
            Assert.Equal(45, f(9).Body.Length)
            ' Interval 1 as 2 bytes, then 30 as 4 bytes.
            Assert.Equal(Cat(BE(1, 2), BE(30, 4)), f(10).Body)
            ' Channel 1, then command 2 as 2 bytes.
            Assert.Equal(New Byte() {1, 0, 2}, f(11).Body.Take(3).ToArray())
            ' Type 0, channel 1, event 0, then start and end time in BCD.
            Assert.Equal(Cat(New Byte() {0, 1, 0}, Bcd("251215080000"), Bcd("251215090000")), f(12).Body)
        End Using
    End Sub

    <Fact>
    Public Sub MultiPacketMultimediaUploadIsPutTogether()
        Using link As New Link
            Dim mgr As New ClassGBTerminalMsgManager(False)
            Dim whole As ClassGBMultiMediaData = Nothing
            Dim photoPackets As Integer = 0
            AddHandler mgr.recTerminalMultiMediaEntirePacket, Sub(o, mmd) whole = mmd
            AddHandler mgr.recTerminalPhotoPacket, Sub(o, mmb, mc, gps, mmd) photoPackets += 1
            ' Packet 1: media ID 7, image, JPEG, event 1, channel 1, a position block, then data.
            Dim first As Byte() = Cat(BE(7, 4), New Byte() {0, 0, 1, 1}, Position(0, 3, 31230000, 121470000), Text.Encoding.ASCII.GetBytes("AAAA"))
            ' Packet 1 of 3 with serial 40 carries the media head and the position block; the
            ' later packets hold data only.
            mgr.BatchRecData(Frame(&H801, 40, first, 3, 1), link.Itcp, Nothing, New ClassTrackTidManager)
            ' Packet 3, with serial 42, arrives before packet 2.
            mgr.BatchRecData(Frame(&H801, 42, Text.Encoding.ASCII.GetBytes("CC"), 3, 3), link.Itcp, Nothing, New ClassTrackTidManager)
            ' Each packet gets its own general ack, and the 0x8800 request falls between the two
            ' acks.
            Dim early = link.ReadFrames(3)
            Assert.Null(whole)
            ' The last packet came before packet 2: the platform asks for packet 2 again.
            Assert.Equal(New Integer() {&H8001, &H8800, &H8001}, early.Select(Function(m) m.Id).ToArray())
            Assert.Equal(Cat(BE(40, 2), BE(&H801, 2), New Byte() {0}), early(0).Body)
            ' The 0x8800 body holds media id 7, one packet to resend, and that packet's index 2.
            Assert.Equal(Cat(BE(7, 4), New Byte() {1}, BE(2, 2)), early(1).Body)

            ' Packet 2 fills the gap, which completes the media at once.
            mgr.BatchRecData(Frame(&H801, 41, Text.Encoding.ASCII.GetBytes("BBBB"), 3, 2), link.Itcp, Nothing, New ClassTrackTidManager)
            Assert.NotNull(whole)
            ' The data is AAAA, BBBB, CC in packet index order, not in arrival order.
            Assert.Equal("AAAABBBBCC", Text.Encoding.ASCII.GetString(CType(whole.GetMMData(), Byte())))
            Assert.Equal(7, whole.ID)
            Assert.Equal(GBPlatform.EnumMultiMediaType.图像, whole.MultiMediaType)
            Assert.Equal(31230000, whole.GpsData.Lat)
            ' One photo-packet event comes per packet, three in all.
            Assert.Equal(3, photoPackets)
            ' Then comes an 0x8800 carrying the media id alone, followed by the ack of packet 2.
            Dim done = link.ReadFrames(2)
            Assert.Equal(New Integer() {&H8800, &H8001}, done.Select(Function(m) m.Id).ToArray())
            Assert.Equal(BE(7, 4), done(0).Body)
        End Using
    End Sub

    ''' <summary>JT/T 809 CRC-CCITT (0x1021, init 0xFFFF), written here from the standard.</summary>
    Private Shared Function Crc809(b As IEnumerable(Of Byte)) As Byte()
        ' CRC-16 with polynomial 0x1021, starting at 0xFFFF, most significant bit first and with
        ' no final XOR; the result goes out big-endian.
        Dim crc As Integer = &HFFFF
        For Each x As Byte In b
            For bit As Integer = 7 To 0 Step -1
                ' The top bit of crc XOR the next data bit decides whether the polynomial is
                ' applied after the shift.
                Dim mix As Boolean = (((crc >> 15) Xor (x >> bit)) And 1) = 1
                crc = (crc << 1) And &HFFFF
                If mix Then crc = crc Xor &H1021
            Next
        Next
        Return BE(crc, 2)
    End Function

    Private Shared Function Unescape809(f As List(Of Byte)) As List(Of Byte)
        Dim u As New List(Of Byte)
        ' Starts after the 5B head flag and stops before the 5D end flag.
        Dim k As Integer = 1
        While k < f.Count - 1
            ' 5A 01 gives 5B and 5A before any other byte gives 5A; likewise 5E 01 gives 5D and 5E
            ' before any other byte gives 5E.
            If f(k) = &H5A Then
                u.Add(If(f(k + 1) = 1, CByte(&H5B), CByte(&H5A))) : k += 2
            ElseIf f(k) = &H5E Then
                u.Add(If(f(k + 1) = 1, CByte(&H5D), CByte(&H5E))) : k += 2
            Else
                u.Add(f(k)) : k += 1
            End If
        End While
        Return u
    End Function

    <Fact>
    Public Sub UpPlatformLinkMessagesAreBuiltAndRead()
        Using link As New Link
            ' Center 1234 and send serial 9 are read back from the head below.
            Dim upf As New ClassUPFLinkManager(1234, 0) With {.SendUpSerialNo = 9}
            Dim reader As New ClassRecMsgUpPlatForm
            Dim got As New List(Of MsgContentPlatform)
            AddHandler reader.RecEntirePacket, Sub(o, m) got.Add(m)

            ' Outgoing: connect request (user 0x5B5A, password, link IP and port).
            upf.Batch_Send_UP_Connect_Req(&H5B5AUI, "pw", "127.0.0.1", 9000, link.Itcp)
            ' Inner 5D bytes are escaped to 5E 01, so the first 5D that arrives is the end flag.
            Dim raw As List(Of Byte) = link.ReadUntil(&H5D, 1)
            Assert.Equal(CByte(&H5B), raw(0))
            Dim u As List(Of Byte) = Unescape809(raw)
            ' The CRC covers every unescaped byte between the flags except the CRC itself.
            Assert.Equal(Crc809(u.Take(u.Count - 2)), u.Skip(u.Count - 2).ToArray())
            ' The length field counts the whole frame: head flag 1, head 22, body 46, CRC 2 and
            ' end flag 1, which is 72.
            Assert.Equal(BE(1 + 22 + 46 + 2 + 1, 4), u.Take(4).ToArray())
            Dim remain As Byte() = Nothing
            ' The frame goes to the reader still escaped, and RecEntirePacket must fire for it
            ' once.
            reader.BatchRecEntirePacket(raw.ToArray(), remain, link.Itcp)
            Assert.Single(got)
            Assert.Equal(ClassGBMsgDefineUpPlatForm.DataType.UP_CONNECT_REQ, got(0).MsgID)
            Assert.Equal(1234UI, got(0).centerID)
            Assert.Equal(CUShort(9), got(0).SerialNo)
            Assert.Equal("V1.2.15", got(0).VersionFlag)
            Dim body As Byte() = CType(got(0).Msgbody, Byte())
            ' 46 bytes in all, with the user id in the first 4 and the port in the last 2.
            Assert.Equal(46, body.Length)
            Assert.Equal(BE(&H5B5A, 4), body.Take(4).ToArray())
            Assert.Equal(BE(9000, 2), body.Skip(44).ToArray())

            ' Incoming: a down-link connect request built by hand, verify code 0x5B5A5D5E (all
            ' four bytes escaped), answered with DOWN_CONNECT_RSP 成功.
            Dim head As Byte() = Cat(BE(1 + 22 + 4 + 2 + 1, 4), BE(3, 4), BE(&H9001, 2), BE(1234, 4), New Byte() {1, 2, 15, 0}, BE(0, 4))
            ' The head holds length 30, serial 3, id 0x9001, center 1234, version 1.2.15, flag 0
            ' and a 4-byte key of 0.
            Dim plain As Byte() = Cat(head, BE(&H5B5A5D5E, 4))
            Dim esc As New List(Of Byte) From {&H5B}
            ' Escaping under JT/T 809 turns 5B into 5A 01, 5A into 5A 02, 5D into 5E 01 and 5E
            ' into 5E 02; the CRC is escaped too.
            For Each x As Byte In Cat(plain, Crc809(plain))
                Select Case x
                    Case &H5B : esc.AddRange(New Byte() {&H5A, 1})
                    Case &H5A : esc.AddRange(New Byte() {&H5A, 2})
                    Case &H5D : esc.AddRange(New Byte() {&H5E, 1})
                    Case &H5E : esc.AddRange(New Byte() {&H5E, 2})
                    Case Else : esc.Add(x)
                End Select
            Next
            esc.Add(&H5D)
            reader.BatchRecEntirePacket(esc.ToArray(), remain, link.Itcp)
            Assert.Equal(2, got.Count)
            Assert.Equal(ClassGBMsgDefineUpPlatForm.DataType.DOWN_CONNECT_REQ, got(1).MsgID)
            ' The verify code in the body equals the one passed, so the answer is 成功 and a
            ' DOWN_CONNECT_RSP goes out on the link.
            Assert.Equal(ClassUPFLinkManager.EnumDownConnectRsp.成功, upf.Batch_Slave_Rec_Down_Connect_Req(got(1), &H5B5A5D5EUI, link.Itcp))
            reader.BatchRecEntirePacket(link.ReadUntil(&H5D, 1).ToArray(), remain, link.Itcp)
            Assert.Equal(3, got.Count)
            Assert.Equal(ClassGBMsgDefineUpPlatForm.DataType.DOWN_CONNECT_RSP, got(2).MsgID)
            ' The response body is the single result byte 0.
            Assert.Equal(New Byte() {0}, CType(got(2).Msgbody, Byte()))

            ' History locations: plate, colour, sub type 0x1203, then the count and one 36-byte record.
            upf.Batch_Send_up_exg_msg_history_location("粤A12345", EnumCarColor.蓝色, link.Itcp,
                New List(Of ClassGNSSData) From {New ClassGNSSData With {.RecDate = New Date(2026, 3, 1, 8, 0, 0), .lng = 113.5F, .Lat = 22.5F}})
            reader.BatchRecEntirePacket(link.ReadUntil(&H5D, 1).ToArray(), remain, link.Itcp)
            Assert.Equal(ClassGBMsgDefineUpPlatForm.DataType.UP_EXG_MSG, got(3).MsgID)
            body = CType(got(3).Msgbody, Byte())
            ' Plate and colour take the first 22 bytes. Then come sub type 0x1203 and length 37,
            ' which is the count byte 1 plus one 36-byte record.
            Assert.Equal(Cat(BE(ClassGBMsgDefineUpPlatForm.SubDataType.UP_EXG_MSG_HISTORY_LOCATION, 2), BE(37, 4)), body.Skip(22).Take(6).ToArray())
            ' The count byte says one record.
            Assert.Equal(CByte(1), body(28))

            ' A 4-byte serial past 65535 is still read (its low 16 bits), not dropped.
            upf.SendUpSerialNo = &H10009UI
            upf.Batch_Send_UP_Connect_Req(&H5B5AUI, "pw", "127.0.0.1", 9000, link.Itcp)
            reader.BatchRecEntirePacket(link.ReadUntil(&H5D, 1).ToArray(), remain, link.Itcp)
            Assert.Equal(CUShort(9), got(4).SerialNo)

            ' The info reply goes out as UP_PLATFORM_MSG: sub type 0x1302, length 4, then the info id.
            upf.Batch_Send_Up_PlatForm_Msg_Info_Ack(link.Itcp, 77)
            reader.BatchRecEntirePacket(link.ReadUntil(&H5D, 1).ToArray(), remain, link.Itcp)
            Assert.Equal(6, got.Count)
            Assert.Equal(ClassGBMsgDefineUpPlatForm.DataType.UP_PLATFORM_MSG, got(5).MsgID)
            Assert.Equal(Cat(BE(&H1302, 2), BE(4, 4), BE(77, 4)), CType(got(5).Msgbody, Byte()))
        End Using
    End Sub

    <Fact>
    Public Sub ExternalDevicePacketsAreBuiltAndRead()
        ' Telritro meter: 55 AA, length 2, type, manual flag, command 2, data, XOR, 55 AA.
        Dim tel As New ClassGBExternalDeviceTelritro
        Dim sent As New List(Of Byte())
        Dim loadOn As Integer = 0
        Dim trip As ClassTaxiRunningInfo = Nothing
        AddHandler tel.NeedSendToTerminal, Sub(o, tid, itcp, data) sent.Add(data)
        AddHandler tel.recTaxiLoadOn, Sub(o, data, tid) loadOn += 1
        AddHandler tel.recTaxiRunningInfoUpload, Sub(o, data, tri, cmd) trip = tri
        ' The length counts type, manual flag and command (4 bytes) plus the data. The XOR runs
        ' from the length through the data, and the frame ends with 55 AA.
        Dim telFrame = Function(cmd As Integer, data As Byte()) As Byte()
                           Dim inner As Byte() = Cat(BE(data.Length + 4, 2), New Byte() {2, 0}, BE(cmd, 2), data)
                           Return Cat(New Byte() {&H55, &HAA}, inner, New Byte() {XorOf(inner), &H55, &HAA})
                       End Function
        Dim sm As New ClassSendMsg
        ' Command 0xE7 with no data raises the load-on event and is answered with the same command
        ' and data 0x90.
        tel.BatchRecData(telFrame(&HE7, New Byte() {}), "T1", EnumPingJiaQi.满意, sm, Nothing)
        Assert.Equal(1, loadOn)
        Assert.Equal(telFrame(&HE7, New Byte() {&H90}), sent(0))
        ' Trip record: plate 6, operating licence 16, driver licence 19, pick-up YYMMDDhhmm,
        ' drop-off hhmm, distance, empty distance, surcharge, waiting mmss, fare, trip number 4,
        ' pay type, then 2 trailing bytes.
        Dim rec As Byte() = Cat(Text.Encoding.ASCII.GetBytes("B12345"), New Byte(15) {}, New Byte(18) {}, Bcd("2512151030"), Bcd("1045"), Bcd("001234"), Bcd("0056"), Bcd("000010"), Bcd("0230"), Bcd("004560"), BE(7, 4), New Byte() {1}, New Byte(1) {})
        ' BCD amounts are in tenths: 001234 gives 123.4, 0056 gives 5.6 and 004560 gives 456.
        ' Waiting time 0230 is 2 min 30 s, which is 150 s.
        tel.BatchRecData(telFrame(&HE8, rec), "T1", EnumPingJiaQi.满意, sm, Nothing)
        Assert.NotNull(trip)
        Assert.Equal("B12345", trip.vehicleNo)
        ' Pick-up 2512151030 is 2025-12-15 10:30. Drop-off 1045 holds only a time, which falls on
        ' the pick-up day.
        Assert.Equal(#12/15/2025 10:30:00 AM#, trip.beginDate)
        Assert.Equal(#12/15/2025 10:45:00 AM#, trip.endDate)
        Assert.Equal(123.4D, trip.countDistance)
        Assert.Equal(5.6D, trip.loadOffDistance)
        Assert.Equal(150, trip.weiTimeSecond)
        Assert.Equal(456D, trip.tradeFei)
        Assert.Equal(7UI, trip.currentCarNumber)
        ' The trip record is answered like the load-on, with its own command and data 0x90.
        Assert.Equal(telFrame(&HE8, New Byte() {&H90}), sent(1))
        ' A frame with a wrong check byte is dropped without an answer.
        Dim bad As Byte() = telFrame(&HE7, New Byte() {})
        ' The third byte from the end is the check byte, just before the closing 55 AA.
        bad(bad.Length - 3) = bad(bad.Length - 3) Xor CByte(1)
        tel.BatchRecData(bad, "T1", EnumPingJiaQi.满意, sm, Nothing)
        ' No third reply goes out.
        Assert.Equal(2, sent.Count)

        ' GALTEVEX meter status: 55 AA, length, manual flag, data (serial 2, command, install date
        ' 4, plate 6, run flag, load flag), XOR, 55 CC.
        Dim gal As New ClassGBExternalDeviceGALTEVEX
        Dim galSent As New List(Of Byte())
        Dim galLoadOn As Integer = 0
        AddHandler gal.NeedSendToTerminal, Sub(o, tid, itcp, data) galSent.Add(data)
        AddHandler gal.recTaxiLoadOn, Sub(o, data, tid) galLoadOn += 1
        Dim status As Byte() = Cat(BE(&H1234, 2), New Byte() {0}, Bcd("20251215"), Text.Encoding.ASCII.GetBytes("B12345"), New Byte() {1, 1})
        ' The length byte is the status length plus 2, followed by manual flag 0.
        Dim gInner As Byte() = Cat(New Byte() {CByte(status.Length + 2), 0}, status)
        ' Run flag 1 and load flag 1 raise one load-on event.
        gal.BatchRecData(Cat(New Byte() {&H55, &HAA}, gInner, New Byte() {XorOf(gInner), &H55, &HCC}), "T2", EnumPingJiaQi.满意, New ClassSendMsg, Nothing)
        Assert.Equal(1, galLoadOn)
        ' The trade answer: 55 AA, length, serial 2, command, data (serial, command, driver BCD 4,
        ' plate 6, result), XOR, 55 CC.
        Dim edp As New ClassExternalDevicePacketGALTEVEX With {.serialNo = &H1234}
        Dim ack As Byte() = gal.SendTradeACKToDevice(EnumGBExternalDeviceCmdGALTEVEX.单笔营运数据上报回复, &H1234, "FF123456", "B12345", EnumGBExternalDeviceResultGALTEVEX.接收成功, Nothing, "T2", edp)
        ' The expected data is serial, command 0x82, the driver as four BCD bytes 00 12 34 56, the
        ' plate and result 0.
        Dim data14 As Byte() = Cat(BE(&H1234, 2), New Byte() {&H82}, Bcd("00123456"), Text.Encoding.ASCII.GetBytes("B12345"), New Byte() {0})
        ' The length is the data length plus 4, and the serial and command 0x82 appear again ahead
        ' of the data.
        Dim aInner As Byte() = Cat(New Byte() {CByte(data14.Length + 4)}, BE(&H1234, 2), New Byte() {&H82}, data14)
        Assert.Equal(Cat(New Byte() {&H55, &HAA}, aInner, New Byte() {XorOf(aInner), &H55, &HCC}), ack)
        ' The returned answer is also the one sent through NeedSendToTerminal.
        Assert.Equal(ack, galSent(0))
    End Sub
#End Region

#Region "rules"
    <Fact>
    Public Sub EscapeAndUnescapeAreInverse()
        Dim mgr As New ClassGBTerminalMsgManager(False)
        Dim b As Byte() = {&H30, &H7D, &H7E, &H31, &H7E}
        ' b grows from 5 to 8 bytes, so Escap must take the array by reference and replace it.
        mgr.Escap(b, 0, &H7E, &H7D)
        ' 7D becomes 7D 01, and each 7E becomes 7D 02.
        Assert.Equal(New Byte() {&H30, &H7D, 1, &H7D, 2, &H31, &H7D, 2}, b)
        Dim pm As New ClassGBTerminalPacketManager
        ' UnEscap shrinks b back to the original five bytes.
        pm.UnEscap(b, 0)
        Assert.Equal(New Byte() {&H30, &H7D, &H7E, &H31, &H7E}, b)
        ' A restored 7D is not read again as the start of an escape.
        Dim c As Byte() = {&H7D, 1, 2}
        pm.UnEscap(c, 0)
        ' 7D 01 restores 7D, and the 02 after it stays a plain byte instead of turning the pair
        ' into 7E.
        Assert.Equal(New Byte() {&H7D, 2}, c)
    End Sub

    <Fact>
    Public Sub LongBodiesGoOutInNumberedPackets()
        Using link As New Link
            Dim mgr As New ClassGBTerminalMsgManager(False)
            ' 2500 bytes of i Mod 251, so the blocks differ from one another and contain 7E and 7D
            ' bytes that need escaping.
            Dim body(2499) As Byte
            For i As Integer = 0 To body.Length - 1
                body(i) = CByte(i Mod 251)
            Next
            mgr.BatchSendMsg(EnumGBMsgDefine.数据下行透传, SimStr, body, link.Itcp, EnumGBIsNeedAck.不用确认, Nothing, "", 0)
            Dim f = link.ReadFrames(3)
            ' The body is split into 1000-byte packets: 2500 = 1000 + 1000 + 500.
            Assert.Equal(New Integer() {1000, 1000, 500}, f.Select(Function(m) m.Body.Length).ToArray())
            ' Every packet has bit 0x2000 set and total 3.
            Assert.True(f.All(Function(m) (m.Props And &H2000) <> 0 AndAlso m.Total = 3))
            Assert.Equal(New Integer() {1, 2, 3}, f.Select(Function(m) m.Index).ToArray())
            ' The bodies joined in order must equal the original.
            Assert.Equal(body, f.SelectMany(Function(m) m.Body).ToArray())
            ' Exactly one block goes out unsplit.
            mgr.BatchSendMsg(EnumGBMsgDefine.数据下行透传, SimStr, body.Take(1000).ToArray(), link.Itcp, EnumGBIsNeedAck.不用确认, Nothing, "", 0)
            ' A body of exactly 1000 bytes goes out as one frame without bit 0x2000.
            Dim one = link.ReadFrames(1)
            Assert.Equal(0, one(0).Props And &H2000)
            Assert.Equal(1000, one(0).Body.Length)
        End Using
    End Sub

    <Fact>
    Public Sub TerminalAckReleasesTheNextCachedRoutePacket()
        Using link As New Link
            Dim mgr As New ClassGBTerminalMsgManager(False)
            Dim acks As New List(Of ClassGBNormalAck)
            AddHandler mgr.recTerminalNormalAck, Sub(o, mc, na) acks.Add(na)
            Dim road As New ClassRoad
            road.Add(5, #12/15/2025 8:00:00 AM#, #12/15/2025 6:00:00 PM#, New ClassRegionRoadProperty)
            ' Fifty points make up a route that goes out as two packets.
            For i As Integer = 1 To 50
                road.AddSubItem(i, 1, 31.2F + i / 1000.0F, 121.4F, 20, 0, 0, 0, 0, New ClassSubRoadProperty)
            Next
            mgr.CmdBatchRoadSet(road, SimStr, link.Itcp, Nothing, "", 0)
            ' Only the first of the two route packets goes out; both wait in the send cache.
            Dim p1 = link.ReadFrames(1)(0)
            ' The first packet sent is index 1 of 2.
            Assert.Equal(&H8606, p1.Id)
            Assert.Equal(1, p1.Index)
            Assert.Equal(2, p1.Total)
            ' Nothing more arrives within 300 ms.
            Assert.True(link.Quiet())
            ' getSendCacheCount lists each SIM with its count of pending packets.
            Assert.Equal("sim:" & SimStr & ",count:2;", mgr.getSendCacheCount())

            ' A position report resends a pending packet (the send cache keeps no order).
            mgr.BatchRecData(Frame(&H200, 50, Position(0, 3, 1, 1)), link.Itcp, Nothing, New ClassTrackTidManager)
            ' A position report on the same link sends out one pending route packet. The assertion
            ' checks only its total, because either packet may come.
            Dim again = link.ReadFrames(1)(0)
            Assert.Equal(&H8606, again.Id)
            Assert.Equal(2, again.Total)

            ' The ack of packet 1 (matched by serial number) removes it and releases packet 2.
            mgr.BatchRecData(Frame(&H1, 51, Cat(BE(p1.Serial, 2), BE(&H8606, 2), New Byte() {0})), link.Itcp, Nothing, New ClassTrackTidManager)
            ' The ack just sent carries packet 1's serial, id 0x8606 and result 0; it removes
            ' packet 1 and lets packet 2 out.
            Dim p2 = link.ReadFrames(1)(0)
            Assert.Equal(2, p2.Index)
            ' The ack event carries the id that was answered.
            Assert.Equal(EnumGBMsgDefine.设置路线, acks(0).AckSN)
            Assert.Equal("sim:" & SimStr & ",count:1;", mgr.getSendCacheCount())

            ' The ack of packet 2 empties the cache and nothing more is sent.
            mgr.BatchRecData(Frame(&H1, 52, Cat(BE(p2.Serial, 2), BE(&H8606, 2), New Byte() {0})), link.Itcp, Nothing, New ClassTrackTidManager)
            ' After the ack of packet 2 the cache is empty and the link stays quiet.
            Assert.True(link.Quiet())
            Assert.Equal("sim:" & SimStr & ",count:0;", mgr.getSendCacheCount())
        End Using
    End Sub
#End Region
End Class
