''' <summary>
''' Frames and parses a binary protocol exchanged with LED terminals over TITCP connections, and
''' prepares paged group and vehicle tables to send to them. Received bytes go through
''' BatchRecPacket to the packet assembler. Its complete-frame event is handled here: the frame is
''' unescaped and its header parsed. A heartbeat is answered directly on the same connection; LED
''' data, region requests and vehicle requests are passed to the owner as events. Every outgoing
''' frame is built by EscapeBasic and returned for the caller to send. InitGroupList and
''' InitVehicleList fill the page caches that GetGroupCache and GetVehicleCache return, replacing
''' their contents on each call.
''' </summary>
Public Class ClassGalteVexLedManager
    ''' <summary>
    ''' The single 0x7E byte is given to the assembler as both of its marker arguments, matching the
    ''' 0x7E that EscapeBasic writes at both ends of every frame.
    ''' </summary>
    Private pHead() As Byte = New Byte() {&H7E}
    Dim WithEvents batchEntirePacket As ClassBatchEntirePacket = New ClassBatchEntirePacket(pHead, pHead)

    ''' <summary>
    ''' Terminal-to-server commands use low values. Each server reply is the same value with bit
    ''' 0x80 set, e.g. 0x06 becomes 134 (0x86).
    ''' </summary>
    Enum EnumGalteVexLed As Byte
        LedDataSpToSvr = &H1
        LedDataSvrToSp = &H81
        HeartSpToSvr = &H2
        HeartSvrToSp = &H82
        RegionSpToSvr = &H5
        RegionSvrToSp = &H85
        vehicleSpToSvr = 6
        vehicleSvrToSp = 134
    End Enum
    ''' <summary>
    ''' Holds the connection from the most recent heartbeat. It is assigned only in the frame
    ''' handler.
    ''' </summary>
    Dim mainTcp As TITCP

    ''' <summary>
    ''' The assembler raises RecEntirePacket for each whole frame it collects; tcp arrives there as
    ''' the sender.
    ''' </summary>
    Sub BatchRecPacket(ByVal recData() As Byte, ByVal tcp As TITCP)
        batchEntirePacket.BatchEntirePacket(recData, tcp)
    End Sub

    Event RecVehicleReq(ByVal sender As Object, ByVal tid As String, ByVal receivedRecord As Byte, ByVal totalRecord As Byte)

    Event RecRegionReq(ByVal sender As Object, ByVal tid As String, ByVal receivedRecord As Byte, ByVal totalRecord As Byte)

    Event RecLedDataSpToSvr(ByVal sender As Object, ByVal content() As Byte, ByVal tid As String)

    ''' <summary>
    ''' The frame still contains its opening 0x7E. Offsets are 0 for the delimiter, 1 for the 2-byte
    ''' length, 3 for the 4-byte serial, 7 for the command, 8 for the 8-byte BCD terminal ID and 16
    ''' for the content.
    ''' </summary>
    Private Sub batchEntirePacket_RecEntirePacket(ByVal sender As Object, ByVal entirePakcet As System.Array) Handles batchEntirePacket.RecEntirePacket
        Try
            Dim tcp As TITCP = sender
            Dim pp() As Byte = entirePakcet
            ' Escaped pairs are turned back into single bytes: 7D 5D becomes 0x7D and 7D 5E
            ' becomes 0x7E. The length field therefore describes the unescaped frame.
            ModulePacket.UnEscap(pp, New Byte() {&H7D, &H5D}, &H7D, 0)
            entirePakcet = pp
            pp = entirePakcet
            ModulePacket.UnEscap(pp, New Byte() {&H7D, &H5E}, &H7E, 0)
            entirePakcet = pp
            Dim pt As Integer
            Dim length As Int16

            Dim serialNo As Integer
            Dim tid As String
            Dim content() As Byte

            pt = 0
            pt += 1
            length = GetShortFromByteArray(entirePakcet, pt)
            pt += 2
            serialNo = GetInt32FromByteArray(entirePakcet, pt)
            pt += 4

            Dim command As EnumGalteVexLed = entirePakcet(pt)
            pt += 1
            tid = GetBCDStr(entirePakcet, 8, pt)
            pt += 8
            ' The length counts both delimiters, the header and two CRC bytes, i.e. content plus
            ' 19. For example, length 20 gives ReDim content(0), which is one content byte.
            ReDim content(length - 1 - 2 - 4 - 4 - 1 - 8)
            System.Array.Copy(entirePakcet, pt, content, 0, content.Length)

            pt += content.Length
            ' This skips the two checksum bytes; nothing after the content is read.
            pt += 2

            Select Case command
                Case EnumGalteVexLed.HeartSpToSvr 'led发送到服务器
                    ' The reply is built with the terminal's own ID and the single content byte
                    ' 0x01, and it is sent on the connection the heartbeat came in on.
                    tcp.Send(EscapeBasic(EnumGalteVexLed.HeartSvrToSp, tid, New Byte() {&H1}))
                    mainTcp = tcp

                Case EnumGalteVexLed.LedDataSpToSvr
                    ' Unlike the request events, the sender here is this manager, not the
                    ' connection, so a handler has only tid to tell which terminal sent the data.
                    RaiseEvent RecLedDataSpToSvr(Me, content, tid)
                Case EnumGalteVexLed.RegionSpToSvr '客户端请求区域信息
                    Dim receivedRecord As Byte
                    Dim totalRecord As Byte
                    pt = 0
                    ' Request content is two bytes: how many pages the terminal has received, then
                    ' the total it expects. A frame with less content throws and ends up in the
                    ' log.
                    receivedRecord = content(pt)
                    pt += 1
                    totalRecord = content(pt)
                    RaiseEvent RecRegionReq(tcp, tid, receivedRecord, totalRecord)
                Case EnumGalteVexLed.vehicleSpToSvr '客户端请求车辆信息
                    Dim receivedRecord As Byte
                    Dim totalRecord As Byte
                    pt = 0
                    receivedRecord = content(pt)
                    pt += 1
                    totalRecord = content(pt)
                    RaiseEvent RecVehicleReq(tcp, tid, receivedRecord, totalRecord)
            End Select
        Catch ex As Exception
            ' All parse and dispatch errors are logged and swallowed, so one bad frame does not
            ' stop later ones from being handled.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "batchEntirePacket_RecEntirePacket")
        End Try
    End Sub
    ''' <summary>
    ''' Each entry is keyed by its 0-based page index, and its value is that page's payload.
    ''' </summary>
    Private groupCache As List(Of KeyValuePair(Of Byte, Byte())) = New List(Of KeyValuePair(Of Byte, Byte()))
    Sub InitGroupList(ByVal groupList As List(Of ClassGroup), ByVal writeFile As Boolean)
        groupCache.Clear()
        If groupList Is Nothing Then Exit Sub
        Dim groupListCount As Integer = groupList.Count
        ' The page count is the group count divided by 100, rounded up. For example, 250 groups
        ' make 3 pages holding 100, 100 and 50 groups.
        Dim totalPacket As Byte = IIf(groupList.Count Mod 100 = 0, groupList.Count \ 100, groupList.Count \ 100 + 1)
        If writeFile Then My.Application.Log.WriteEntry(String.Format("共计组数量为:{0},需要分成:{1}个包", groupList.Count, totalPacket))
        Dim pt As Integer
        For i As Integer = 0 To totalPacket - 1
            Dim num As Integer = IIf((i + 1) * 100 > groupListCount, groupListCount - i * 100, 100)
            Dim bGroupList(1) As Byte
            pt = 0
            ' Group pages carry a 1-based page number followed by the page total, while the cache
            ' key stays 0-based.
            bGroupList(pt) = i + 1
            pt += 1
            bGroupList(pt) = totalPacket
            pt += 1
            Dim items(num - 1) As ClassGroup
            ' This copies the slice of the list that belongs to this page.
            groupList.CopyTo(i * 100, items, 0, items.Length)
            Dim oldPart() As Byte
            ReDim oldPart(-1)
            Dim pt1 As Integer = oldPart.Length
            For Each item In items
                Dim newPart() As Byte = GetGroupBytes(item)
                pt1 = oldPart.Length
                ReDim Preserve oldPart(oldPart.Length + newPart.Length - 1)
                System.Array.Copy(newPart, 0, oldPart, pt1, newPart.Length)
            Next
            pt1 = bGroupList.Length
            ReDim Preserve bGroupList(oldPart.Length + bGroupList.Length - 1)

            System.Array.Copy(oldPart, 0, bGroupList, pt1, oldPart.Length)
            Dim kv As New KeyValuePair(Of Byte, Byte())(i, bGroupList)
            groupCache.Add(kv)
            If writeFile Then My.Application.Log.WriteEntry(String.Format("共计组数量为:{0},需要分成:{1}个包，在生成第:{2}个包", groupList.Count, totalPacket, i))
        Next
    End Sub
    ''' <summary>
    ''' The record is the 4-byte group ID, the 4-byte parent ID, one length byte, then the name
    ''' bytes, so 9 bytes plus the name length.
    ''' </summary>
    Private Function GetGroupBytes(ByVal gi As ClassGroup) As Byte()
        Dim bGroupName() As Byte = ConvertStringToArray(gi.GroupName)
        Dim tmp(8 + bGroupName.Length) As Byte
        Dim pt As Integer = 0
        Dim bt() As Byte
        bt = ConvertInt32ToArray(gi.groupID)
        Array.Copy(bt, 0, tmp, pt, bt.Length)
        pt += bt.Length
        ' A parent of -1 is sent as 0.
        Dim bgID As Integer = IIf(gi.belongto = -1, 0, gi.belongto)
        bt = ConvertInt32ToArray(bgID)
        Array.Copy(bt, 0, tmp, pt, bt.Length)
        pt += bt.Length
        ' This assignment to a Byte fails for a name longer than 255 bytes.
        tmp(pt) = bGroupName.Length
        pt += 1
        Array.Copy(bGroupName, 0, tmp, pt, bGroupName.Length)
        Return tmp
    End Function

    Function GetGroupCache() As List(Of KeyValuePair(Of Byte, Byte()))
        Return groupCache
    End Function

    Private vehicleCache As List(Of KeyValuePair(Of Byte, Byte())) = New List(Of KeyValuePair(Of Byte, Byte()))

    ''' <summary>
    ''' The list must not be Nothing. An empty list yields zero pages and an empty cache.
    ''' </summary>
    Sub InitVehicleList(ByVal vehicleList As List(Of ClassVehicleInfo))
        vehicleCache.Clear()
        Dim vehicleListCount As Integer = vehicleList.Count
        Dim totalPacket As Byte = IIf(vehicleList.Count Mod 100 = 0, vehicleList.Count \ 100, vehicleList.Count \ 100 + 1)
        For i As Integer = 0 To totalPacket - 1
            Dim num As Integer = IIf((i + 1) * 100 > vehicleListCount, vehicleListCount - i * 100, 100)
            ' The page is 3 header bytes plus 32 bytes per vehicle; a full page of 100 vehicles is
            ' 3203 bytes.
            Dim bGroupList(2 + num * 32) As Byte
            Dim pp As Integer = 0
            ' Vehicle pages use a 0-based page number, then the page total, then this page's
            ' record count.
            bGroupList(pp) = i
            pp += 1
            bGroupList(pp) = totalPacket
            pp += 1
            bGroupList(pp) = num
            pp += 1
            Dim items(num - 1) As ClassVehicleInfo
            vehicleList.CopyTo(i * 100, items, 0, items.Length)

            Dim oldPart() As Byte
            ReDim oldPart(-1)
            Dim pt1 As Integer = oldPart.Length
            For Each item In items
                Dim newPart() As Byte = GetVehicleBytes(item)
                pt1 = oldPart.Length
                ReDim Preserve oldPart(oldPart.Length + newPart.Length - 1)
                System.Array.Copy(newPart, 0, oldPart, pt1, newPart.Length)
            Next

            System.Array.Copy(oldPart, 0, bGroupList, pp, oldPart.Length)
            Dim kv As New KeyValuePair(Of Byte, Byte())(i, bGroupList)
            vehicleCache.Add(kv)
        Next
    End Sub
    ''' <summary>
    ''' Each record fills exactly 32 bytes: the BCD terminal ID, the 4-byte group ID, and the
    ''' vehicle number converted to width 20.
    ''' </summary>
    Private Function GetVehicleBytes(ByVal vi As ClassVehicleInfo) As Byte()
        Dim tmp(31) As Byte
        Dim pt As Integer = 0
        Dim bt() As Byte
        bt = GetBCDArrayBf(vi.TId, 16)
        System.Array.Copy(bt, 0, tmp, pt, bt.Length)
        pt += bt.Length

        bt = ConvertInt32ToArray(vi.GroupID)
        System.Array.Copy(bt, 0, tmp, pt, bt.Length)
        pt += bt.Length

        bt = ConvertStringToArrayAf(vi.VehicleNO, 20)
        System.Array.Copy(bt, 0, tmp, pt, bt.Length)

        Return tmp
    End Function
    Function GetVehicleCache() As List(Of KeyValuePair(Of Byte, Byte()))
        Return vehicleCache
    End Function

    ''' <summary>
    ''' Group and vehicle replies use a terminal ID of sixteen zeros.
    ''' </summary>
    Function SendGroupAckDataToSp(ByVal content() As Byte) As Byte()
        Return EscapeBasic(EnumGalteVexLed.RegionSvrToSp, "0000000000000000", content)
    End Function
    Function SendVehicleAckDataToSp(ByVal content() As Byte) As Byte()
        ''客户端请求车辆信息
        Return EscapeBasic(EnumGalteVexLed.vehicleSvrToSp, "0000000000000000", content)
    End Function

    Function SendLedDataToSp(ByVal content() As Byte, ByVal tid As String) As Byte()
        Return EscapeBasic(EnumGalteVexLed.LedDataSvrToSp, tid, content)
    End Function
    ''' <summary>
    ''' The unescaped frame body is 15 header bytes (length, serial, command, BCD ID) plus content,
    ''' then a 2-byte CRC.
    ''' </summary>
    Function EscapeBasic(ByVal cmd As EnumGalteVexLed, ByVal terminalID As String, ByVal content() As Byte) As Byte()
        Dim pt As Integer = 0
        Dim serialNo As Integer = GetSerialNo()
        Dim s2(14 + content.Length) As Byte
        ' For one content byte, s2 has 16 elements and the length is 20, which agrees with the
        ' content size the receiver computes.
        Dim length As Int16 = s2.Length + 1 + 1 + 2
        Dim bs() As Byte = ConvertShortToArray(length)
        System.Array.Copy(bs, 0, s2, pt, bs.Length)
        pt += bs.Length
        bs = ConvertInt32ToArray(serialNo)
        System.Array.Copy(bs, 0, s2, pt, bs.Length)
        pt += bs.Length
        s2(pt) = cmd
        pt += 1
        bs = GetBCDArrayBf(terminalID, 16)
        System.Array.Copy(bs, 0, s2, pt, bs.Length)
        pt += bs.Length
        System.Array.Copy(content, 0, s2, pt, content.Length)
        pt += content.Length
        ' The CRC covers the length field through the end of the content, before any escaping.
        Dim crc As UInt16 = authCRC16(s2)
        pt = s2.Length
        ReDim Preserve s2(s2.Length + 2 - 1)
        bs = ConvertShortToArray(crc)
        System.Array.Copy(bs, 0, s2, pt, bs.Length)
        ' 0x7D is escaped first so that the 7D bytes added by the second pass are not escaped
        ' again.
        Escap(s2, 0, &H7D, New Byte() {&H7D, &H5D})
        Escap(s2, 0, &H7E, New Byte() {&H7D, &H5E})
        ' The escaped body is wrapped in 0x7E at both ends.
        Dim buffer(s2.Length + 2 - 1) As Byte
        pt = 0
        buffer(pt) = &H7E
        pt += 1
        System.Array.Copy(s2, 0, buffer, pt, s2.Length)
        pt += s2.Length
        buffer(pt) = &H7E
        Return buffer
    End Function

    Private Sub batchEntirePacket_RecEntirePacketLog(ByVal sender As Object, ByVal entirePakcet As System.Array, ByVal isWriteLog As Boolean) Handles batchEntirePacket.RecEntirePacketLog

    End Sub
    Private serialNo As Integer = 0
    ''' <summary>
    ''' Serials run from 1 up to 0xFFFA. The next call resets the counter and returns 0, then
    ''' counting continues from 1.
    ''' </summary>
    Private Function GetSerialNo() As Integer
        Threading.Interlocked.Add(serialNo, 1)
        If serialNo > &HFFFA Then serialNo = 0
        Return serialNo
    End Function
End Class
