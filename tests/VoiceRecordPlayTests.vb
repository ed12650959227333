Imports VoiceRecordPlay
Imports WindowsControlLibrary
Imports WindowsControlLibrary.GBPlatform

''' <summary>
''' 002 VoiceRecordPlay: the work under its WPF windows, through the program's own classes
''' (ClassPlayVoice, ClassSerialProtocol, GetWSPacket, GetBindTree, BatchDecodeAMBE2Wav, the
''' MainService client) joined as MainWindow and login join them. The serial frames go out and
''' come back through 003's escape and frame split; the web service calls go to the MainService
''' stand-in started here on 127.0.0.1.
''' </summary>
Public Class VoiceRecordPlayTests

#Region "helpers (test side)"
    ''' <summary>Frames a packet the way MainWindow.SendDataToSerial does: escape, then 0x7E on both ends.</summary>
    Private Shared Function FrameAsSent(sp As ClassSerialProtocol) As Byte()
        ' ToBytes gives the packet without flags. Escap then turns each 0x7E or 0x7D in it into
        ' two bytes, and since the length changes it replaces b.
        Dim b As Byte() = sp.ToBytes
        Dim gbTerminalManager As New ClassGBTerminalMsgManager(False)
        gbTerminalManager.Escap(b, 0, &H7E, &H7D)
        ' The upper bound is b.Length + 1, which leaves room for one 0x7E flag (126) at each end.
        Dim data(b.Length + 2 - 1) As Byte
        data(0) = 126
        Array.Copy(b, 0, data, 1, b.Length)
        data(data.Length - 1) = 126
        Return data
    End Function

    ''' <summary>Cuts frames out as MainWindow's receive chain does (BatchRecDataPara, RecEntireData).</summary>
    Private Shared Function ReceiveFrames(wire As Byte()) As List(Of Byte())
        Dim frames As New List(Of Byte())
        Dim gbPacketManager As New ClassGBTerminalPacketManager
        ' Every complete frame that the manager cuts out arrives here already unescaped and
        ' without its flags, which is why it equals ToBytes.
        AddHandler gbPacketManager.RecEntireData, Sub(sender, recBytes, itcp, trackManager, oriData) frames.Add(recBytes)
        gbPacketManager.BatchRecDataPara(wire, Nothing, "", Nothing)
        Return frames
    End Function

    ''' <summary>
    ''' InitPlayVoice raises InitOk before it returns, so got is filled by the time it is returned;
    ''' otherwise the caller would get Nothing.
    ''' </summary>
    Private Shared Function Packets(voiceData As Byte()) As List(Of ClassSerialProtocol)
        Dim playVoice As New ClassPlayVoice
        Dim got As List(Of ClassSerialProtocol) = Nothing
        AddHandler playVoice.InitOk, Sub(sender, spList) got = New List(Of ClassSerialProtocol)(spList)
        playVoice.InitPlayVoice(voiceData)
        Return got
    End Function

    ''' <summary>
    ''' i * 7 + 3 mod 256 gives 3, 10, 17, … so neighbouring bytes differ, and a lost, repeated or
    ''' reordered packet changes the joined content.
    ''' </summary>
    Private Shared Function VoiceBytes(length As Integer) As Byte()
        Dim data(length - 1) As Byte
        For i As Integer = 0 To length - 1
            data(i) = CByte((i * 7 + 3) Mod 256)
        Next
        Return data
    End Function

    ''' <summary>Starts the MainService stand-in on a free 127.0.0.1 port with its data file.</summary>
    Private Shared Function StartStub() As MainServiceStub.MainServiceStubServer
        ' Port 0 lets the system pick a free loopback port. The probe is stopped so that the stub
        ' server can bind that same port.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim dataFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MainServiceData.json")
        Dim server As New MainServiceStub.MainServiceStubServer(port, MainServiceStub.StubData.Load(dataFile))
        server.Start()
        Return server
    End Function

    ''' <summary>
    ''' The generated client is pointed at the stub server's Url, with a 10000 ms timeout.
    ''' </summary>
    Private Shared Function Client(server As MainServiceStub.MainServiceStubServer) As cn.drarerex.www.MainService
        Dim msClient As New cn.drarerex.www.MainService
        msClient.Url = server.Url
        msClient.Timeout = 10000
        Return msClient
    End Function
#End Region

#Region "serial play protocol"
    <Fact>
    Public Sub Voice_splits_into_600_byte_packets_in_order()
        ' 1500 bytes split as 600 + 600 + 300.
        Dim data As Byte() = VoiceBytes(1500)
        Dim list As List(Of ClassSerialProtocol) = Packets(data)

        Assert.Equal({600, 600, 300}, list.Select(Function(p) p.content.Length).ToArray())
        ' sn counts from 0 in the order the content was cut.
        Assert.Equal({0, 1, 2}, list.Select(Function(p) CInt(p.sn)).ToArray())
        Assert.All(list, Sub(p) Assert.Equal(EnumCmd.下行播放数据, p.cmd))
        ' Joining the contents back together must give the input exactly, with no byte lost or
        ' moved.
        Assert.Equal(data, list.SelectMany(Function(p) p.content).ToArray())
        ' An exact multiple gets no short tail packet.
        Assert.Equal(2, Packets(VoiceBytes(1200)).Count)
        ' Past 256 packets the one-byte sn wraps to 0 instead of failing the whole voice.
        Dim longList As List(Of ClassSerialProtocol) = Packets(VoiceBytes(600 * 257))
        ' 600 * 257 bytes make 257 packets. The last one, index 256, gets sn 256 mod 256 = 0.
        Assert.Equal(257, longList.Count)
        Assert.Equal(CByte(0), longList(256).sn)
    End Sub

    <Fact>
    Public Sub Play_request_goes_out_framed_and_escaped_and_reads_back()
        Dim request As New ClassSerialProtocol With {.cmd = EnumCmd.下行播放请求, .content = New Byte() {}, .sn = 0}
        ' For an empty play request the five bytes between the flags are all zero, so nothing
        ' needs escaping.
        Assert.Equal(New Byte() {&H7E, 0, 0, 0, 0, 0, &H7E}, FrameAsSent(request))

        ' A data packet whose content holds both flag bytes: no 0x7E is left inside the frame.
        Dim packet As New ClassSerialProtocol With {.cmd = EnumCmd.下行播放数据, .content = New Byte() {&H7E, &H1, &H7D, &H2, &H7E}, .sn = 5}
        Dim wire As Byte() = FrameAsSent(packet)
        ' After escaping, the only 0x7E bytes left are the two flags.
        Assert.Equal(2, wire.Count(Function(x) x = &H7E))
        ' The content holds two 0x7E and one 0x7D; each gains one byte, which makes 3, and the two
        ' flags add 2 more.
        Assert.Equal(packet.ToBytes.Length + 3 + 2, wire.Length)

        ' The frame goes back through the receive chain, which cuts it at the flags and unescapes
        ' it.
        Dim frames As List(Of Byte()) = ReceiveFrames(wire)
        Assert.Single(frames)
        Assert.Equal(packet.ToBytes, frames(0))
        Dim back As New ClassSerialProtocol
        ' FromBytesNoHead parses a frame that has already lost its flags, and reports 正确 when it
        ' is whole.
        Assert.Equal(EnumErrorCode.正确, back.FromBytesNoHead(frames(0)))
        Assert.Equal(EnumCmd.下行播放数据, back.cmd)
        Assert.Equal(CByte(5), back.sn)
        Assert.Equal(packet.content, back.content)
    End Sub

    ''' <summary>
    ''' What the device's pulls get: the first packet from BeginPlay, each next one from
    ''' GetNextPlaySerialProtocol, and IsPlayEnd once the last one has gone.
    ''' </summary>
    <Fact>
    Public Sub Device_pull_gets_each_next_packet_until_the_end()
        For Each size As Integer In {200, 1500}
            Dim playVoice As New ClassPlayVoice
            playVoice.InitPlayVoice(VoiceBytes(size))
            ' This is a ceiling division by 600: 200 gives 1 packet and 1500 gives 3.
            Dim count As Integer = (size + 599) \ 600
            Assert.False(playVoice.IsPlayingNow)
            ' BeginPlay hands out packet 0 and switches IsPlayingNow on.
            Assert.Equal(CByte(0), playVoice.BeginPlay.sn)
            Assert.True(playVoice.IsPlayingNow)
            ' With 200 bytes there is only one packet, so the loop is skipped and IsPlayEnd is
            ' already true after BeginPlay.
            For sn As Integer = 1 To count - 1
                Assert.False(playVoice.IsPlayEnd)
                Assert.Equal(CByte(sn), playVoice.GetNextPlaySerialProtocol.sn)
            Next
            Assert.True(playVoice.IsPlayEnd)
        Next
    End Sub

    <Fact>
    Public Sub Cancel_drops_the_packets_and_end_allows_a_replay()
        Dim playVoice As New ClassPlayVoice
        Dim cancelled As Boolean = False
        AddHandler playVoice.UserCancelPlay, Sub(sender) cancelled = True
        playVoice.InitPlayVoice(VoiceBytes(1300))
        Assert.Equal(CByte(0), playVoice.BeginPlay.sn)
        ' A second BeginPlay while playing gives Nothing instead of restarting.
        Assert.Null(playVoice.BeginPlay)
        ' EndPlayVoice keeps the packets, so the next BeginPlay starts again from sn 0.
        playVoice.EndPlayVoice()
        Assert.Equal(CByte(0), playVoice.BeginPlay.sn)
        ' Cancelling raises UserCancelPlay and drops the packets, so a later BeginPlay has nothing
        ' left to give.
        playVoice.CancelPlayVoice()
        Assert.True(cancelled)
        Assert.False(playVoice.IsPlayingNow)
        Assert.Null(playVoice.BeginPlay)
    End Sub

    <Fact>
    Public Sub Received_frame_with_bad_check_or_short_is_refused()
        Dim packet As New ClassSerialProtocol With {.cmd = EnumCmd.上行播放应答, .content = New Byte() {EnumAcceptStatus.成功接收到下行数据}, .sn = 1}
        Dim raw As Byte() = packet.ToBytes
        Dim sp As New ClassSerialProtocol
        Assert.Equal(EnumErrorCode.正确, sp.FromBytesNoHead(raw))
        ' The answer's cmd is the downstream cmd it answers with &H80 added.
        Assert.Equal(CInt(EnumCmd.下行数据回应), sp.cmd - &H80)
        Assert.Equal(CByte(EnumAcceptStatus.成功接收到下行数据), sp.content(0))

        ' XOR with &H5A always changes the final byte, and that is enough to make the check fail.
        raw(raw.Length - 1) = raw(raw.Length - 1) Xor CByte(&H5A)
        Assert.Equal(EnumErrorCode.CRC校验错误, New ClassSerialProtocol().FromBytesNoHead(raw))
        ' Four bytes are too few for a whole packet.
        Assert.Equal(EnumErrorCode.长度不够, New ClassSerialProtocol().FromBytesNoHead(New Byte() {&H82, 0, 0, 0}))
    End Sub
#End Region

#Region "call record to WAV"
    <Fact>
    Public Sub Record_decodes_to_8kHz_wav()
        Dim frames As Integer = 25
        ' That makes 25 whole frames plus 4 bytes too few for another frame; the bound is the
        ' length minus 1.
        Dim record(frames * AmbeCodec.AmbeDecoder.FrameSize + 4 - 1) As Byte
        For i As Integer = 0 To record.Length - 1
            record(i) = CByte((i * 13 + 40) Mod 256)
        Next
        Dim wav As Byte() = BatchDecodeAMBE2Wav(record)

        Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(wav, 0, 4))
        Assert.Equal("WAVE", Text.Encoding.ASCII.GetString(wav, 8, 4))
        Dim converter As New ClassPCMWavConverter
        ' Unescape reads the WAV header into frequency, sample_bits and channels, and returns the
        ' PCM after it.
        Dim pcm As Byte() = converter.Unescape(wav)
        Assert.Equal(CUInt(8000), converter.frequency)
        Assert.Equal(CUShort(16), converter.sample_bits)
        Assert.Equal(CUShort(1), converter.channels)
        ' 20 ms of 16-bit samples per whole frame; the 4 trailing bytes make no frame.
        Assert.Equal(frames * 320, pcm.Length)
        ' The 44-byte header comes before 25 * 320 = 8000 PCM bytes, which makes 8044.
        Assert.Equal(44 + frames * 320, wav.Length)
        ' Decoded silence alone would not pass this check.
        Assert.Contains(pcm, Function(x) x <> 0)
    End Sub
#End Region

#Region "against the MainService stand-in (127.0.0.1)"
    <Fact>
    Public Sub Stub_login_right_and_wrong()
        ' Each test starts its own stub server and stops it in Finally.
        Dim server = StartStub()
        Try
            Dim msClient = Client(server)
            Dim jsonHelper As New ClassJSONHelper
            ' DengLu answers with a string that GetWSPacket parses. GResult carries the compressed
            ' JSON that JsonDeserializerUzip reads.
            Dim rst As WSPacket = GetWSPacket(msClient.DengLu("admin", "123456", False))
            Assert.Equal(EnumWsResult.成功, rst.ErrorCode)
            ' The empty ClassUserInfo array only tells the deserializer which type to build.
            Dim messages As ClassUserInfo() = jsonHelper.JsonDeserializerUzip(CStr(rst.GResult), New ClassUserInfo(-1) {})
            Assert.Equal("admin", messages(0).UserName)
            Assert.Equal(1, messages(0).CenterSN)

            Dim wrong As WSPacket = GetWSPacket(msClient.DengLu("admin", "654321", False))
            Assert.NotEqual(EnumWsResult.成功, wrong.ErrorCode)
            Assert.Null(GetWSPacket("[]"))   ' an empty reply reads as no packet
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub Stub_tree_of_a_users_groups_with_vehicles()
        Dim server = StartStub()
        Try
            Dim jsonHelper As New ClassJSONHelper
            Dim pack As WSPacket = GetWSPacket(Client(server).GetGroupInfoListTreeByCentersn(1, False))
            Assert.Equal(EnumWsResult.成功, pack.ErrorCode)
            Dim groupList As New List(Of ClassGroup)
            groupList = jsonHelper.JsonDeserializerUzip(Of List(Of ClassGroup))(pack.GResult, groupList)
            ' GetBindTree builds one root for the group list. Subgroups and vehicles hang under it
            ' as children, with the vehicle's terminal id in Name and its label in DisplayName.
            Dim root As ClassTreeBind = Assert.Single(GetBindTree(groupList))
            Assert.Equal("一车队", root.DisplayName)
            Assert.Equal({"夜班组", "粤A10001"}, root.children.Select(Function(c) c.DisplayName).ToArray())
            Assert.Equal("013800000001", root.children(1).Name)
            Assert.Equal("粤A10002", Assert.Single(root.children(0).children).DisplayName)
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub Stub_call_records_of_a_vehicle_in_a_time_range()
        Dim server = StartStub()
        Try
            Dim jsonHelper As New ClassJSONHelper
            ' ConvertDateToUtcMs turns both ends of a whole day into the milliseconds that the
            ' service query takes.
            Dim pack As WSPacket = GetWSPacket(Client(server).GetTaxiVoiceCallRecordByDateTid(1, ModulePacket.ConvertDateToUtcMs(#12/1/2026#), ModulePacket.ConvertDateToUtcMs(#12/1/2026 11:59:59 PM#), "013800000001"))
            Assert.Equal(EnumWsResult.成功, pack.ErrorCode)
            Dim list As New List(Of ClassTaxiVoiceCallRecord)
            list = jsonHelper.JsonDeserializerUzip(Of List(Of ClassTaxiVoiceCallRecord))(pack.GResult, list)
            Assert.Equal({1, 2}, list.Select(Function(r) r.sn).ToArray())
            Assert.Equal(#12/1/2026 9:30:00 AM#, list(1).callDate)
            Assert.Equal("粤A10001", list(0).ackVno)
            ' The record plays as MainWindow.PlaySelectedVOice decodes it.
            Assert.Equal(44 + 50 * 320, BatchDecodeAMBE2Wav(list(0).callData).Length)
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub Stub_voice_data_in_a_time_range()
        Dim server = StartStub()
        Try
            Dim jsonHelper As New ClassJSONHelper
            ' The range here covers one hour.
            Dim pack As WSPacket = GetWSPacket(Client(server).DownloadVoiceDataByUserChannelid(1, ModulePacket.ConvertDateToUtcMs(#12/1/2026 8:00:00 AM#), ModulePacket.ConvertDateToUtcMs(#12/1/2026 8:59:59 AM#), False))
            Assert.Equal(EnumWsResult.成功, pack.ErrorCode)
            Dim list As New List(Of WindowsControlLibrary.Voice.ClassTaxiVoice)
            list = jsonHelper.JsonDeserializerUzip(Of List(Of WindowsControlLibrary.Voice.ClassTaxiVoice))(pack.GResult, list)
            Assert.Equal({1, 2}, list.Select(Function(v) v.Id).ToArray())
            Assert.Equal({1500, 600}, list.Select(Function(v) v.Data.Length).ToArray())
            ' A downloaded voice is what the play buttons feed to ClassPlayVoice.
            Assert.Equal(3, Packets(list(0).Data).Count)
        Finally
            server.Stop()
        End Try
    End Sub
#End Region

End Class
