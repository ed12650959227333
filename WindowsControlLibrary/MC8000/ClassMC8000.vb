' Builds and parses framed messages for a device link that runs over two TCP connections, a data
' channel and a control channel. Every outgoing frame is a two-byte header, a two-byte total
' length, a body and a CRC-16 of the body, built by the private EscapDataChannel overload.
' Incoming bytes go to one reassembler per channel; data-channel packets are checked for length
' and CRC, then parsed by the class's own private event handler, which raises
' RecDataProtocolPacket. The first data received after each data-channel connect also triggers a
' fixed sequence of control-channel commands. A heartbeat carrying a control command starts
' whenever the control channel connects.
Imports System.Management

Namespace MC8000
''' <summary>
''' 创建日期：2014-11-05
''' </summary>
''' <remarks>
''' 创建日期：2014-11-05
''' </remarks>
Public Class ClassMC8000
    ''' <summary>
    ''' Used both as the start marker of every outgoing frame and as the header both reassemblers
    ''' look for, so changing it changes sending and receiving together.
    ''' </summary>
    Private dataHeader() As Byte = {&H7E, &H7E}  '帧头
    Private cnCRC_16 As UInt16 = &H8005 '按GPRAS标准是0x8005，按爱立信公式是0x1021
    ''' <summary>
    ''' Each channel has its own reassembler so partial packets from one connection never mix with
    ''' the other's.
    ''' </summary>
    Private WithEvents recDataChannelPacket As New ClassBatchEntirePacket(dataHeader, Nothing) '接收数据通道的数据包解析
    Private WithEvents recControlChannelPacket As New ClassBatchEntirePacket(dataHeader, Nothing) '接收控制通道的数据包解析

    Private secret As String = "SET_CONTROL_CHANNEL_SECRET" '用于控制通道的加密
    ''' <summary>
    ''' One shared MD5 instance serves every EscapControlChannel call.
    ''' </summary>
    Private md5Create As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create() '用于控制通道的加密
    Private WithEvents tcpClientToDataChannel As New ClassTcpClient '用于数据通道
    Private WithEvents tcpClientToControlChannel As New ClassTcpClient '用于控制通道
    ''' <summary>
    ''' Set True on each data-channel connect and cleared by the first data arrival, so the control
    ''' handshake runs once per data connection.
    ''' </summary>
    Private firstRecPacket As Boolean = True '是否是第一包，第一包时需发送开通道和开终端的指令
    ''' <summary>
    ''' Replaced with a new instance on every control-channel connect.
    ''' </summary>
    Private WithEvents controlHeart As ClassHeartManager '心跳指令

    ''' <summary>
    ''' The lookup table must be filled before Crc16 runs; field initializers run first, so
    ''' table_Crc already exists here.
    ''' </summary>
    Public Sub New()
        BuildTable16(Me.cnCRC_16)
    End Sub

    ''' <summary>
    ''' Connects the control channel before the data channel; if the first Connect throws, the data
    ''' channel is not attempted and the exception is only logged.
    ''' </summary>
    Public Sub ConnectToServer(ByVal dataIP As String, ByVal dataPort As Integer, ByVal controlIP As String, ByVal ControlPort As Integer)
        Try
            Me.tcpClientToControlChannel.Connect(controlIP, ControlPort, True)
            Me.tcpClientToDataChannel.Connect(dataIP, dataPort, True)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConnectToServer")
        End Try

    End Sub

    ''' <summary>
    ''' Wraps a body as header, total length, body and CRC, so the result is always six bytes longer
    ''' than the input, e.g. a 10-byte body gives a 16-byte frame. Returns Nothing on any exception.
    ''' </summary>
    Private Function EscapDataChannel(ByVal data() As Byte) As Byte()
        Try
            '帧头(2)＋数据总长(2)＋data＋CRC(2)
            Dim readyData(4 + data.Length + 2 - 1) As Byte
            Dim startIn As Integer = 0
            Array.Copy(Me.dataHeader, 0, readyData, startIn, Me.dataHeader.Length)
            startIn += Me.dataHeader.Length
            ' The length field holds the size of the whole frame, header and CRC included (16 in
            ' the example), which is what BatchRecDataChannelPacket compares against.
            Dim result As Byte() = ConvertShortToArray(readyData.Length)
            Array.Copy(result, 0, readyData, startIn, result.Length)
            startIn += result.Length
            Array.Copy(data, 0, readyData, startIn, data.Length)
            startIn += data.Length
            ' The CRC covers only the body, not the header or length bytes.
            result = ConvertShortToArray(Crc16(data))
            Array.Copy(result, 0, readyData, startIn, result.Length)
            Return readyData
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapData")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 数据通道封包
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <param name="uasid"></param>
    ''' <param name="data"></param>
    ''' <param name="ver"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EscapDataChannel(ByVal tid As Integer, ByVal uasid As UInt16, ByVal data() As Byte, Optional ByVal ver As UInt16 = 1) As Byte()
        ' Prepends a two-byte version and a four-byte tid, then wraps it, so a frame is the data
        ' length plus 12; the uasid argument is not written into the buffer.
        Try
            '版本(2)＋标识(4)＋data
            Dim readyData(6 + data.Length - 1) As Byte
            Dim beginIN As Integer = 0
            Dim result As Byte() = ConvertShortToArray(ver)
            Array.Copy(result, 0, readyData, beginIN, result.Length)
            beginIN += result.Length
            result = ConvertInt32ToArray(tid)
            Array.Copy(result, 0, readyData, beginIN, result.Length)
            beginIN += result.Length
            Array.Copy(data, 0, readyData, beginIN, data.Length)
            beginIN += data.Length
            Return Me.EscapDataChannel(readyData)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapDataChannel")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 构件发往服务器控制通道（建立连接）的数据
    ''' </summary>
    ''' <param name="oprCode"></param>
    ''' <param name="tid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EscapControlChannel(ByVal oprCode As EnumOprCode, ByVal ip As String, ByVal port As UInt16, ByVal tid As Integer, ByVal uasID As UInt16, ByVal controlType As UInt16, Optional ByVal ver As UInt16 = 999) As Byte()
        Try
            '自定义头(1)â码(1)â标识　IP地址(4)â端口(2)â结构名(modify day)â版本(2)â标识(4)âØ用ID(2)â业务区域(2)â密钥(32)â数字签名(32
            '1 2013 4 1 2 4 2 2 32 32 = 38 + 密钥长度
            Dim secretByte() As Byte = System.Text.Encoding.ASCII.GetBytes(Me.secret)
            ' The buffer holds the fields, a 16-byte gap and the secret; with a four-byte IP array
            ' the fields fill bytes 0 to 21, leaving 22 to 37 zero until the signature is written.
            Dim readyData(38 + secretByte.Length - 1) As Byte
            Dim beginIn As Integer = 0
            readyData(beginIn) = &H20
            beginIn += 1
            ' The enum value is written as one byte, so only values that fit in a byte can be
            ' sent.
            readyData(beginIn) = oprCode
            beginIn += 1
            Dim ipArr As Byte() = ConvertIPStrToArr(ip)
            Array.Copy(ipArr, 0, readyData, beginIn, ipArr.Length)
            beginIn += ipArr.Length
            ipArr = ConvertShortToArray(port)
            Array.Copy(ipArr, 0, readyData, beginIn, ipArr.Length)
            beginIn += ipArr.Length
            ' The current year goes in as four bytes, so the hashed content, and thus the
            ' signature, changes with the year.
            ipArr = ConvertInt32ToArray(DateAndTime.Now.Year)
            Array.Copy(ipArr, 0, readyData, beginIn, ipArr.Length)
            beginIn += ipArr.Length
            ipArr = ConvertShortToArray(ver)
            Array.Copy(ipArr, 0, readyData, beginIn, ipArr.Length)
            beginIn += ipArr.Length
            '标识
            ipArr = ConvertInt32ToArray(tid)
            Array.Copy(ipArr, 0, readyData, beginIn, ipArr.Length)
            beginIn += ipArr.Length
            '用户ID
            ipArr = ConvertShortToArray(uasID)
            Array.Copy(ipArr, 0, readyData, beginIn, ipArr.Length)
            beginIn += ipArr.Length
            '控制类型操作码(1)】表码(1)】标识(4)】用ID(2)】业务区域(2)
            ipArr = ConvertShortToArray(controlType)
            Array.Copy(ipArr, 0, readyData, beginIn, ipArr.Length)
            beginIn += ipArr.Length
            '密钥
            beginIn += 16
            ' Skips the 16-byte gap first so the secret lands after it, at the end of the buffer.
            Array.Copy(secretByte, 0, readyData, beginIn, secretByte.Length)
            '签名
            ipArr = Me.md5Create.ComputeHash(readyData)
            ' Dropping the secret keeps it out of the sent bytes; only its effect on the hash goes
            ' out.
            Array.Resize(readyData, readyData.Length - secretByte.Length)
            ' The 16-byte MD5 fills the last 16 bytes, i.e. the gap left earlier.
            Array.Copy(ipArr, 0, readyData, readyData.Length - 16, ipArr.Length)
            ' Uses the plain wrapper, so control frames carry no version or tid prefix.
            Return Me.EscapDataChannel(readyData)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapControlChannel")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 接收到数据时，将数据组包完成，去转义完成
    ''' </summary>
    ''' <param name="recData"></param>
    ''' <remarks></remarks>
    Public Sub BatchRecDataChannel(ByVal recData() As Byte, ByVal itcp As TITCP)
        Try
            ' Whole packets come back through the RecEntirePacket event, not as a return value.
            Me.recDataChannelPacket.BatchEntirePacketForMC8000(recData, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecDataChannel")
        End Try
    End Sub
    ''' <summary>
    ''' 接收到数据时，将数据组包完成，去转义完成
    ''' </summary>
    ''' <param name="recData"></param>
    ''' <remarks></remarks>
    Public Sub BatchRecControlChannel(ByVal recData() As Byte, ByVal itcp As TITCP)
        Try
            Me.recControlChannelPacket.BatchEntirePacketForMC8000(recData, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecControlChannel")
        End Try
    End Sub

    ''' <summary>
    ''' Table-driven CRC-16, most significant bit first, starting at 0 with no final XOR; each byte
    ''' takes the top byte of the running value XOR the input byte as the table index.
    ''' </summary>
    Private Function Crc16(ByVal data() As Byte) As UInt16
        Dim value As UInt16 = 0
        Dim dataIn As Integer = 0

        For i As Integer = 0 To data.Length - 1
            ' The index stays in 0 to 255 because value >> 8 of a UInt16 is at most 255, and the
            ' UInt16 left shift drops the bits that move out.
            value = (value << 8) Xor table_Crc((value >> 8) Xor data(dataIn))
            dataIn += 1
        Next
        Return value
    End Function
    ''' <summary>
    ''' Filled by BuildTable16; every entry fits in 16 bits even though the element type is wider.
    ''' </summary>
    Private table_Crc(255) As UInt64
    Private Sub BuildTable16(ByVal aPoly As System.UInt16)
        Try
            Dim index As UInt16
            Dim bitIdx As UInt16
            Dim data As UInt16
            Dim crcAccum As UInt16

            For index = 0 To 255
                ' Each table entry is the CRC of one byte placed in the high half of a 16-bit
                ' word, shifted through eight times.
                data = index << 8
                crcAccum = 0
                For bitIdx = 0 To 7
                    ' When the top bit of data XOR accumulator is set, the polynomial is applied
                    ' after the shift; the shift on UInt16 drops the bit that leaves.
                    If (((data Xor crcAccum) And &H8000) <> 0) Then
                        crcAccum = (crcAccum << 1) Xor aPoly
                    Else
                        crcAccum = crcAccum << 1
                    End If
                    data <<= 1
                Next
                table_Crc(index) = crcAccum
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BuildTable16")
        End Try
    End Sub
    Private Sub recDataChannelPacket_RecEntirePacket(ByVal sender As Object, ByVal entirePakcet As System.Array) Handles recDataChannelPacket.RecEntirePacket
        Me.BatchRecDataChannelPacket(sender, entirePakcet)
    End Sub
    ''' <summary>
    ''' Checks a reassembled data-channel frame and passes only its body on; a frame with a wrong
    ''' length or CRC is dropped without logging.
    ''' </summary>
    Public Sub BatchRecDataChannelPacket(ByVal sender As Object, ByVal entirePakcet() As Byte)
        Try
            '帧头(2)High+Low，数据包总长(2)High+Low，data，CRC(2)High+Low
            Dim start As Integer = 0
            start += 2
            ' Reads the two bytes after the header as the total frame length.
            Dim dataAllLen As UInt16 = GetShortFromByteArray(entirePakcet, start)
            start += 2
            ' The length field counts the whole frame, e.g. 16 for a 10-byte body, so it must
            ' equal the received array length.
            If entirePakcet.Length <> dataAllLen Then
                '包长度与总长度不符合
                Return
            End If
            ' The body is everything between the length field and the final two CRC bytes: 16
            ' minus 4 minus 2 gives 10 in the example.
            Dim dataReady(entirePakcet.Length - start - 2 - 1) As Byte
            Array.Copy(entirePakcet, start, dataReady, 0, dataReady.Length)
            start += dataReady.Length
            Dim crc As UInt16 = GetShortFromByteArray(entirePakcet, start)
            If crc <> Crc16(dataReady) Then
                '检验失败了
                Return
            End If
            ' Raised to the private handler ClassMC8000_RecEntireDataPacket further down.
            RaiseEvent RecEntireDataPacket(sender, dataReady)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "recDataChannelPacket_RecEntirePacket")
        End Try

    End Sub

    ''' <summary>
    ''' Private, so only this class handles it; it separates frame checking from body parsing.
    ''' </summary>
    Private Event RecEntireDataPacket(ByVal sender As Object, ByVal data() As Byte)
    ''' <summary>
    ''' Raised with the full body as sender, the extracted block, the command byte, the tid and the
    ''' data-channel client.
    ''' </summary>
    Public Event RecDataProtocolPacket(ByVal sender As Object, ByVal data() As Byte, ByVal cmd As EnumTerminalCommand, ByVal tid As Integer, ByVal itcp As TITCP)

    Private Sub recControlChannelPacket_RecEntirePacket(ByVal sender As Object, ByVal entirePakcet As System.Array) Handles recControlChannelPacket.RecEntirePacket
        Try
            '帧头(2)High+Low，数据包总长(2)High+Low，
            '通道状态(1)，结果(1)，错误码(2)，数据长(2)，开始位(1)，控制头(1)，命令长度(2)，data，CRC(2)High+Low

            Dim start As Integer = 0
            start += 4
            ' Control frames skip the header and length without a length check; the CRC is checked
            ' over the bytes between length and CRC.
            Dim dataReady(entirePakcet.Length - start - 2 - 1) As Byte
            Array.Copy(entirePakcet, start, dataReady, 0, dataReady.Length)
            start += dataReady.Length
            Dim crc As UInt16 = GetShortFromByteArray(entirePakcet, start)
            If crc <> Crc16(dataReady) Then
                '检验失败了
                Return
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "recControlChannelPacket_RecEntirePacket")
        End Try
    End Sub
    Private Sub tcpClientToControlChannel_ConnectedState(ByVal sender As Object, ByVal connectState As TcpClientConnState) Handles tcpClientToControlChannel.ConnectedState
        Try
            Select Case connectState.SocketConnState
                Case EnumConnectState.已连接
                    ' The heartbeat command is built once here, so it carries this connection's
                    ' remote IP and port and the year at connect time.
                    Me.controlHeart = New ClassHeartManager(connectState.Itcp, Me.GetSendControlCmd(EnumOprCode.heart, connectState.Itcp), 12000, False)
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "tcpClientToControlChannel_ConnectedState")
        End Try

    End Sub
    ''' <summary>
    ''' Fills the control frame from the connection's remote endpoint, with tid, user ID and control
    ''' type all 0 and version 999; returns Nothing if building fails.
    ''' </summary>
    Public Function GetSendControlCmd(ByVal oprCode As EnumOprCode, ByVal itcp As TITCP) As Byte()
        Try
            With itcp
                Return Me.EscapControlChannel(oprCode, .RemoteIp, .RemotePort, 0, 0, 0, 999)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendOpenChannelAndTerminal")
        End Try
        Return Nothing
    End Function
    Private Sub tcpClientToControlChannel_DataArrival(ByVal sender As Object, ByVal ar As TcpClientConnState, ByVal data() As Byte) Handles tcpClientToControlChannel.DataArrival
        Me.BatchRecControlChannel(data, ar.Itcp)
    End Sub
    ''' <summary>
    ''' A data-channel connect only re-arms the first-packet handshake; disconnects change nothing,
    ''' so the flag stays False until the next connect.
    ''' </summary>
    Private Sub tcpClientToDataChannel_ConnectedState(ByVal sender As Object, ByVal connectState As TcpClientConnState) Handles tcpClientToDataChannel.ConnectedState
        Try
            With connectState
                Select Case .SocketConnState
                    Case EnumConnectState.已连接
                        '第一次有数据的时候，才向控制通道发送信令
                        Me.firstRecPacket = True
                    Case EnumConnectState.已断开
                End Select
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "tcpClientToDataChannel_ConnectedState")
        End Try

    End Sub
    Public Sub DisConnectDataChannel()
        Try
            With Me.tcpClientToDataChannel
                .CloseConnect(True)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DisConnectDataChannel")
        End Try
    End Sub
    Public Sub DisConnectControlChannel()
        Try
            With Me.tcpClientToControlChannel
                .CloseConnect(True)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DisConnectControlChannel")
        End Try
    End Sub
    ''' <summary>
    ''' On the first arrival after a connect, the raw received bytes go to the control channel
    ''' unchanged, then the connectChannel and openAllTerminal commands follow in that order.
    ''' </summary>
    Private Sub tcpClientToDataChannel_DataArrival(ByVal sender As Object, ByVal ar As TcpClientConnState, ByVal data() As Byte) Handles tcpClientToDataChannel.DataArrival
        If Me.firstRecPacket = True Then
            '第一次有数据的时候，才向控制通道发送信令
            '发送用户标识和用户名
            Me.SendToControlChannel(data)
            ' Cleared before the commands are sent, so later arrivals skip the handshake even if a
            ' send fails.
            Me.firstRecPacket = False
            Me.SendToControlChannel(Me.GetSendControlCmd(EnumOprCode.connectChannel, ar.Itcp))
            Me.SendToControlChannel(Me.GetSendControlCmd(EnumOprCode.openAllTerminal, ar.Itcp))
        Else
        End If

        ' Every arrival, the first included, is also fed to the data-channel reassembler.
        Me.BatchRecDataChannel(data, ar.Itcp)
    End Sub
    Public Sub SendToDataChannel(ByVal data() As Byte)
        Try
            With Me.tcpClientToDataChannel
                ' Data is silently dropped when the channel is not connected; only sent data is
                ' logged as hex.
                If .IsConnected Then
                    .Send(data)

                    My.Application.Log.WriteEntry("SendToDataChannel:" + BitConverter.ToString(data))
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendToDataChannel")
        End Try
    End Sub
    ''' <summary>
    ''' 发往向控制通道
    ''' </summary>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Public Sub SendToControlChannel(ByVal data() As Byte)
        Try
            ' Guards against the Nothing that the builder methods return on failure.
            If data Is Nothing Then
                Return
            End If
            With Me.tcpClientToControlChannel
                If .IsConnected Then
                    .Send(data)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendToControlChannel")
        End Try
    End Sub

    ''' <summary>
    ''' Builds an inner message: four fixed bytes, a two-byte length, a header checksum, the data
    ''' and a final checksum, then frames it with version 1 and the tid and sends it. For 3 data
    ''' bytes the body is 11 bytes and the sent frame 23.
    ''' </summary>
    Public Sub EscapeForDataChannelSend(ByVal data() As Byte, ByVal tid As Integer, ByVal uasID As UInt16)
        Try
            Dim bytesForSend(6) As Byte
            Dim startIn As Integer = 0
            '0平台码(1)â码(1)â码(1)â码(1)â⒆Ö度(2)▌(1)


            bytesForSend(startIn) = &H4A
            startIn += 1
            bytesForSend(startIn) = &H5A
            startIn += 1
            bytesForSend(startIn) = &HA1
            startIn += 1
            bytesForSend(startIn) = &H0
            startIn += 1
            ' A data length above 65535 does not fit the UInt16 and throws; the exception is
            ' logged and nothing is sent.
            Dim lenReady As UInt16 = data.Length
            ' BitConverter uses machine byte order, unlike the frame's own length field, which
            ' goes through ConvertShortToArray.
            Dim lenData As Byte() = BitConverter.GetBytes(lenReady)
            Array.Copy(lenData, 0, bytesForSend, startIn, lenData.Length)
            startIn += lenData.Length
            '校验码:从0平台码开始到校验码止，前面的字节相加和c相加
            bytesForSend(startIn) = GetAddCrc(bytesForSend, True, 0, bytesForSend.Length - 1)
            startIn += 1
            '➥内容
            Array.Resize(bytesForSend, bytesForSend.Length + data.Length)
            Array.Copy(data, 0, bytesForSend, startIn, data.Length)
            startIn += data.Length
            '校验码:从▌内容开始到校验码止，前面的字节相加和c相加
            Array.Resize(bytesForSend, bytesForSend.Length + 1)
            ' Called with 0 and Length-1 as well, so the range starts at the header, not at the
            ' data, and the final slot is still zero when called.
            bytesForSend(startIn) = GetAddCrc(bytesForSend, True, 0, bytesForSend.Length - 1)
            Dim sendData() As Byte = Me.EscapDataChannel(tid, uasID, bytesForSend, 1)
            Me.SendToDataChannel(sendData)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapeForSend")
        End Try
    End Sub
    ''' <summary>
    ''' Parses a checked data-channel body: two leading bytes are skipped, a four-byte tid follows,
    ''' and only bodies with FF D9 at offsets 6 and 7 are handled; others are ignored.
    ''' </summary>
    Private Sub ClassMC8000_RecEntireDataPacket(ByVal sender As Object, ByVal data() As Byte) Handles Me.RecEntireDataPacket
        Try
            Dim offset As Integer = 0
            '包序列(2)tid(4)â开始ç(1)ç(1)置(2)
            offset += 2
            Dim tid As Integer = ModulePacket.GetInt32FromByteArray(data, offset)
            offset += 4
            Dim offset1 As Integer = offset
            If (data(offset) = &HFF And data(offset + 1) = &HD9) Then
                offset += 2
                'id1(1) = 主存储a(1) = 副存储a(1)
                offset += 2
                ' In a matching body the command is byte 10, the data length is at 12 and 13, and
                ' the data starts at 15.
                Dim cmd As EnumTerminalCommand = data(offset)
                offset += 1
                offset += 1
                ' Read as a signed Int16; a value with the top bit set cannot be stored in the
                ' UInt16, so it throws and is only logged.
                Dim len As UInt16 = BitConverter.ToInt16(data, offset)
                offset += 2
                Dim recIndex(7) As Byte
                Array.Copy(data, offset1 + 2, recIndex, 0, recIndex.Length)
                offset += 1
                '=数据
                Dim dataOut(len - 1) As Byte
                Array.Copy(data, offset, dataOut, 0, dataOut.Length)
                offset += dataOut.Length
                Array.Resize(recIndex, data.Length - 2 - offset1)
                Array.Copy(data, offset1 + 2, recIndex, 0, recIndex.Length)
                offset += 1
                ' The whole body is passed as sender and the current data-channel client as the
                ' connection.
                RaiseEvent RecDataProtocolPacket(data, dataOut, cmd, tid, Me.tcpClientToDataChannel.Client)
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMC8000_RecEntireData" & "Packet")
        End Try
    End Sub
End Class
End Namespace
