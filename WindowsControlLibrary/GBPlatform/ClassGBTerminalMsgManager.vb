' Turns framed bytes from vehicle terminals into typed events, and platform commands into framed,
' escaped packets. On the way in, BatchRecData feeds gbPacketManager. Its RecEntireData handler
' checks the XOR checksum, parses the header into a ClassGBMsgContent and raises the private
' RecEntirePacket. That event's handler switches on the message ID, raises public events and, for
' replies, clears the answered command and sends the next cached one. On the way out, Cmd methods
' build a body and BatchSendMsg cuts it into blockSize chunks. Each chunk gets a crcList serial, a
' header, a checksum, escaping and delimiters, then is sent, handed to crcList or held in
' sendCacheManager.
Imports WindowsControlLibrary.GBPlatform
Namespace GBPlatform
Public Class ClassGBTerminalMsgManager
    ''' <summary>
    ''' Pairs of frame delimiter and escape byte. Only the terminal pair is copied into headFlag and
    ''' replaceFlag below, so every packet built in this class is wrapped in &amp;H7E and escaped
    ''' with &amp;H7D.
    ''' </summary>
    Private Enum EnumNormalHeadFlag As Int32
        ClientHeadFlag = &H23
        ClientReplaceFlag = &H22
        PlatFormHeadFlag = &H24
        PlatFormReplaceFlag = &H7C
        TerminalHeadFlag = &H7E
        TerminalReplaceFlag = &H7D
    End Enum
    ''' <summary>
    ''' The one cache of outgoing commands that wait for a terminal reply, keyed by SIM card and
    ''' serial number. BatchSendSubMsg and BatchSendSubMsgMc add to it, and the two
    ''' BatchCacheCommand overloads remove and resend from it. Assigning a new instance makes this
    ''' class stop seeing whatever the old one still held.
    ''' </summary>
    Public Property sendCacheManager() As ClassGBsendCacheManager
        Get
            Return sendCacheManagerValue
        End Get
        Set(ByVal value As ClassGBsendCacheManager)
            sendCacheManagerValue = value
        End Set
    End Property
    ''' <summary>
    ''' Both accessors only relay the cache manager's own count and command list, so they show what
    ''' is still waiting for an acknowledgement at the moment of the call.
    ''' </summary>
    Public Function getSendCacheCount() As String
        Return sendCacheManager.GetCount
    End Function
    Public Function GetSendCacheDetails() As String
        Return sendCacheManager.GetCmdsList
    End Function
#Region "局部变量"
    ''' <summary>
    ''' Created with the object, so the cache exists before the first send or the first incoming
    ''' reply needs it.
    ''' </summary>
    Private sendCacheManagerValue As New ClassGBsendCacheManager("cmdmem")
    ''' <summary>
    ''' Filled by CmdQuestionDownload before a question is sent, and searched by
    ''' GetQuestionAnswerInQDL. Only answers are taken out of it, by CmdGetQuestionAnswer; the
    ''' question objects stay in the list.
    ''' </summary>
    Private questionDownloadList As New List(Of ClassQuestionDownload)
    ''' <summary>
    ''' Used only in the 车辆控制应答 branch of the dispatcher, where the serial number that the terminal
    ''' answers is removed from it.
    ''' </summary>
    Private vehicleControlManager As New ClassVehicleControlManager
    ''' <summary>
    ''' Delimiter and escape byte passed to GetEscapeBasicPacket for every outgoing frame. Changing
    ''' either changes the wire format of all sends from this class.
    ''' </summary>
    Private headFlag As Byte = CByte(EnumNormalHeadFlag.TerminalHeadFlag)
    Private replaceFlag As Byte = CByte(EnumNormalHeadFlag.TerminalReplaceFlag)
    ''' <summary>
    ''' Set once by the constructor. It gates the hex dumps of sent packets and the 信息播报确认 trace,
    ''' and it is passed on to GetTerminalRegister.
    ''' </summary>
    Private isWriteLog As Boolean = False
    ''' <summary>
    ''' The delegates below type the public events. The events raised from the dispatcher get the
    ''' original received bytes as their first argument, not this object, because RecEntirePacket is
    ''' raised with oriData as sender.
    ''' </summary>
    Public Delegate Sub recTerminalRegMsgEventHandler(ByVal sender As Object, ByVal cr As ClassGBTerminalRegister, ByVal mc As ClassGBMsgContent)
    Public Delegate Sub recTerminalUpdateResultEventHandler(ByVal sender As Object, ByVal updateModule As EnumUpdateModule, ByVal updateResult As EnumACKResult)
    Public Delegate Sub recTerminalJianQuanEventHandler(ByVal sender As Object, ByVal pass As String, ByVal mc As ClassGBMsgContent)
    ''' <summary>
    ''' body is the position record that was parsed, cut out of the message body. oriData is the
    ''' whole frame as received, so handlers can store or forward the raw packet.
    ''' </summary>
    Public Delegate Sub recTerminalBasicPositionInfoEventHandler(ByVal e As Object, ByVal GBBasicPositionInfo As ClassGBBasicPositionInfo, ByVal mc As ClassGBMsgContent, ByVal isNeedAck As EnumGBIsNeedAck, ByVal isBatchUpload As Boolean, ByVal body As Byte(), ByVal oriData As Byte())
    Public Delegate Sub recTerminalExtPositionInfoEventHandler(ByVal e As Object, ByVal GBExtPositionInfo As ClassGBExtPositionInfo, ByVal mc As ClassGBMsgContent, ByVal isNeedAck As EnumGBIsNeedAck, ByVal isBatchUpload As Boolean, ByVal body As Byte())
    Public Delegate Sub recTerminalHeartEventHandler(ByVal e As Object, ByVal mc As ClassGBMsgContent)
    Public Delegate Sub recTerminalQueryParaAckEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal result As String)
    Public Delegate Sub recTerminalNormalAckEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal normalAck As ClassGBNormalAck)
    Public Delegate Sub recVoiceAdvAckEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal resultAck As EnumACKResult, ByVal ackIndex As Byte, ByVal msgType As EnumAdvType)
    Public Delegate Sub recVoiceUploadEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal subCmd As EnumVoiceSubCmd, ByVal result As String)
    Public Delegate Sub recTerminalMultiMediaMsgUploadEventHandler(ByVal o As Object, ByVal msgContent As String, ByVal mc As ClassGBMsgContent)
    Public Delegate Sub recTerminalMultiMediaEntirePacketEventHandler(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData)
    Public Delegate Sub recTerminalPhotoPacketEventHandler(ByVal o As Object, ByVal mmd As ClassGBMultiMediaBasic, ByVal mc As ClassGBMsgContent, ByVal gpsData As ClassGBBasicPositionInfo, ByVal p4 As ClassGBMultiMediaData)
    Public Delegate Sub recDriverInfoEventHandler(ByVal o As Object, ByVal driverWorkState As EnumDriverWorkState, ByVal icCardReadStatus As EnumDriverCardReadStatus, ByVal driverInfo As ClassDriver, ByVal mc As ClassGBMsgContent)
    Public Delegate Sub recTaxiRunningInfoUploadEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal data() As Byte, ByVal tri As ClassTaxiRunningInfo)
    Public Delegate Sub recDataTransmitUploadEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal type As EnumDataTransType, ByVal data() As Byte)
    Public Delegate Sub recTxtMsgUploadEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal type As GBTextMsgFlag, ByVal recTxt As String)
    ''' <summary>
    ''' Handlers run synchronously inside ClassGBTerminalMsgManager_RecEntirePacket. If one throws,
    ''' the dispatcher's Catch logs it and skips the rest of that message's branch, for example the
    ''' BatchCacheCommand call that follows recTerminalNormalAck.
    ''' </summary>
    Public Event recTerminalRegMsg As recTerminalRegMsgEventHandler
    Public Event recTerminalJianQuan As recTerminalJianQuanEventHandler
    Public Event recTerminalUpdateResult As recTerminalUpdateResultEventHandler
    Public Event recTerminalBasicPositionInfo As recTerminalBasicPositionInfoEventHandler
    Public Event recTerminalExtPositionInfo As recTerminalExtPositionInfoEventHandler
    Public Event recTerminalHeart As recTerminalHeartEventHandler
    Public Event recTerminalQueryParaAck As recTerminalQueryParaAckEventHandler
    Public Event recTerminalNormalAck As recTerminalNormalAckEventHandler
    Public Event recVoiceAdvAck As recVoiceAdvAckEventHandler
    Public Event recTerminalMultiMediaMsgUpload As recTerminalMultiMediaMsgUploadEventHandler
    Public Event recTerminalMultiMediaEntirePacket As recTerminalMultiMediaEntirePacketEventHandler
    Public Event recTerminalPhotoPacket As recTerminalPhotoPacketEventHandler
    Public Event recDriverInfo As recDriverInfoEventHandler
    Public Event recTaxiRunningInfoUpload As recTaxiRunningInfoUploadEventHandler
    Public Event recDataTransmitUpload As recDataTransmitUploadEventHandler
    Public Event recTxtMsgUpload As recTxtMsgUploadEventHandler
    Public Event recVoiceUpload As recVoiceUploadEventHandler
    ''' <summary>
    ''' Only the logging switch comes from the caller. All managers and caches are created by their
    ''' field initializers, so the object is ready to receive and send as soon as it is built.
    ''' </summary>
    Public Sub New(ByVal isLog As Boolean)
        isWriteLog = isLog
    End Sub
    ''' <summary>
    ''' Private hop between frame parsing and message dispatch. The class handles it itself through
    ''' Handles Me.RecEntirePacket, with the original frame bytes as sender.
    ''' </summary>
    Private Delegate Sub RecEntirePacketEventHandler(ByVal sender As Object, ByVal mc As ClassGBMsgContent)
    Private Event RecEntirePacket As RecEntirePacketEventHandler
    ''' <summary>
    ''' Raised only when the checksum of a received frame does not match. It carries this object as
    ''' sender, the parsed frame, the connection and the original bytes.
    ''' </summary>
    Public Delegate Sub RecErrorPacketEventHandler(ByVal sender As Object, ByVal recBytes() As Byte, ByVal itcp As TITCP, ByVal oriData As Byte())
    Public Event RecErrorPacket As RecErrorPacketEventHandler
    ''' <summary>
    ''' Collects incoming bytes and raises RecEntireData for each complete frame. The handler reads
    ''' the message ID at offset 0 and the checksum from the last byte, so frames reach it without
    ''' their delimiter bytes.
    ''' </summary>
    Private WithEvents gbPacketManager As New ClassGBTerminalPacketManager
    ''' <summary>
    ''' Shared source of outgoing serial numbers (GetSerialNo) and store of packets awaiting a reply
    ''' (Add). Entries are taken out by serial number in BatchCacheCommand and
    ''' BatchPositionQueryAck. The parameter manager also receives this instance.
    ''' </summary>
    Private crcList As New ClassCrcSendByte(10000)
    Public Function GetCrcListCount() As Integer
        Return crcList.GetCrcListCount()
    End Function
    ''' <summary>
    ''' Reassembles multimedia uploads. Its four events are handled at the end of this class, where
    ''' replies and the public multimedia events come from.
    ''' </summary>
    Private WithEvents multiMediaManager As New ClassMultiMediaManager
    ''' <summary>
    ''' Largest body per sub-packet. A body of 2500 bytes goes out as three packets of 1000, 1000
    ''' and 500 bytes. A body of exactly 1000 bytes stays a single packet without the split flag.
    ''' </summary>
    Private blockSize As UInt16 = 1000
#End Region
#Region "包处理函数"
    ''' <summary>
    ''' Entry point for raw bytes from a connection. Everything else on the receive side happens in
    ''' the event chain this call starts.
    ''' </summary>
    Public Sub BatchRecData(ByVal recBytes() As Byte, ByVal itcp As TITCP, ByVal other As Object, ByVal trackManager As ClassTrackTidManager)
        gbPacketManager.BatchRecDataPara(recBytes, itcp, other, trackManager)
    End Sub
    ''' <summary>
    ''' Checks the checksum, decodes the fixed header and optional split fields into a
    ''' ClassGBMsgContent, cuts out the body, then dispatches and tracks. A bad checksum raises
    ''' RecErrorPacket instead, and parsing stops there.
    ''' </summary>
    Private Sub gbPacketManager_RecEntireData(ByVal sender As Object, ByVal recBytes() As Byte, ByVal itcp As TITCP, ByVal trackManager As ClassTrackTidManager, ByVal oriData() As Byte) Handles gbPacketManager.RecEntireData
        Try
            ' Checksum rule: XOR of every byte except the last must equal the last byte. For 01 02
            ' 03 00 the loop gives 01 Xor 02 Xor 03 = 00, which matches. The loop stops at Length
            ' - 2 so the checksum byte is not folded in.
            Dim crc As Byte = recBytes(0)
            Dim b As Integer
            For b = 1 To recBytes.Length - 1 - 1
                crc = crc Xor recBytes(b)
            Next
            If crc = recBytes(recBytes.Length - 1) Then
                Dim pos As Integer = 0
                ' Header layout read big-endian by GetWordFromByte: message ID at 0, properties at
                ' 2, six BCD bytes of SIM card at 4, serial number at 10. That is 12 bytes in
                ' total before any split fields.
                Dim msgid As UInt16 = ModulePacket.GetWordFromByte(recBytes, pos)
                pos += 2
                Dim properties As UInt16 = ModulePacket.GetWordFromByte(recBytes, pos)
                pos += 2
                Dim simCardStr(0 To 6 - 1) As Byte
                Array.Copy(recBytes, pos, simCardStr, 0, simCardStr.Length)
                Dim simCard As String = ModulePacket.GetBCDStr(simCardStr)
                pos += 6
                Dim serialNo As UInt32 = ModulePacket.GetWordFromByte(recBytes, pos)
                pos += 2

                ' Property bits: bit 13 is the split flag, bits 10 to 12 the encryption field,
                ' bits 0 to 9 the body length (0 to 1023). For 0x201C: split = 1, encryption =
                ' (0x201C >> 10) And 7 = 0, length = 0x01C = 28.
                Dim isPacketSplitValue As IsPacketSplit = (properties >> 13) And &H1
                Dim isEncryptValue As IsEncrypt = (properties >> 10) And &H7
                Dim msgLenValue As UInt16 = properties And &H3FF

                ''处理包头内容
                Dim mc As New ClassGBMsgContent
                With mc
                    .TITCP = itcp
                    .EnCrypt = isEncryptValue
                    .IsSplit = isPacketSplitValue
                    .MsgID = msgid
                    .MsgLen = msgLenValue
                    .SerialNo = serialNo
                    .SimCard = simCard
                End With

                ' A split frame carries two more words after the serial: the total number of
                ' sub-packets, then this packet's index. The body then starts at offset 16 instead
                ' of 12.
                If isPacketSplitValue = IsPacketSplit.长消息需分包 Then
                    Dim packetTotal As UInt16 = ModulePacket.GetWordFromByte(recBytes, pos)
                    pos += 2
                    Dim packetSerialNo As UInt16 = ModulePacket.GetWordFromByte(recBytes, pos)
                    pos += 2
                    With mc
                        .SubPacketSerialNo = packetSerialNo
                        .SubPacketTotal = packetTotal
                    End With
                End If

                ' The body is everything between pos and the checksum byte. The test demands at
                ' least two body bytes; with zero or one, Msgbody is not assigned here and keeps
                ' whatever ClassGBMsgContent starts with.
                If recBytes.Length > pos + 2 Then
                    Dim msgBody(0 To recBytes.Length - pos - 1 - 1) As Byte
                    Array.Copy(recBytes, pos, msgBody, 0, msgBody.Length)
                    mc.Msgbody = msgBody
                End If
                ' Dispatch runs first and catches its own exceptions, so BatchTrack still receives
                ' the frame even when a handler fails.
                RaiseEvent RecEntirePacket(oriData, mc)
                trackManager.BatchTrack(mc.SimCard, oriData)
            Else
                RaiseEvent RecErrorPacket(Me, recBytes, itcp, oriData)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "gbPacketManager_RecEntireData" & BitConverter.ToString(sender) & " " & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Fills a ClassGBBasicPositionInfo with fixed status values, the given coordinates truncated
    ''' to integers, and the current time as BCD.
    ''' </summary>
    Public Function GeneratePos(ByVal simCard As String, ByVal lng As Double, ByVal lat As Double) As Array
        Try
            Dim gspManager As New ClassGBBasicPositionInfo
            Dim angle As Double
            With gspManager
                Randomize(angle)
                .AlertFlag.FromInt(0)
                .Angle = CUShort(angle * 100)
                .DateBCD = ModulePacket.GetBCDStr(ModulePacket.ConvertDateToBcd(Now))
                .Elevation = 0
                .Lat = CInt(Int(lat))
                .Lng = CInt(Int(lng))
                .SimCard = simCard
                .Speed = 20
                Dim positionStatus As New ClassGBPositionStatus
                With positionStatus
                    .ACC状态 = EnumGBACCStatus.开
                    .JingDeng = EnumGBACCStatus.开
                    .JingDi = EnumGBACCStatus.开
                    .车门锁状态 = EnumGBDoorLockStatus.车门解锁
                    .电路状态 = EnumGBDianLuStatus.车辆电路正常
                    .定位状态 = EnumGBPosStatus.已定位
                    .经纬度加密状态 = EnumGBJingWeiEncryptStatus.经纬度未加密
                    .经向 = EnumGBJingDuStatus.东经
                    .纬向 = EnumGBWeiduStatus.北纬
                    .油路状态 = EnumGBYouLuStatus.车辆油路断开
                    .运营状态 = EnumGBYunYingStatus.运营状态
                End With
                .Status = positionStatus
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GeneratePos")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Address-based send: the destination is the TCP connection if given, otherwise the UDP server
    ''' with ip and port. Splits the body into blockSize chunks and passes each, with its 1-based
    ''' index and the total count, to BatchSendSubMsg.
    ''' </summary>
    Public Sub BatchSendMsg(ByVal msgId As EnumGBMsgDefine, ByVal simCard As String, ByVal msgBody() As Byte, ByVal itcp As TITCP, ByVal isNeedACK As EnumGBIsNeedAck, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Dim serialNo As UInt16 = 0
        Try
            Dim isPacketSplit As IsPacketSplit = IsPacketSplit.短消息不需分包
            Dim msgBodyLength As Integer = msgBody.Length
            ' The split flag is set only when the body is strictly longer than blockSize. All
            ' chunks of one message then carry the same flag and total.
            If msgBodyLength > blockSize Then '短消息不需分包
                isPacketSplit = IsPacketSplit.长消息需分包
            End If
            Dim totalSubMsg As UInt16 = CUShort(msgBodyLength \ blockSize)
            ' Rounds the chunk count up, and sends one packet for an empty body. 2500 gives 2 then
            ' 3; 2000 gives 2 and stays 2; 0 gives 0 then 1.
            If totalSubMsg = 0 Or Not (msgBodyLength Mod blockSize = 0) Then
                totalSubMsg += 1
            End If
            Dim i As Integer
            For i = 1 To totalSubMsg
                ' A chunk is full while its end stays before the body's end; otherwise it takes
                ' the remainder. With 2000 bytes and i = 2, 2000 < 2000 is false, so the remainder
                ' branch takes the last 1000 bytes.
                If i * blockSize < msgBodyLength Then
                    Dim tmpMsg(0 To blockSize - 1) As Byte
                    Array.Copy(msgBody, (i - 1) * blockSize, tmpMsg, 0, tmpMsg.Length)
                    BatchSendSubMsg(itcp, tmpMsg, simCard, isPacketSplit, msgId, totalSubMsg, isNeedACK, serialNo, i, udpServer, ip, port)
                Else
                    Dim tmpMsg(0 To msgBodyLength - ((i - 1) * blockSize) - 1) As Byte
                    ' For an empty body the chunk is a zero-length array. Skipping the copy still
                    ' sends a header-only packet, which the query and unregister commands rely on.
                    If Not msgBodyLength = 0 Then
                        Array.Copy(msgBody, (i - 1) * blockSize, tmpMsg, 0, tmpMsg.Length)
                    End If
                    BatchSendSubMsg(itcp, tmpMsg, simCard, isPacketSplit, msgId, totalSubMsg, isNeedACK, serialNo, i, udpServer, ip, port)
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchMsgForArray2")
        End Try
    End Sub
    ''' <summary>
    ''' Builds one unsplit, unencrypted 位置信息汇报 frame around a ready-made position body, with the
    ''' caller's serial and zeroed split fields. Returns the escaped frame, or Nothing if building
    ''' fails.
    ''' </summary>
    Public Function GenerateBasicPosition(ByVal basicPosition As Byte(), ByVal simCard As String, ByVal serialNo As UInt16) As Byte()
        Try
            Dim header() As Byte = ModuleGB.BatchMsgHeadCombin(EnumGBMsgDefine.位置信息汇报, IsPacketSplit.短消息不需分包, IsEncrypt.无加密, simCard, serialNo, basicPosition.Length, 0, 0)
            Dim p() As Byte = GetEscapeBasicPacket(header, basicPosition, headFlag, replaceFlag)
            Return p
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GenerateBasicPosition")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Frames one chunk and routes it. A serial from crcList goes into the header before escaping,
    ''' so every chunk has its own serial. Messages needing a reply are always put into
    ''' sendCacheManager first. 设置路线 chunks beyond the first are only cached, so the rest of a route
    ''' goes out one per reply through BatchCacheCommand.
    ''' </summary>
    Public Sub BatchSendSubMsg(ByVal itcp As TITCP, ByVal tmpMsg() As Byte, ByVal simCard As String, ByVal isPacketSplit As IsPacketSplit, ByVal msgId As EnumGBMsgDefine, ByVal subMsgTotal As UInt16, ByVal isNeedACK As EnumGBIsNeedAck, ByRef serialNo As UInt16, ByVal i As Integer, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim header(0) As Byte : Array.Resize(Of Byte)(header, 0)
            Dim p(0) As Byte : Array.Resize(Of Byte)(p, 0)
            ' The serial is also written back through the ByRef parameter. The cache entry below
            ' uses the same number, so the reply's serial can match both crcList and the cache.
            serialNo = crcList.GetSerialNo(tmpMsg, itcp)
            header = ModuleGB.BatchMsgHeadCombin(msgId, isPacketSplit, IsEncrypt.无加密, simCard, serialNo, tmpMsg.Length, subMsgTotal, i)
            p = GetEscapeBasicPacket(header, tmpMsg, headFlag, replaceFlag)
            If isNeedACK = EnumGBIsNeedAck.需要确认 Then
                sendCacheManager.add(simCard, p, serialNo, CUShort(msgId))
                ' For messages needing a reply other than 设置路线, TCP packets are handed to
                ' crcList.Add rather than sent here, while UDP packets are sent at once. If
                ' neither a connection nor a UDP server is given, nothing is sent.
                If Not msgId = EnumGBMsgDefine.设置路线 Then
                    If Not itcp Is Nothing Then
                        crcList.Add(p, itcp, msgId)
                    Else
                        If Not udpServer Is Nothing Then
                            udpServer.Send(p, ip, port)
                        End If
                    End If
                Else
                    ' Only the first route chunk goes out now. The later chunks stay in
                    ' sendCacheManager until a reply makes BatchCacheCommand send the next head
                    ' entry.
                    If i = 1 Then
                        My.Application.Log.WriteEntry(String.Format("发送第一包：simcard:{0},msgID:{1},sendPacket:{2},index:{3}", simCard, msgId, BitConverter.ToString(p), i))
                        itcp.Send(p)
                    End If
                    My.Application.Log.WriteEntry(String.Format("向Cache中添加：simCard{0}, sendPacket{1}, serialNo{2}, msgId{3},index:{4}", simCard, BitConverter.ToString(p), serialNo, msgId, i))
                End If
                If isWriteLog Then
                    My.Application.Log.WriteEntry("send ack:" & BitConverter.ToString(p))
                End If
            Else
                ' Messages without a reply are sent once and not remembered anywhere. TCP takes
                ' priority over UDP.
                If Not itcp Is Nothing Then
                    itcp.Send(p)
                Else
                    If Not udpServer Is Nothing Then
                        udpServer.Send(p, ip, port)
                    End If
                End If
                If isWriteLog Then
                    My.Application.Log.WriteEntry("send noack:" & BitConverter.ToString(p))
                End If
            End If
        Catch ex As Exception
            ' The log text is built in its own Try, because formatting can throw too
            ' (BitConverter.ToString on a Nothing chunk). The second Catch still records the
            ' exception without the details.
            Try
                Dim s As String = String.Format("tmpMsg:{0}, simCard:{1}, isPacketSplit:{2}, msgId:{3}, subMsgTotal:{4}, isNeedACK:{5}, serialNo:{6}, i:{7}, ip:{8}, port:{9}", BitConverter.ToString(tmpMsg), simCard, isPacketSplit, msgId, subMsgTotal, isNeedACK, serialNo, i, ip, port)
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchSendSubMsg:" & ex.StackTrace & "  --s:" & s)
            Catch ex2 As Exception
                My.Application.Log.WriteException(ex2, TraceEventType.Critical, "BatchSendSubMsg:")
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Reply-style send to whichever connection the message came in on: mc.TITCP for TCP, or the
    ''' UdpClientStateObject in mc.Tag for UDP. The splitting and counting follow the same rules as
    ''' the address-based overload.
    ''' </summary>
    Public Sub BatchSendMsg(ByVal msgId As EnumGBMsgDefine, ByVal msgBody() As Byte, ByVal mc As ClassGBMsgContent, ByVal isNeedACK As EnumGBIsNeedAck)
        Dim serialNo As UInt16 = 0
        Try
            Dim isPacketSplit As IsPacketSplit = IsPacketSplit.短消息不需分包
            Dim msgBodyLength As Integer = msgBody.Length
            If msgBodyLength > blockSize Then '短消息不需分包
                isPacketSplit = IsPacketSplit.长消息需分包
            End If
            Dim totalSubMsg As UInt16 = CUShort(msgBodyLength \ blockSize)
            If msgBodyLength \ blockSize = 0 Or Not (msgBodyLength Mod blockSize = 0) Then
                totalSubMsg += 1
            End If
            Dim i As Integer
            For i = 1 To totalSubMsg
                If i * blockSize < msgBodyLength Then
                    Dim tmpMsg(0 To blockSize - 1) As Byte
                    Array.Copy(msgBody, (i - 1) * blockSize, tmpMsg, 0, tmpMsg.Length)
                    BatchSendSubMsgMc(mc, tmpMsg, isPacketSplit, msgId, totalSubMsg, isNeedACK, serialNo, i)
                Else
                    Dim tmpMsg(0 To msgBodyLength - ((i - 1) * blockSize) - 1) As Byte
                    If Not msgBodyLength = 0 Then
                        Array.Copy(msgBody, (i - 1) * blockSize, tmpMsg, 0, tmpMsg.Length)
                    End If
                    BatchSendSubMsgMc(mc, tmpMsg, isPacketSplit, msgId, totalSubMsg, isNeedACK, serialNo, i)
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchMsgForArray2")
        End Try
    End Sub
    ''' <summary>
    ''' Same framing as BatchSendSubMsg. When a reply is needed, this path puts only 设置路线 chunks
    ''' into sendCacheManager. Other messages go to crcList.Add over TCP, or straight out over UDP,
    ''' and are not cached.
    ''' </summary>
    Private Sub BatchSendSubMsgMc(ByVal mc As ClassGBMsgContent, ByVal tmpMsg() As Byte, ByVal isPacketSplit As IsPacketSplit, ByVal msgId As EnumGBMsgDefine, ByVal subMsgTotal As UInt16, ByVal isNeedACK As EnumGBIsNeedAck, ByRef serialNo As UInt16, ByVal i As Integer)
        Try
            Dim itcp As TITCP = mc.TITCP
            Dim simCard As String = mc.SimCard
            Dim header(0) As Byte : Array.Resize(Of Byte)(header, 0)
            Dim p(0) As Byte : Array.Resize(Of Byte)(p, 0)
            serialNo = crcList.GetSerialNo(tmpMsg, itcp)
            header = ModuleGB.BatchMsgHeadCombin(msgId, isPacketSplit, IsEncrypt.无加密, simCard, serialNo, tmpMsg.Length, subMsgTotal, i)
            p = GetEscapeBasicPacket(header, tmpMsg, headFlag, replaceFlag)
            If isNeedACK = EnumGBIsNeedAck.需要确认 Then
                If Not msgId = EnumGBMsgDefine.设置路线 Then
                    If Not itcp Is Nothing Then
                        crcList.Add(p, itcp, msgId)
                    Else
                        ' For UDP sessions the reply target is whatever object the receive side
                        ' stored in mc.Tag. If that is Nothing, the packet is dropped without an
                        ' error.
                        Dim udp As UdpClientStateObject = mc.Tag
                        If Not udp Is Nothing Then
                            udp.Send(p)
                        End If
                    End If
                Else
                    sendCacheManager.add(simCard, p, serialNo, CUShort(msgId))
                    If i = 1 Then
                        My.Application.Log.WriteEntry(String.Format("发送第一包：simcard:{0},msgID:{1},sendPacket:{2},index:{3}", simCard, msgId, BitConverter.ToString(p), i))
                        itcp.Send(p)
                    End If
                    My.Application.Log.WriteEntry(String.Format("向Cache中添加：simCard{0}, sendPacket{1}, serialNo{2}, msgId{3},index:{4}", simCard, BitConverter.ToString(p), serialNo, msgId, i))
                End If
                If isWriteLog Then
                    My.Application.Log.WriteEntry("tcp send need ack:" & BitConverter.ToString(p))
                End If
            Else
                If Not itcp Is Nothing Then
                    itcp.Send(p)
                Else
                    Dim udp As UdpClientStateObject = mc.Tag
                    If Not udp Is Nothing Then
                        udp.Send(p)
                    End If
                End If
                If isWriteLog Then
                    My.Application.Log.WriteEntry("tcp send need no ack:" & BitConverter.ToString(p))
                End If
            End If
        Catch ex As Exception
            Try
                Dim s As String = String.Format("tmpMsg:{0}, simCard:{1}, isPacketSplit:{2}, msgId:{3}, subMsgTotal:{4}, isNeedACK:{5}, serialNo:{6}, i:{7}", BitConverter.ToString(tmpMsg), "", isPacketSplit, msgId, subMsgTotal, isNeedACK, serialNo, i)
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchSendSubMsgMc:" & ex.StackTrace & "  --s:" & s)
            Catch ex2 As Exception
                My.Application.Log.WriteException(ex2, TraceEventType.Critical, "BatchSendSubMsgMc:")
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Replies to 校时请求 with the current local time as BCD, without expecting a reply. The serial,
    ''' command and result parameters do not go into the body.
    ''' </summary>
    Public Sub SendCorrectDateToTerminal(ByVal mc As ClassGBMsgContent, ByVal terminalSerialNo As UInt16, ByVal terminalCmdID As EnumGBMsgDefine, ByVal result As EnumACKResult)
        Try
            BatchSendMsg(EnumGBMsgDefine.校时应答, ModulePacket.ConvertDateToBcd(Now), mc, EnumGBIsNeedAck.不用确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCorrectDateToTerminal")
        End Try
    End Sub
    ''' <summary>
    ''' Five-byte general reply body: the terminal's serial high then low byte, its message ID high
    ''' then low byte, and the result. Serial 0x1234 for ID 0x0801 with result 0 gives 12 34 08 01
    ''' 00.
    ''' </summary>
    Public Sub SendNormalACKToTerminal(ByVal mc As ClassGBMsgContent, ByVal terminalSerialNo As UInt16, ByVal terminalCmdID As EnumGBMsgDefine, ByVal result As EnumACKResult)
        Try
            Dim p(0 To 5 - 1) As Byte
            Dim pos As Integer = 0
            p(pos) = (terminalSerialNo >> 8) And &HFF
            pos += 1
            p(pos) = terminalSerialNo And &HFF
            pos += 1
            p(pos) = (terminalCmdID >> 8) And &HFF
            pos += 1
            p(pos) = (terminalCmdID) And &HFF
            pos += 1
            p(pos) = result
            BatchSendMsg(EnumGBMsgDefine.平台通用应答, p, mc, EnumGBIsNeedAck.不用确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendNormalACKToTerminal")
        End Try
    End Sub
    ''' <summary>
    ''' Joins header and body, appends the checksum from GetXorCrcBasic, escapes everything after
    ''' the start delimiter (checksum included), and wraps the result in headFlag on both ends. The
    ''' escaping must come after the checksum, or a flag value in the checksum would break the
    ''' frame.
    ''' </summary>
    Private Function GetEscapeBasicPacket(ByVal packetHeader() As Byte, ByVal packetBody() As Byte, ByVal headFlag As Byte, ByVal replaceFlag As Byte) As Array
        Try
            Dim p(0 To packetHeader.Length + packetBody.Length - 1) As Byte
            Dim pos As Integer = 0
            Array.Copy(packetHeader, 0, p, pos, packetHeader.Length)
            pos += packetHeader.Length
            Array.Copy(packetBody, 0, p, pos, packetBody.Length)
            pos += packetBody.Length
            Dim crc As Byte = ModuleFuctions.GetXorCrcBasic(p)
            Array.Resize(p, p.Length + 1)
            p(pos) = crc
            Escap(p, 0, headFlag, replaceFlag)
            ' Two bytes longer than the escaped content, one per delimiter. The escaped content
            ' can no longer contain headFlag, so only these two positions hold it.
            Dim s(0 To p.Length + 1 + 1 - 1) As Byte
            pos = 0
            s(pos) = headFlag
            pos += 1
            Array.Copy(p, 0, s, pos, p.Length)
            pos += p.Length
            s(pos) = headFlag
            Return s
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEscapeBasicPacket")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Escapes in place through ByRef. Each call finds the first flag byte at or after startPos,
    ''' replaces it with replaceFlag plus a code, grows the array by one byte and recurses past the
    ''' pair. Recursion depth equals the number of flag bytes in the packet.
    ''' </summary>
    Public Sub Escap(ByRef b() As Byte, ByVal startPos As Integer, ByVal headFlag As Byte, ByVal replaceFlag As Byte)
        Try
            Dim f As Byte = 0
            Dim i As Integer = IsContainsFlag(b, f, startPos, headFlag, replaceFlag)
            If i = -1 Then
                Exit Sub
            End If
            Dim replace As Byte
            ' Code 1 marks an escaped replaceFlag and code 2 an escaped headFlag. With the
            ' terminal pair, 7D becomes 7D 01 and 7E becomes 7D 02.
            Select Case f
                Case replaceFlag
                    replace = 1
                Case headFlag
                    replace = 2
            End Select
            ' One byte longer than the input. After the pair at i and i + 1, the tail after the
            ' old byte i fills the remaining Length - i - 2 positions.
            Dim s(0 To b.Length) As Byte
            Array.Copy(b, 0, s, 0, i)
            s(i) = replaceFlag
            s(i + 1) = replace
            Array.Copy(b, i + 1, s, i + 2, s.Length - i - 2)
            b = s
            ' Resuming at i + 2 skips the replaceFlag just inserted. Scanning it again would
            ' escape it again without end.
            Escap(b, i + 2, headFlag, replaceFlag)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Escap")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the index of the first headFlag or replaceFlag at or after startPos and reports
    ''' which one through f. Returns -1 when none is found, including when startPos is already past
    ''' the end.
    ''' </summary>
    Private Function IsContainsFlag(ByVal b() As Byte, ByRef f As Byte, ByVal startPos As Integer, ByVal headFlag As Byte, ByVal replaceFlag As Byte) As Integer
        Try
            Dim i As Integer
            For i = startPos To b.Length - 1
                If b(i) = headFlag Then
                    f = headFlag
                    Return i
                End If
                If b(i) = replaceFlag Then
                    f = replaceFlag
                    Return i
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsFlag")
        End Try
        Return -1
    End Function
#End Region
    ''' <summary>
    ''' Sends the first cached command for this SIM card over TCP without removing it. Position
    ''' reports and batch uploads call this, so a command that is still unanswered is sent again
    ''' each time the terminal reports.
    ''' </summary>
    Public Sub BatchCacheCommand(ByVal mc As ClassGBMsgContent)
        Try
            Dim cache As ClassGBSendCacheBase = Me.sendCacheManager.GetHeadCache(mc.SimCard)
            If Not cache Is Nothing Then
                mc.TITCP.Send(cache.SendBytes)
            Else
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "终端命令缓存发送")
        End Try
    End Sub
    ''' <summary>
    ''' Reply handling: drops the answered serial from crcList and from this SIM card's cache, then
    ''' sends whatever GetHeadCache now returns. This is how route chunks and queued commands go out
    ''' one after another, each triggered by the previous reply.
    ''' </summary>
    Public Sub BatchCacheCommand(ByVal mc As ClassGBMsgContent, ByVal na As ClassGBNormalAck)
        Try
            ' crcList is cleared by serial number alone. The cache lookup below pairs the serial
            ' with the SIM card.
            crcList.Remove(na.SerialNo)
            Dim cache As ClassGBSendCacheBase = Me.sendCacheManager.GetBySimCardSerialNo(mc.SimCard, na.SerialNo)
            If Not cache Is Nothing Then
                sendCacheManager.Remove(mc.SimCard, na.SerialNo)
            Else
            End If
            cache = Me.sendCacheManager.GetHeadCache(mc.SimCard)
            If Not cache Is Nothing Then
                mc.TITCP.Send(cache.SendBytes)
            Else
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "终端通用应答_处理")
        End Try
    End Sub
    ''' <summary>
    ''' Routes each parsed message by ID. sender is the original frame (oriData). A Case label
    ''' followed directly by another Case does nothing: Visual Basic cases never fall through, so
    ''' those IDs are matched and ignored rather than sharing the next branch.
    ''' </summary>
    Private Sub ClassGBTerminalMsgManager_RecEntirePacket(ByVal sender As Object, ByVal mc As ClassGBMsgContent) Handles Me.RecEntirePacket
        Try
            Dim oriData() As Byte = sender
            Dim msgId As EnumGBMsgDefine = mc.MsgID
            Select Case msgId
                Case EnumGBMsgDefine.查询终端参数 '必经之路

                ' Parses the parameter list with the shared crcList and joins each entry's text
                ' with a leading space, so two parameters give " a b". The event is raised before
                ' the reply-driven cache step.
                Case EnumGBMsgDefine.查询终端参数应答
                    Dim terminalParameterManager As New ClassGBTerminalParameterManager
                    Dim para As List(Of ClassGBTerminalParameter) = terminalParameterManager.QueryTerminalParameterACK(mc, crcList)
                    Dim str As String = String.Empty
                    Dim p As ClassGBTerminalParameter
                    For Each p In para
                        str = str & " " & p.GetIDStr(p.ParameterID, p.ParameterValue)
                    Next
                    RaiseEvent recTerminalQueryParaAck(sender, mc, str)
                    ' The same reply parse follows several replies in this Select. Only when
                    ' GetTerminalNormalAck succeeds are the answered command cleared and the next
                    ' cached one sent.
                    Dim na As New ClassGBNormalAck
                    Dim b As Boolean = na.GetTerminalNormalAck(mc)
                    If b Then
                        BatchCacheCommand(mc, na)
                    End If
                Case EnumGBMsgDefine.车辆控制 '必经之路
                Case EnumGBMsgDefine.车辆控制应答
                    ' The body starts with the 2-byte serial being answered, followed by a
                    ' position record. Msgbody is replaced by the shortened copy, so the position
                    ' parser and the later GetTerminalNormalAck both read the body without that
                    ' serial.
                    Dim ackSerialNo As UInt16 = ModulePacket.GetShortFromByteArray(mc.Msgbody, 0)
                    ' A body shorter than two bytes gives a bound that cannot be allocated. The
                    ' outer Catch then logs the error and the branch stops.
                    Dim newBody(0 To mc.Msgbody.Length - 2 - 1) As Byte
                    Array.Copy(mc.Msgbody, 2, newBody, 0, newBody.Length)
                    vehicleControlManager.RemoveSendCmd(ackSerialNo)
                    mc.Msgbody = newBody
                    BatchPositionNoAck(mc, sender, False, oriData)
                    Dim na As New ClassGBNormalAck
                    Dim b As Boolean = na.GetTerminalNormalAck(mc)
                    If b Then
                        BatchCacheCommand(mc, na)
                    End If
                Case EnumGBMsgDefine.存储多媒体数据检索 '必经之路
                Case EnumGBMsgDefine.存储多媒体数据检索应答
                    Dim na As New ClassGBNormalAck
                    Dim b As Boolean = na.GetTerminalNormalAck(mc)
                    If b Then
                        BatchCacheCommand(mc, na)
                    End If
                Case EnumGBMsgDefine.存储多媒体数据上传 '必经之路
                Case EnumGBMsgDefine.电话回拨 '必经之路
                Case EnumGBMsgDefine.电子运单上报 '必经之路
                Case EnumGBMsgDefine.多媒体事件信息上传
                    ' The chunk goes to multiMediaManager only. The reply for this message ID is
                    ' sent from multiMediaManager_recMsgPacket once the manager raises that event.
                    multiMediaManager.BatchMuitmediaDataUpload(mc.Msgbody, mc)
                Case EnumGBMsgDefine.多媒体数据上传
                    multiMediaManager.BatchMuitmediaDataUpload(mc.Msgbody, mc)
                    ' Every multimedia data chunk gets a success reply carrying its own serial as
                    ' soon as it is fed to the manager. Requests for missing chunks come back
                    ' later through recNeedResendPacket.
                    SendNormalACKToTerminal(mc, mc.SerialNo, EnumGBMsgDefine.多媒体数据上传, EnumACKResult.成功_确认)
                Case EnumGBMsgDefine.摄像头立即拍摄命令 '必经之路
                Case EnumGBMsgDefine.摄像头立即拍摄命令应答
                    Dim na As New ClassGBNormalAck
                    Dim b As Boolean = na.GetTerminalNormalAck(mc)
                    If b Then
                        BatchCacheCommand(mc, na)
                    End If
                Case EnumGBMsgDefine.多媒体数据上传应答 '必经之路
                Case EnumGBMsgDefine.校时请求
                    SendCorrectDateToTerminal(mc, mc.SerialNo, EnumGBMsgDefine.校时应答, EnumACKResult.成功_确认)
                Case EnumGBMsgDefine.驾驶员身份信息采集上报
                    ' Body layout: byte 0 work state, bytes 1 to 6 BCD time, then for 登签 a
                    ' read-status byte at 7. After a successful read come a name length and name,
                    ' a 20-byte certificate, an organisation length and name, and a 4-byte BCD
                    ' expiry date.
                    Dim msgBody() As Byte = mc.Msgbody
                    Dim pos As Integer = 0
                    Dim cmd As Byte = mc.Msgbody(pos)
                    pos += 1
                    Dim dateBCD As DateTime = ModulePacket.ConvertBcdHexToDate(mc.Msgbody, 6, pos)
                    Select Case cmd
                        Case EnumDriverWorkState.登签
                            pos += 6
                            ' With a name length of 6, the name is at 9 to 14, the certificate at
                            ' 15 to 34 and the organisation length at 35. Every later offset moves
                            ' with the two length bytes.
                            Dim readStatus As EnumDriverCardReadStatus = mc.Msgbody(pos)
                            pos += 1
                            If readStatus = EnumDriverCardReadStatus.IC卡读卡成功 Then
                                Dim lengthDriverName As Byte = msgBody(pos)
                                pos += 1
                                Dim d As New ClassDriver
                                With d
                                    .DriverName = ModulePacket.GetStringFromByteArray(msgBody, lengthDriverName, pos)
                                    pos += lengthDriverName
                                    .DriverZhengShu = ModulePacket.GetStringFromByteArray(msgBody, 20, pos)
                                    pos += 20
                                    Dim lengthCerOrg As Byte = msgBody(pos)
                                    pos += 1
                                    .zhengShuOrg = ModulePacket.GetStringFromByteArray(msgBody, lengthCerOrg, pos)
                                    pos += lengthCerOrg
                                    Dim endDateBcd(0 To 4 - 1) As Byte
                                    Array.Copy(msgBody, pos, endDateBcd, 0, endDateBcd.Length)
                                    .endDate = ModulePacket.ConvertBcdHexToDateYYYYMMDD(endDateBcd)
                                End With
                                RaiseEvent recDriverInfo(sender, EnumDriverWorkState.登签, EnumDriverCardReadStatus.IC卡读卡成功, d, mc)
                            Else
                                ' A failed card read still raises the event, with the reported
                                ' status and an empty ClassDriver.
                                RaiseEvent recDriverInfo(sender, EnumDriverWorkState.登签, readStatus, New ClassDriver, mc)
                            End If
                        ' 退签 is always reported as 读卡成功 with an empty driver; no further body
                        ' bytes are read. Other state values raise no event.
                        Case EnumDriverWorkState.退签
                            RaiseEvent recDriverInfo(sender, EnumDriverWorkState.退签, EnumDriverCardReadStatus.IC卡读卡成功, New ClassDriver, mc)
                        Case Else
                    End Select
                Case EnumGBMsgDefine.定位数据批量上传 '必经之路
                    ' Body layout: 2-byte item count, 1 type byte, then for each item a 2-byte
                    ' length and the position record. Only the last item is passed as 需要确认, and
                    ' all items are flagged as batch uploads. With count 3, items 0 and 1 are 不用确认
                    ' and item 2 is 需要确认.
                    Dim pos As Integer = 0
                    Dim body() As Byte = mc.Msgbody
                    Dim batchLength As UInt16 = ModulePacket.GetShortFromByteArray(body, pos)
                    pos += 2
                    Dim type As Byte = body(pos)
                    pos += 1
                    Dim pp As Integer
                    ' With a count of 0 the bound is -1 and the loop does not run, so only the
                    ' cache follow-up below happens.
                    For pp = 0 To batchLength - 1
                        Dim itemLength As UInt16 = ModulePacket.GetShortFromByteArray(body, pos)
                        pos += 2
                        Dim positionData(0 To itemLength - 1) As Byte
                        Array.Copy(body, pos, positionData, 0, positionData.Length)
                        If pp = batchLength - 1 Then
                            BatchPosition(positionData, mc, crcList, EnumGBIsNeedAck.需要确认, body, True, mc.MsgID, oriData)
                        Else
                            BatchPosition(positionData, mc, crcList, EnumGBIsNeedAck.不用确认, body, True, mc.MsgID, oriData)
                        End If
                        pos += positionData.Length
                    Next
                    ' No reply parse follows a batch upload. The cached head command is simply
                    ' sent again, as for a single position report.
                    BatchCacheCommand(mc)
                Case EnumGBMsgDefine.对讲协议上传
                    Dim pos As Integer = 0
                    ' Byte 0 selects the sub-command. The info reply reads 5 BCD bytes of user ID
                    ' at 1, 10 BCD bytes of terminal ID at 6, channel at 16, lock flag at 17,
                    ' listen channel at 18 and stop flag at 19. A server length at 20 is followed
                    ' by the server text and a 2-byte port.
                    Dim cmd As EnumVoiceSubCmd = mc.Msgbody(pos)
                    pos += 1
                    Dim msgbody As String
                    Select Case cmd
                        Case EnumVoiceSubCmd.获取终端对讲信息应答
                            Dim userID As String = ModulePacket.GetBCDStr(mc.Msgbody, 5, pos)
                            pos += 5
                            Dim terminalID As String = ModulePacket.GetBCDStr(mc.Msgbody, 10, pos)
                            pos += 10
                            Dim channelID As Byte = mc.Msgbody(pos)
                            pos += 1
                            ' Any non-zero flag byte counts as set; only 0 means off.
                            Dim isLockChannel As Boolean = IIf(mc.Msgbody(pos) = 0, False, True)
                            pos += 1
                            Dim listenerChannel As Byte = mc.Msgbody(pos)
                            pos += 1
                            Dim isStopListen As Boolean = IIf(mc.Msgbody(pos) = 0, False, True)
                            pos += 1
                            Dim lengthServer As Byte = mc.Msgbody(pos)
                            pos += 1
                            Dim server As String = ModulePacket.GetStringFromByteArray(mc.Msgbody, lengthServer, pos)
                            pos += lengthServer
                            Dim port As UInt16 = ModulePacket.GetShortFromByteArray(mc.Msgbody, pos)
                            msgbody = String.Format("用户ID:{0}，终端ID:{1}，对讲频道:{2}，频道锁定:{3}，监听频道:{4}，监听状态:{5}，服务器地址:{6}，端口:{7}", _
                                                    userID, terminalID, channelID, IIf(isLockChannel, "已锁定", "未锁定"), listenerChannel, IIf(isStopListen, "停止监听", "监听中"), server, port)
                            RaiseEvent recVoiceUpload(sender, mc, cmd, msgbody)
                        Case EnumVoiceSubCmd.修改终端对讲频道应答, EnumVoiceSubCmd.修改对讲服务器地址应答, EnumVoiceSubCmd.修改终端频道锁定状态应答, EnumVoiceSubCmd.修改终端监听频道应答, EnumVoiceSubCmd.关闭_开启对讲功能应答
                            ' Each change reply carries one result byte after the sub-command,
                            ' shown as its EnumVoiceSubCmdResult name. [Enum].GetName gives
                            ' Nothing for a value that is not defined.
                            RaiseEvent recVoiceUpload(sender, mc, cmd, [Enum].GetName(GetType(EnumVoiceSubCmdResult), mc.Msgbody(pos)))
                    End Select
                    Dim na As New ClassGBNormalAck
                    Dim b As Boolean = na.GetTerminalNormalAck(mc)
                    If b Then
                        BatchCacheCommand(mc, na)
                    End If
                Case EnumGBMsgDefine.临时位置跟踪控制
                Case EnumGBMsgDefine.录音开始命令
                Case EnumGBMsgDefine.平台RSA公钥
                Case EnumGBMsgDefine.平台通用应答
                Case EnumGBMsgDefine.平台心跳
                Case EnumGBMsgDefine.删除多边形区域
                Case EnumGBMsgDefine.删除矩形区域
                Case EnumGBMsgDefine.删除路线
                Case EnumGBMsgDefine.设置圆形区域
                Case EnumGBMsgDefine.删除圆形区域
                Case EnumGBMsgDefine.设置电话本
                Case EnumGBMsgDefine.设置多边形区域
                Case EnumGBMsgDefine.设置矩形区域
                Case EnumGBMsgDefine.设置路线
                Case EnumGBMsgDefine.设置终端参数
                Case EnumGBMsgDefine.摄像头立即拍摄命令
                Case EnumGBMsgDefine.事件报告
                Case EnumGBMsgDefine.事件设置
                Case EnumGBMsgDefine.数据上行透传
                    ' Byte 0 is the pass-through type and the rest is raw payload. An empty body
                    ' cannot be split this way and ends in the outer Catch.
                    Dim dataType As EnumDataTransType = mc.Msgbody(0)
                    Dim data(0 To mc.Msgbody.Length - 2) As Byte
                    Array.Copy(mc.Msgbody, 1, data, 0, data.Length)
                    RaiseEvent recDataTransmitUpload(sender, mc, dataType, data)
                Case EnumGBMsgDefine.运营数据上传
                    ' Body layout: 28-byte start position, 28-byte end position, 4-byte 营运 ID at
                    ' 56, 4-byte 评价 ID at 60, 1 评价 byte at 64, two skipped bytes, then a 4-byte ID
                    ' at 67. The meter section therefore starts at offset 71.
                    Dim posBytes() As Byte = New Byte() {}
                    Dim pos As Integer = 0
                    '起步点、止步点定位信息
                    Array.Resize(Of Byte)(posBytes, 28)
                    Array.Copy(mc.Msgbody, pos, posBytes, 0, posBytes.Length)
                    pos += posBytes.Length
                    Dim startPosition As New ClassGBBasicPositionInfo
                    Dim re As Boolean = startPosition.FromBytes(posBytes, mc.SimCard)
                    Array.Copy(mc.Msgbody, pos, posBytes, 0, posBytes.Length)
                    pos += posBytes.Length
                    Dim endPosition As New ClassGBBasicPositionInfo
                    re = endPosition.FromBytes(posBytes, mc.SimCard)
                    Dim yingYunID As UInt32 = ModulePacket.GetUInt32FromByteArray(mc.Msgbody, pos)
                    pos += 4
                    Dim pingJiaID As UInt32 = ModulePacket.GetUInt32FromByteArray(mc.Msgbody, pos)
                    pos += 4
                    Dim pingJia As EnumPingJiaQi = mc.Msgbody(pos)
                    pos += 1
                    pos += 2
                    Dim dianZhaoID As UInt32 = ModulePacket.GetUInt32FromByteArray(mc.Msgbody, pos)
                    pos += 4
                    ' The meter section is parsed only when more than 66 bytes follow offset 71,
                    ' so the whole body must exceed 137 bytes. Shorter bodies raise no event at
                    ' all.
                    If mc.Msgbody.Length > pos + 66 Then
                        '计价器运营数据
                        Dim body(0 To mc.Msgbody.Length - pos - 1) As Byte
                        Array.Copy(mc.Msgbody, pos, body, 0, body.Length)
                        pos = 0
                        ' Meter offsets: plate 0 (6 ASCII), licence 6 (16), qualification 22 (19),
                        ' boarding time 41 (5 BCD), alighting hour and minute 46, distance 48 (3
                        ' BCD), empty distance 51 (2), surcharge 53 (3), waiting 56 (2), amount 58
                        ' (3), trip count 61 (4), pay type 65.
                        Dim 车辆号牌 As String = System.Text.Encoding.ASCII.GetString(body, pos, 6)
                        pos += 6
                        Dim 营运证号 As String = ModulePacket.GetStringFromByteArrayAscii(body, 16, pos)
                        pos += 16
                        Dim 驾驶员资格证号 As String = ModulePacket.GetStringFromByteArrayAscii(body, 19, pos)
                        pos += 19
                        Dim 上车时间 As DateTime = ModulePacket.GetDateFromBCDStrYYMMDDHHmm(body, 5, pos)
                        pos += 5
                        ' The alighting time takes year, month and day from the boarding time and
                        ' only its hour and minute from the body. Seconds are set to 0.
                        Dim 下车时间 As DateTime = New DateTime(上车时间.Year, 上车时间.Month, 上车时间.Day, ModulePacket.GetBCDStr(body, 1, pos), ModulePacket.GetBCDStr(body, 1, pos + 1), 0)
                        pos += 2
                        ' BCD digits are read as a number and scaled by one decimal place. Bytes
                        ' 00 12 34 give 1234, which becomes 123.4.
                        Dim 计程 As Decimal = ModulePacket.GetBCDStr(body, 3, pos) / 10
                        pos += 3
                        Dim 空驶 As Decimal = ModulePacket.GetBCDStr(body, 2, pos) / 10
                        pos += 2
                        Dim 附加费 As Decimal = ModulePacket.GetBCDStr(body, 3, pos) / 10
                        pos += 3
                        ' The first BCD byte counts 60 units and the second single units. 05 30
                        ' gives 5 * 60 + 30 = 330, stored as weiTimeSecond.
                        Dim 等待计时 As Int32 = ModulePacket.GetBCDStr(body, 1, pos) * 60 + ModulePacket.GetBCDStr(body, 1, pos + 1)
                        pos += 2
                        Dim 交易金额 As Decimal = ModulePacket.GetBCDStr(body, 3, pos) / 10
                        pos += 3
                        Dim 当前车次 As UInt32 = ModulePacket.GetUInt32FromByteArray(body, pos)
                        pos += 4
                        Dim 类型 As EnumTaxiPayMode = body(pos)
                        pos += 1
                        Dim taxiRunningInfo As New ClassTaxiRunningInfo
                        With taxiRunningInfo
                            .beginDate = 上车时间
                            .countDistance = 计程
                            .createDate = Now
                            .currentCarNumber = 当前车次
                            .dianZhaoID = dianZhaoID
                            .endDate = 下车时间
                            .endLat = endPosition.Lat
                            .endLng = endPosition.Lng
                            .extendFei = 附加费
                            .loadOffDistance = 空驶
                            .pingJia = pingJia
                            .pingJiaID = pingJiaID
                            .startLat = startPosition.Lat
                            .startLng = startPosition.Lng
                            .terminalID = mc.SimCard
                            .tradeFei = 交易金额
                            .tradeType = 类型
                            .vehicleNo = 车辆号牌
                            .weiTimeSecond = 等待计时
                            .yingYunID = yingYunID
                            .yingYunZheng = 营运证号
                            .zhiGeZheng = 驾驶员资格证号
                        End With
                        ' The event carries the whole original frame, so handlers can keep the raw
                        ' record next to the parsed one.
                        RaiseEvent recTaxiRunningInfoUpload(sender, mc, oriData, taxiRunningInfo)
                    End If

                Case EnumGBMsgDefine.数据下行透传 '必经之路
                Case EnumGBMsgDefine.数据压缩上报 '必经之路
                Case EnumGBMsgDefine.提问下发
                Case EnumGBMsgDefine.提问应答
                Case EnumGBMsgDefine.位置信息查询 '必经之路

                Case EnumGBMsgDefine.位置信息汇报
                    ' Position reports skip the reply parse. After the position event, the head of
                    ' this terminal's command cache is sent again.
                    BatchPositionNoAck(mc, sender, False, oriData)
                    BatchCacheCommand(mc)
                Case EnumGBMsgDefine.位置信息查询应答
                    ' Query replies start with the 2-byte serial being answered.
                    ' BatchPositionQueryAck clears it from crcList and parses the rest as a
                    ' position.
                    BatchPositionQueryAck(mc, sender, False, oriData)
                    Dim na As New ClassGBNormalAck
                    Dim b As Boolean = na.GetTerminalNormalAck(mc)
                    If b Then
                        BatchCacheCommand(mc, na)
                    End If
                Case EnumGBMsgDefine.文本信息下发 '必经之路
                Case EnumGBMsgDefine.文本信息上传
                    Try
                        ' Byte 0 is the text flag and the rest is the text. The inner Try limits a
                        ' malformed body to a log entry with its hex dump.
                        Dim flag As GBTextMsgFlag = mc.Msgbody(0)
                        Dim textByte(0 To mc.Msgbody.Length - 2) As Byte : Array.Copy(mc.Msgbody, 1, textByte, 0, textByte.Length)
                        Dim result As String = ModulePacket.GetStringFromByteArray(textByte)
                        RaiseEvent recTxtMsgUpload(sender, mc, flag, result)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "文本信息上传" & BitConverter.ToString(mc.Msgbody))
                    End Try
                Case EnumGBMsgDefine.信息点播菜单设置 '必经之路
                Case EnumGBMsgDefine.信息点播或取消 '必经之路
                Case EnumGBMsgDefine.信息服务 '必经之路
                Case EnumGBMsgDefine.行驶记录仪参数下传命令 '必经之路
                Case EnumGBMsgDefine.行驶记录仪数据采集命令 '必经之路
                Case EnumGBMsgDefine.行驶记录仪数据上传 '必经之路
                Case EnumGBMsgDefine.终端RSA公钥 '必经之路
                Case EnumGBMsgDefine.终端鉴权
                    ' The whole body is the authentication string in GBK. A missing body gives an
                    ' empty string, so the event is still raised.
                    Dim pass As String = ""
                    If Not mc.Msgbody Is Nothing Then
                        pass = System.Text.Encoding.GetEncoding("GBK").GetString(mc.Msgbody)
                    End If
                    RaiseEvent recTerminalJianQuan(sender, pass, mc)
                Case EnumGBMsgDefine.远程升级结果通知
                    ' Byte 0 is the updated module and byte 1 the result. A body shorter than two
                    ' bytes throws before the reply step.
                    RaiseEvent recTerminalUpdateResult(sender, mc.Msgbody(0), mc.Msgbody(1))
                    Dim na As New ClassGBNormalAck
                    Dim b As Boolean = na.GetTerminalNormalAck(mc)
                    If b Then
                        BatchCacheCommand(mc, na)
                    End If
                Case EnumGBMsgDefine.终端控制 '必经之路
                Case EnumGBMsgDefine.终端通用应答
                    ' The event is raised only for a reply that parses. The cache step follows, so
                    ' handlers see the reply before the next queued command is sent.
                    Dim na As New ClassGBNormalAck
                    Dim b As Boolean = na.GetTerminalNormalAck(mc)
                    If b Then
                        RaiseEvent recTerminalNormalAck(sender, mc, na)
                        BatchCacheCommand(mc, na)
                    Else
                        My.Application.Log.WriteEntry(String.Format("{0}解析错误,msgid:{1},SerialNo:{2}", mc.SimCard, mc.MsgID, mc.SerialNo))
                    End If
                Case EnumGBMsgDefine.终端心跳
                    RaiseEvent recTerminalHeart(sender, mc)
                Case EnumGBMsgDefine.信息播报确认
                    ' Body layout: answered serial (2), answered ID (2), result (1), broadcast
                    ' type (1), chunk index (1). The type picks which broadcast queue moves on.
                    ' Both calls send over mc.TITCP, because udpServer is passed as Nothing.
                    Dim na As New ClassGBNormalAck
                    Dim b As Boolean = na.GetTerminalNormalAck(mc)
                    If b Then
                        BatchCacheCommand(mc, na)
                    End If
                    Dim pos As Integer = 0
                    Dim ackSerialNo As UInt16 = ModulePacket.GetShortFromByteArray(mc.Msgbody, pos)
                    pos += 2
                    Dim ackId As UInt16 = ModulePacket.GetShortFromByteArray(mc.Msgbody, pos)
                    pos += 2
                    Dim ackResult As EnumACKResult = mc.Msgbody(pos)
                    pos += 1
                    Dim msgType As EnumAdvType = mc.Msgbody(pos)
                    pos += 1
                    Dim ackIndex As Byte = mc.Msgbody(pos)
                    Select Case msgType
                        Case EnumAdvType.TTS格式
                            CmdSendAdvMsgToTerminalTTS(mc.SimCard, mc.TITCP, Nothing, mc.TITCP.RemoteIp, mc.TITCP.RemotePort, ackIndex, ackResult)
                        Case EnumAdvType.AMBE格式
                            CmdSendAdvMsgToTerminal(mc.SimCard, mc.TITCP, Nothing, mc.TITCP.RemoteIp, mc.TITCP.RemotePort, ackIndex, ackResult)
                    End Select
                    RaiseEvent recVoiceAdvAck(sender, mc, ackResult, ackIndex, msgType)
                    If isWriteLog Then
                        My.Application.Log.WriteEntry(String.Format("ackSerialNo:{0}, ackID:{1}, ackResult:{2}, msgType:{3}, ackIndex:{4}", ackSerialNo, ackId, ackResult, msgType, ackIndex))
                    End If
                Case EnumGBMsgDefine.终端注册
                    ' The event is raised only when the registration body parses. No registration
                    ' reply is sent here; TerminalRegisterACK does that when called.
                    Dim terminalReg As New ClassGBTerminalRegister
                    Dim re As Boolean = terminalReg.GetTerminalRegister(mc, isWriteLog)
                    If re Then
                        RaiseEvent recTerminalRegMsg(sender, terminalReg, mc)
                    End If
                Case EnumGBMsgDefine.终端注册应答
                Case EnumGBMsgDefine.终端注销
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBTerminalMsgManager_RecEntirePacket" & BitConverter.ToString(sender))
        End Try
    End Sub
    ''' <summary>
    ''' Five-byte body: action, 2-byte recording time, save flag, sample rate. It is sent on the
    ''' connection the message came in on and needs a reply.
    ''' </summary>
    Public Sub CmdRecordMultiMedia(ByVal mc As ClassGBMsgContent, ByVal recordAction As EnumRecordAction, ByVal recordTime As UInt16, ByVal saveFlag As EnumSaveFlag, ByVal sampleRate As EnumSampleRate)
        Try
            Dim recordByte(0 To 4) As Byte
            Dim pos As Integer = 0
            recordByte(pos) = recordAction
            pos += 1
            Dim recordBytes() As Byte = ModulePacket.ConvertShortToArray(recordTime)
            Array.Copy(recordBytes, 0, recordByte, pos, recordBytes.Length)
            pos += recordBytes.Length
            recordByte(pos) = saveFlag
            pos += 1
            recordByte(pos) = sampleRate
            BatchSendMsg(EnumGBMsgDefine.录音开始命令, recordByte, mc, EnumGBIsNeedAck.需要确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdRecordMultiMedia")
        End Try
    End Sub
    ''' <summary>
    ''' Same body as the overload above. It is sent through ClassTerminalManager.SendMsgToTerminal
    ''' with the caller's crcList, not this class's own.
    ''' </summary>
    Public Sub CmdRecordMultiMedia(ByVal terminalid As String, ByVal tm As ClassTerminalManager, ByVal crcList As ClassCrcSendByte, ByVal recordAction As EnumRecordAction, ByVal recordTime As UInt16, ByVal saveFlag As EnumSaveFlag, ByVal sampleRate As EnumSampleRate)
        Try
            Dim recordByte(0 To 4) As Byte
            Dim pos As Integer = 0
            recordByte(pos) = recordAction
            pos += 1
            Dim recordBytes() As Byte = ModulePacket.ConvertShortToArray(recordTime)
            Array.Copy(recordBytes, 0, recordByte, pos, recordBytes.Length)
            pos += recordBytes.Length
            recordByte(pos) = saveFlag
            pos += 1
            recordByte(pos) = sampleRate
            tm.SendMsgToTerminal(EnumGBMsgDefine.录音开始命令, terminalid, recordByte, crcList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdRecordMultiMedia")
        End Try
    End Sub
    ''' <summary>
    ''' Sixteen-byte body: media type, channel, event type, start time, end time, delete flag. The
    ''' fixed size leaves six bytes for each BCD time from ConvertDateToBcd.
    ''' </summary>
    Public Sub CmdStoreMultiMediaDataUpLoad(ByVal terminalid As String, ByVal tm As ClassTerminalManager, ByVal crcList As ClassCrcSendByte, ByVal multiMediaType As EnumMultiMediaType, ByVal channelId As Byte, ByVal actionType As EnumActionType, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal deleteFlag As EnumDeleteFlag)
        Try
            Dim storeBody() As Byte
            Dim pos As Integer = 0
            ReDim storeBody(0 To 15)
            storeBody(pos) = multiMediaType
            pos += 1
            storeBody(pos) = channelId
            pos += 1
            storeBody(pos) = actionType
            pos += 1
            Dim timeBytes() As Byte = ModulePacket.ConvertDateToBcd(startTime)
            Array.Copy(timeBytes, 0, storeBody, pos, timeBytes.Length)
            pos += timeBytes.Length
            timeBytes = ModulePacket.ConvertDateToBcd(endTime)
            Array.Copy(timeBytes, 0, storeBody, pos, timeBytes.Length)
            pos += timeBytes.Length
            storeBody(pos) = deleteFlag
            tm.SendMsgToTerminal(EnumGBMsgDefine.存储多媒体数据上传, terminalid, storeBody, crcList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdStoreMultiMediaDataUpLoad")
        End Try
    End Sub
    ''' <summary>
    ''' Same sixteen-byte body as the terminal-manager overload, sent as a reply on mc's connection
    ''' and needing a reply.
    ''' </summary>
    Public Sub CmdStoreMultiMediaDataUpLoad(ByVal mc As ClassGBMsgContent, ByVal multiMediaType As EnumMultiMediaType, ByVal channelId As Byte, ByVal actionType As EnumActionType, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal deleteFlag As EnumDeleteFlag)
        Try
            Dim storeBody() As Byte
            Dim pos As Integer = 0
            ReDim storeBody(0 To 15)
            storeBody(pos) = multiMediaType
            pos += 1
            storeBody(pos) = channelId
            pos += 1
            storeBody(pos) = actionType
            pos += 1
            Dim timeBytes() As Byte = ModulePacket.ConvertDateToBcd(startTime)
            Array.Copy(timeBytes, 0, storeBody, pos, timeBytes.Length)
            pos += timeBytes.Length
            timeBytes = ModulePacket.ConvertDateToBcd(endTime)
            Array.Copy(timeBytes, 0, storeBody, pos, timeBytes.Length)
            pos += timeBytes.Length
            storeBody(pos) = deleteFlag
            BatchSendMsg(EnumGBMsgDefine.存储多媒体数据上传, storeBody, mc, EnumGBIsNeedAck.需要确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdStoreMultiMediaDataUpLoad")
        End Try
    End Sub
    ''' <summary>
    ''' Routes use 设置路线, which in BatchSendSubMsg sends only the first chunk now and releases the
    ''' rest one per reply. A Nothing body from ToBytes means nothing is sent.
    ''' </summary>
    Public Sub CmdBatchRoadSet(ByVal cr As ClassRoad, ByVal tid As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body() As Byte = cr.ToBytes()
            If Not body Is Nothing Then
                BatchSendMsg(EnumGBMsgDefine.设置路线, tid, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdBatchRoadSet")
        End Try
    End Sub
    ''' <summary>
    ''' The caller picks which delete message is sent through cmd; the body is whatever
    ''' ClassRegionDelete serialises.
    ''' </summary>
    Public Sub CmdBatchRegionDelete(ByVal rd As ClassRegionDelete, ByVal cmd As EnumGBMsgDefine, ByVal tid As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body() As Byte = rd.ToBytes()
            If Not body Is Nothing Then
                BatchSendMsg(cmd, tid, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdRegionDelete")
        End Try
    End Sub
    ''' <summary>
    ''' The region commands differ only in message ID and serialiser. All need a reply, so each
    ''' chunk is cached under its SIM card and serial.
    ''' </summary>
    Public Sub CmdBatchPolyGonRegion(ByVal pr As ClassPolyGon, ByVal tid As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body() As Byte = pr.ToBytes()
            If Not body Is Nothing Then
                BatchSendMsg(EnumGBMsgDefine.设置多边形区域, tid, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdPolyGonRegion")
        End Try
    End Sub
    Public Sub CmdBatchRectangleRegion(ByVal rr As ClassRectangleRegion, ByVal tid As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body() As Byte = rr.ToBytes()
            If Not body Is Nothing Then
                BatchSendMsg(EnumGBMsgDefine.设置矩形区域, tid, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdRectangleRegion")
        End Try
    End Sub
    Public Sub CmdBatchCircleRegion(ByVal cr As ClassCircleRegion, ByVal tid As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body() As Byte = cr.ToBytes()
            If Not body Is Nothing Then
                BatchSendMsg(EnumGBMsgDefine.设置圆形区域, tid, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdCircleRegion")
        End Try
    End Sub
    ''' <summary>
    ''' Fifteen-byte body: media type, channel, event type, start time and end time, each time as
    ''' six BCD bytes.
    ''' </summary>
    Public Sub CmdSavedMultimediaSearch(ByVal terminalId As String, ByVal tm As ClassTerminalManager, ByVal crcList As ClassCrcSendByte, ByVal multiMediaType As EnumMultiMediaType, ByVal channelID As Byte, ByVal actionType As EnumActionType, ByVal startTime As DateTime, ByVal endTime As DateTime)
        Try
            Dim cmdBody(0 To 14) As Byte
            Dim pos As Integer = 0
            cmdBody(pos) = multiMediaType
            pos += 1
            cmdBody(pos) = channelID
            pos += 1
            cmdBody(pos) = actionType
            pos += 1
            Dim timeBytes() As Byte = ModulePacket.ConvertDateToBcd(startTime)
            Array.Copy(timeBytes, 0, cmdBody, pos, timeBytes.Length)
            pos += timeBytes.Length
            timeBytes = ModulePacket.ConvertDateToBcd(endTime)
            Array.Copy(timeBytes, 0, cmdBody, pos, timeBytes.Length)
            pos += timeBytes.Length
            tm.SendMsgToTerminal(EnumGBMsgDefine.存储多媒体数据检索, terminalId, cmdBody, crcList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSavedMultimediaSearch")
        End Try
    End Sub
    ''' <summary>
    ''' Same fifteen-byte search body, sent as a reply on mc's connection and needing a reply.
    ''' </summary>
    Public Sub CmdSavedMultimediaSearch(ByVal mc As ClassGBMsgContent, ByVal multiMediaType As EnumMultiMediaType, ByVal channelID As Byte, ByVal actionType As EnumActionType, ByVal startTime As DateTime, ByVal endTime As DateTime)
        Try
            Dim cmdBody(0 To 14) As Byte
            Dim pos As Integer = 0
            cmdBody(pos) = multiMediaType
            pos += 1
            cmdBody(pos) = channelID
            pos += 1
            cmdBody(pos) = actionType
            pos += 1
            Dim timeBytes() As Byte = ModulePacket.ConvertDateToBcd(startTime)
            Array.Copy(timeBytes, 0, cmdBody, pos, timeBytes.Length)
            pos += timeBytes.Length
            timeBytes = ModulePacket.ConvertDateToBcd(endTime)
            Array.Copy(timeBytes, 0, cmdBody, pos, timeBytes.Length)
            pos += timeBytes.Length
            BatchSendMsg(EnumGBMsgDefine.存储多媒体数据检索, cmdBody, mc, EnumGBIsNeedAck.需要确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSavedMultimediaSearch")
        End Try
    End Sub
    ''' <summary>
    ''' The photo body comes from ClassMultiMediaTakePhoto. The reply is handled in the dispatcher's
    ''' 摄像头立即拍摄命令应答 branch.
    ''' </summary>
    Public Sub CmdTakePhoto(ByVal tid As String, ByVal itcp As TITCP, ByVal tc As ClassMultiMediaTakePhoto, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim cmdBody() As Byte = tc.ToBytes()
            If Not cmdBody Is Nothing Then
                BatchSendMsg(EnumGBMsgDefine.摄像头立即拍摄命令, tid, cmdBody, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTakePhoto")
        End Try
    End Sub
    ''' <summary>
    ''' Strips the 2-byte answered serial, removes it from crcList, and parses the rest as a
    ''' position flagged 需要确认. A body of exactly 30 bytes leaves a 28-byte basic record.
    ''' </summary>
    Public Sub BatchPositionQueryAck(ByVal mc As ClassGBMsgContent, ByVal recBytes() As Byte, ByVal isBatchUpload As Boolean, ByVal oriData As Byte())
        Try
            Dim ackSerialNo As UInt16 = ModulePacket.GetWordFromByte(mc.Msgbody, 0)
            crcList.Remove(ackSerialNo)
            Dim newBody(0 To mc.Msgbody.Length - 2 - 1) As Byte
            Array.Copy(mc.Msgbody, 2, newBody, 0, newBody.Length)
            BatchPosition(newBody, mc, crcList, EnumGBIsNeedAck.需要确认, recBytes, isBatchUpload, mc.MsgID, oriData)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchPositionQueryAck")
        End Try
    End Sub
    ''' <summary>
    ''' Passes the whole body on as 需要确认, with the message's own ID as source command.
    ''' </summary>
    Public Sub BatchPositionNoAck(ByVal mc As ClassGBMsgContent, ByVal recBytes() As Byte, ByVal isBatchUpload As Boolean, ByVal oriData As Byte())
        Try
            BatchPosition(mc.Msgbody, mc, crcList, EnumGBIsNeedAck.需要确认, recBytes, isBatchUpload, mc.MsgID, oriData)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchPositionQueryAck")
        End Try
    End Sub
    ''' <summary>
    ''' A record of exactly 28 bytes is a basic position. Any other length goes to the extended
    ''' parser, which also gets the raw frame and source command. Each event is raised only when its
    ''' parser reports success.
    ''' </summary>
    Public Sub BatchPosition(ByVal body() As Byte, ByVal mc As ClassGBMsgContent, ByVal crcList As ClassCrcSendByte, ByVal isNeedAck As EnumGBIsNeedAck, ByVal recBytes() As Byte, ByVal isBatchUpload As Boolean, ByVal srcCmd As EnumGBMsgDefine, ByVal oriData As Byte())
        Try
            If body.Length = 28 Then
                Dim gps As New ClassGBBasicPositionInfo
                Dim re As Boolean = gps.FromBytes(body, mc.SimCard)
                If re Then
                    RaiseEvent recTerminalBasicPositionInfo(recBytes, gps, mc, isNeedAck, isBatchUpload, body, oriData)
                End If
            Else
                Dim gpsExt As New ClassGBExtPositionInfo
                Dim re As Boolean = gpsExt.GetExtPosition(body, mc.SimCard, recBytes, srcCmd, oriData)
                If re Then
                    RaiseEvent recTerminalExtPositionInfo(recBytes, gpsExt, mc, isNeedAck, isBatchUpload, body)
                End If
            End If
            If isNeedAck = EnumGBIsNeedAck.需要确认 Then
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchPosition" & BitConverter.ToString(oriData))
        End Try
    End Sub
    ''' <summary>
    ''' Sends the registration reply on the connection the registration came from, needing a reply.
    ''' A body that does not serialise is only logged.
    ''' </summary>
    Public Sub TerminalRegisterACK(ByVal mc As ClassGBMsgContent, ByVal track As ClassGBTerminalRegisterAck)
        Try
            Dim body() As Byte = track.ConverteToBytes()
            If Not body Is Nothing Then
                BatchSendMsg(EnumGBMsgDefine.终端注册应答, track.ConverteToBytes(), mc, EnumGBIsNeedAck.需要确认)
            Else
                My.Application.Log.WriteEntry("ClassGBTerminalRegisterAck 信息解析失败")
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "TerminalRegisterACK")
        End Try
    End Sub
    ''' <summary>
    ''' Prefixes the payload with its type byte and sends it without expecting a reply. A 10-byte
    ''' payload goes out as an 11-byte body.
    ''' </summary>
    Public Sub CmdDataDownLoadTransMit(ByVal simcard As String, ByVal itcp As TITCP, ByVal type As EnumDataTransType, ByVal body() As Byte, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim data(0 To body.Length + 1 - 1) As Byte
            Dim pos As Integer = 0
            data(pos) = type
            pos += 1
            Array.Copy(body, 0, data, pos, body.Length)
            BatchSendMsg(EnumGBMsgDefine.数据下行透传, simcard, data, itcp, EnumGBIsNeedAck.不用确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDataDownLoadTransMit")
        End Try
    End Sub
    ''' <summary>
    ''' An empty body still yields one header-only packet, because BatchSendMsg counts at least one
    ''' chunk.
    ''' </summary>
    Public Sub CmdTerminalUnreg(ByVal simCard As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body(0 To 0) As Byte
            Array.Resize(Of Byte)(body, 0)
            BatchSendMsg(EnumGBMsgDefine.终端注销, simCard, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTerminalUnreg")
        End Try
    End Sub
    Public Sub CmdQueryPosition(ByVal simCard As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body(0 To 0) As Byte
            Array.Resize(Of Byte)(body, 0)
            BatchSendMsg(EnumGBMsgDefine.位置信息查询, simCard, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdQueryPosition")
        End Try
    End Sub
    ''' <summary>
    ''' Six-byte body: a 2-byte value (1) from ConvertShortToArray at offset 0, then a 4-byte value
    ''' (30) from ConvertInt32ToArray at offset 2.
    ''' </summary>
    Public Sub CmdPositionTrack(ByVal tid As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim cmdBody(0 To 5) As Byte
            Dim intervalBytes() As Byte = ModulePacket.ConvertShortToArray(1)
            Dim continueBytes() As Byte = ModulePacket.ConvertInt32ToArray(30)
            Array.Copy(intervalBytes, 0, cmdBody, 0, 2)
            Array.Copy(continueBytes, 0, cmdBody, 2, 4)
            BatchSendMsg(EnumGBMsgDefine.临时位置跟踪控制, tid, cmdBody, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdPositionTrack")
        End Try
    End Sub
    ''' <summary>
    ''' Header-only query; the parameter reply is handled in the dispatcher's 查询终端参数应答 branch.
    ''' </summary>
    Public Sub QueryTerminalParameter(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body(0 To 0) As Byte
            Array.Resize(Of Byte)(body, 0)
            BatchSendMsg(EnumGBMsgDefine.查询终端参数, terminalID, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "QueryTerminalParameter")
        End Try
    End Sub
    ''' <summary>
    ''' Each control shortcut sends a one-byte 终端控制 body holding the command, without expecting a
    ''' reply.
    ''' </summary>
    Public Sub CmdTerminalControlOff(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            CmdTerminalControlNormal(terminalID, EnumGBTerminalControlCmd.终端关机, itcp, udpServer, ip, port, EnumGBIsNeedAck.不用确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTerminalOff")
        End Try
    End Sub
    Public Sub CmdTerminalControlReset(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        CmdTerminalControlNormal(terminalID, EnumGBTerminalControlCmd.终端复位, itcp, udpServer, ip, port, EnumGBIsNeedAck.不用确认)
    End Sub
    Public Sub CmdTerminalControlRestoreDefault(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        CmdTerminalControlNormal(terminalID, EnumGBTerminalControlCmd.终端恢复出厂设置, itcp, udpServer, ip, port, EnumGBIsNeedAck.不用确认)
    End Sub
    Public Sub CmdTerminalControlCloseCommunicate(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        CmdTerminalControlNormal(terminalID, EnumGBTerminalControlCmd.关闭数据通信, itcp, udpServer, ip, port, EnumGBIsNeedAck.不用确认)
    End Sub
    Public Sub CmdTerminalControlCloseCommunicateAll(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        CmdTerminalControlNormal(terminalID, EnumGBTerminalControlCmd.关闭所有无线通信, itcp, udpServer, ip, port, EnumGBIsNeedAck.不用确认)
    End Sub
    ''' <summary>
    ''' Wraps the command in a single byte through CmdNormal and sends it to the given TCP
    ''' connection or UDP address.
    ''' </summary>
    Private Sub CmdTerminalControlNormal(ByVal terminalID As String, ByVal cmd As EnumGBTerminalControlCmd, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal isNeedAck As EnumGBIsNeedAck)
        Try
            Dim body() As Byte = CmdNormal(cmd)
            BatchSendMsg(EnumGBMsgDefine.终端控制, terminalID, body, itcp, isNeedAck, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTerminalReset")
        End Try
    End Sub
    ''' <summary>
    ''' The nine-argument call resolves to the private Function overload below, with manufacturer,
    ''' hardware and firmware left as Nothing. The 终端控制 body is sent only if it was built.
    ''' </summary>
    Public Sub CmdTerminalControlUpgrade(ByVal serverIp As String, ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, Optional ByVal tcpPort As UInt16 = 0, Optional ByVal udpPort As UInt16 = 0, Optional ByVal time As UInt16 = 0, Optional ByVal ftpUsername As String = Nothing, Optional ByVal ftpPass As String = Nothing)
        Try
            Dim body() As Byte = CmdTerminalControlUpgrade(serverIp, tcpPort, udpPort, Nothing, Nothing, Nothing, time, ftpUsername, ftpPass)
            If Not body Is Nothing Then
                BatchSendMsg(EnumGBMsgDefine.终端控制, terminalID, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTerminalControlUpgrade")
        End Try
    End Sub
    ''' <summary>
    ''' The body is the single control byte from ClassGBVehicleControl with only the door flag set.
    ''' The reply comes back in 车辆控制应答, which carries a position.
    ''' </summary>
    Public Sub CmdTerminalCut(ByVal cutStatus As ClassGBVehicleControlFlag.车门控制, ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim vc As New ClassGBVehicleControl
            vc.ControlFlag.Door = cutStatus
            Dim body(0 To 0) As Byte
            body(0) = vc.ToByte()
            BatchSendMsg(EnumGBMsgDefine.车辆控制, terminalID, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTerminalCut")
        End Try
    End Sub
    ''' <summary>
    ''' The three information commands serialise their object and send it needing a reply. A Nothing
    ''' body sends nothing.
    ''' </summary>
    Public Sub CmdInformationService(ByVal cis As ClassInformationService, ByVal terminalid As String, ByVal ITCP As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body() As Byte = cis.ToBytes()
            If Not body Is Nothing Then
                BatchSendMsg(EnumGBMsgDefine.信息服务, terminalid, body, ITCP, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdInformationService")
        End Try
    End Sub
    Public Sub CmdInformationDB(ByVal dd As ClassInformationDB, ByVal terminalid As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body() As Byte = dd.ToBytes()
            If Not body Is Nothing Then
                BatchSendMsg(EnumGBMsgDefine.信息点播或取消, terminalid, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdInformationDB")
        End Try
    End Sub
    Public Sub CmdInformationDDMenuSet(ByVal iDDMS As ClassInfomationDDSet, ByVal terminalid As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body() As Byte = iDDMS.ToBytes()
            If Not body Is Nothing Then
                BatchSendMsg(EnumGBMsgDefine.信息点播菜单设置, terminalid, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdInformationDDMenuSet")
        End Try
    End Sub
    ''' <summary>
    ''' Body: 2-byte serial of the question message, then the answer ID. A match is removed from its
    ''' question's answer list and returned. No match returns Nothing, and the partly filled qa is
    ''' returned only after an exception.
    ''' </summary>
    Public Function CmdGetQuestionAnswer(ByVal body() As Byte) As ClassQuestionAnswer
        Dim qa As New ClassQuestionAnswer
        Try
            Dim pos As Integer = 0
            With qa
                Dim seriano As UInt16 = ModulePacket.GetWordFromByte(body, pos)
                pos += 2
                .AnswerID = body(pos)
                Dim index As Integer = 0
                Dim deleteQA As ClassQuestionAnswer = GetQuestionAnswerInQDL(seriano, .AnswerID, index)
                If Not deleteQA Is Nothing Then
                    questionDownloadList(index).QuestionAnswerList.Remove(deleteQA)
                End If
                Return deleteQA
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetQuestionAnswer")
        End Try
        Return qa
    End Function
    ''' <summary>
    ''' Linear search for a question whose SerialNoForAck equals the serial and which holds the
    ''' answer ID. index receives the question's position in questionDownloadList, counting every
    ''' question visited.
    ''' </summary>
    Private Function GetQuestionAnswerInQDL(ByVal serialNo As UInt16, ByVal answerID As Byte, ByRef index As Integer) As ClassQuestionAnswer
        Try
            Dim i As Integer = 0
            Dim qd As ClassQuestionDownload
            For Each qd In questionDownloadList
                If qd.SerialNoForAck = serialNo Then
                    Dim j As Integer
                    j = qd.IsContainsAnswerId(answerID)
                    If j >= 0 Then
                        index = i
                        Return qd.QuestionAnswerList(j)
                    End If
                End If
                i += 1
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetQuestionAnswerInQDL")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Three-byte body: the 2-byte serial, then the ID of the question's first answer. A question
    ''' with an empty answer list throws and is only logged.
    ''' </summary>
    Public Sub CmdQuestionAnswer(ByVal qd As ClassQuestionDownload, ByVal serialNo As UInt16, ByVal terminalid As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim cmdBody(0 To 2) As Byte
            Dim serialNoBytes() As Byte = ModulePacket.ConvertShortToArray(serialNo)
            Array.Copy(serialNoBytes, 0, cmdBody, 0, 2)
            cmdBody(2) = qd.QuestionAnswerList(0).AnswerID
            BatchSendMsg(EnumGBMsgDefine.提问应答, terminalid, cmdBody, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdQuestionAnswer")
        End Try
    End Sub
    ''' <summary>
    ''' The question is stored before sending, so a reply arriving quickly can already be matched by
    ''' GetQuestionAnswerInQDL. A question that does not serialise is neither stored nor sent.
    ''' </summary>
    Public Sub CmdQuestionDownload(ByVal qd As ClassQuestionDownload, ByVal terminalid As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim qdBytes() As Byte = qd.ToBytes()
            If Not qdBytes Is Nothing Then
                Me.questionDownloadList.Add(qd)
                BatchSendMsg(EnumGBMsgDefine.提问下发, terminalid, qdBytes, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdQuestionDownload")
        End Try
    End Sub
    Public Sub CmdEventBatchEvent(ByVal ces As ClassEventSet, ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body() As Byte = ces.Tobytes()
            If Not body Is Nothing Then
                BatchSendMsg(EnumGBMsgDefine.事件设置, terminalID, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdEventBatchEvent1")
        End Try
    End Sub
    ''' <summary>
    ''' Same body as the overload above, sent through the terminal manager with the caller's
    ''' crcList.
    ''' </summary>
    Public Sub CmdEventBatchEvent(ByVal crcList As ClassCrcSendByte, ByVal ces As ClassEventSet, ByVal terminalID As String, ByVal tm As ClassTerminalManager)
        Try
            Dim p() As Byte = ces.Tobytes()
            If Not p Is Nothing Then
                tm.SendMsgToTerminal(EnumGBMsgDefine.事件设置, terminalID, p, crcList)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdEventBatchEvent")
        End Try
    End Sub
    ''' <summary>
    ''' A one-byte body of 0 is sent as the whole 事件设置 body, with nothing after it.
    ''' </summary>
    Public Sub CmdEventDeleteAllEvent(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim p(0) As Byte
            p(0) = 0
            BatchSendMsg(EnumGBMsgDefine.事件设置, terminalID, p, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdEventDeleteAllEvent")
        End Try
    End Sub
    Public Sub CmdEventDeleteAllEvent(ByVal terminalID As String, ByVal tm As ClassTerminalManager, ByVal crcList As ClassCrcSendByte)
        Try
            Dim p(0) As Byte
            p(0) = 0
            tm.SendMsgToTerminal(EnumGBMsgDefine.事件设置, terminalID, p, crcList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdEventDeleteAllEvent")
        End Try
    End Sub
    ''' <summary>
    ''' Serialised text message, sent needing a reply; a Nothing body sends nothing.
    ''' </summary>
    Public Sub CmdSendTextMsgToTerminal(ByVal txtMsg As ClassTextMsg, ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            Dim body() As Byte = txtMsg.ToBytes()
            If Not body Is Nothing Then
                BatchSendMsg(EnumGBMsgDefine.文本信息下发, terminalID, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSendMsgToTerminal")
        End Try
    End Sub
    ''' <summary>
    ''' AMBE broadcast chunks keyed by a pair of terminal ID and chunk index. KeyValuePair compares
    ''' by content, so a newly built pair finds the stored chunk. The Hashtable indexer yields
    ''' Nothing for a missing key.
    ''' </summary>
    Private voiceAdvMsgHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' TTS broadcast pieces in queue order, possibly for several terminals. The first entry with a
    ''' terminal's ID is that terminal's current piece.
    ''' </summary>
    Private voiceAdvMsgHashTTS As New List(Of KeyValuePair(Of String, Byte()))
    ''' <summary>
    ''' Returns the first queued piece for the terminal, or a pair with a Nothing value when it has
    ''' none, so callers test Value instead of catching.
    ''' </summary>
    Private Function GetKVFromHashTTS(ByVal tid As String) As KeyValuePair(Of String, Byte())
        For Each kvp As KeyValuePair(Of String, Byte()) In voiceAdvMsgHashTTS
            If kvp.Key = tid Then
                Return kvp
            End If
        Next
        Return New KeyValuePair(Of String, Byte())(tid, Nothing)
    End Function
    ''' <summary>
    ''' On success, removes the terminal's current piece and sends its next one, if any. Failure and
    ''' message-error results are only logged. The Count test covers all terminals, so the done
    ''' message appears only when the whole list is empty.
    ''' </summary>
    Public Sub CmdSendAdvMsgToTerminalTTS(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal ackIndex As Byte, ByVal result As EnumACKResult)
        If voiceAdvMsgHashTTS.Count > 0 Then
            Select Case result
                Case EnumACKResult.成功_确认
                    Dim kvp As KeyValuePair(Of String, Byte()) = GetKVFromHashTTS(terminalID)
                    If Not kvp.Value Is Nothing Then
                        voiceAdvMsgHashTTS.Remove(kvp)
                        kvp = GetKVFromHashTTS(terminalID)
                        If Not kvp.Value Is Nothing Then
                            BatchSendMsg(EnumGBMsgDefine.信息播报下发, terminalID, kvp.Value, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
                            My.Application.Log.WriteEntry(String.Format("终端{0}的确认{1}，发送下一包{2}", terminalID, ackIndex - 1, ackIndex))
                        End If
                    End If
                Case EnumACKResult.失败
                    My.Application.Log.WriteEntry(String.Format("终端{0}的确认{1}，失败，重发{2}", terminalID, ackIndex, 0))
                Case EnumACKResult.消息有误
                    My.Application.Log.WriteEntry(String.Format("终端{0}的确认{1}，消息有误:{2}", terminalID, ackIndex, 0))
            End Select
        Else
            My.Application.Log.WriteEntry(String.Format("终端{0}的确认{1}，已发完", terminalID, ackIndex))
        End If
    End Sub
    Public Sub CmdSendAdvMsgToTerminal(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal ackIndex As Byte, ByVal result As EnumACKResult)
        ' Proceeds only while chunk ackIndex of this terminal is still stored.
        If voiceAdvMsgHash.ContainsKey(New KeyValuePair(Of String, Byte)(terminalID, ackIndex)) Then
            ' On success, chunk ackIndex is removed and chunk ackIndex + 1 is sent if stored; with
            ' chunks 0 to 2, a reply for 0 sends 1. On failure the same chunk is sent again. On a
            ' message error the chunk is only logged.
            Select Case result
                Case EnumACKResult.成功_确认
                    voiceAdvMsgHash.Remove(New KeyValuePair(Of String, Byte)(terminalID, ackIndex))
                    ackIndex += 1
                    Dim body() As Byte = voiceAdvMsgHash(New KeyValuePair(Of String, Byte)(terminalID, ackIndex))
                    If Not body Is Nothing Then
                        BatchSendMsg(EnumGBMsgDefine.信息播报下发, terminalID, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
                        My.Application.Log.WriteEntry(String.Format("终端{0}的确认{1}，发送下一包{2}", terminalID, ackIndex - 1, ackIndex))
                    End If
                Case EnumACKResult.失败
                    Dim body() As Byte = voiceAdvMsgHash(New KeyValuePair(Of String, Byte)(terminalID, ackIndex))
                    If Not body Is Nothing Then
                        BatchSendMsg(EnumGBMsgDefine.信息播报下发, terminalID, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
                        My.Application.Log.WriteEntry(String.Format("终端{0}的确认{1}，失败，重发{2}", terminalID, ackIndex, BitConverter.ToString(body)))
                    End If
                Case EnumACKResult.消息有误
                    Dim body() As Byte = voiceAdvMsgHash(New KeyValuePair(Of String, Byte)(terminalID, ackIndex))
                    If Not body Is Nothing Then
                        My.Application.Log.WriteEntry(String.Format("终端{0}的确认{1}，消息有误:{2}", terminalID, ackIndex, BitConverter.ToString(body)))
                    End If
            End Select
        Else
            My.Application.Log.WriteEntry(String.Format("终端{0}的确认{1}，已发完", terminalID, ackIndex))
        End If
    End Sub
    ''' <summary>
    ''' Builds and starts a broadcast. AMBE and TTS content is stored as several pieces, and only
    ''' the first is sent; each later piece goes out when the terminal confirms the one before,
    ''' through the 信息播报确认 branch. 提示信息 goes out at once as a single packet.
    ''' </summary>
    Public Sub CmdSendAdvMsgToTerminal(ByVal advType As EnumAdvType, ByVal advContentStr As String, ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal advProperty As String)
        Try
            Select Case advType
                Case EnumAdvType.AMBE格式
                    Dim p() As Byte = System.Text.Encoding.UTF8.GetBytes(advContentStr)
                    ' Each 600-byte block becomes a body of type, block count, block index, 2-byte
                    ' length and data. The count and index are single bytes.
                    Dim blocks As ArrayList = ModuleFuctions.SplitArrayToBlocks(p, 600)
                    Dim i As Byte = 0
                    While i < blocks.Count
                        Dim tmp() As Byte = blocks(i)
                        Dim body(0 To tmp.Length + 1 + 1 + 1 + 1 - 1) As Byte
                        Dim pos As Integer = 0
                        body(pos) = advType
                        pos += 1
                        body(pos) = blocks.Count
                        pos += 1
                        body(pos) = i
                        pos += 1
                        Dim lengthByte() As Byte = ModulePacket.ConvertShortToArray(tmp.Length)
                        Array.Copy(lengthByte, 0, body, pos, lengthByte.Length)
                        pos += lengthByte.Length
                        Array.Copy(tmp, 0, body, pos, tmp.Length)
                        ' Hashtable.Add throws on a duplicate key. A second AMBE broadcast to a
                        ' terminal whose chunks are still stored fails here, and the error is only
                        ' logged.
                        voiceAdvMsgHash.Add(New KeyValuePair(Of String, Byte)(terminalID, i), body)
                        i += 1
                    End While
                    Dim ackIndex As Byte = 0
                    Dim fileBytes() As Byte = voiceAdvMsgHash(New KeyValuePair(Of String, Byte)(terminalID, ackIndex))
                    Dim overage() As Byte = New Byte() {}
                    If Not fileBytes Is Nothing Then
                        Dim lastLength As Integer = fileBytes.Length
                        Array.Resize(Of Byte)(fileBytes, fileBytes.Length + overage.Length)
                        Array.Copy(overage, 0, fileBytes, lastLength, overage.Length)
                        BatchSendMsg(EnumGBMsgDefine.信息播报下发, terminalID, fileBytes, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
                    End If
                    Exit Select
                Case EnumAdvType.TTS格式

                    Dim i As Integer = 0
                    ' Each comma-separated piece is its own TTS packet, GB2312-encoded, with block
                    ' count 1 and index 0. Its position in the list is added as a 存储位置 extension,
                    ' so three pieces carry 0, 1 and 2.
                    Dim strs() As String = advContentStr.Split(",")
                    Dim str As String
                    For Each str In strs
                        Dim body() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(str)
                        Dim tmpBody(0 To body.Length + 1 + 1 + 2 + 1 - 1) As Byte
                        Dim pos As Integer = 0
                        tmpBody(pos) = advType
                        pos += 1
                        tmpBody(pos) = 1
                        pos += 1
                        tmpBody(pos) = 0
                        pos += 1
                        Dim lengthByte() As Byte = ModulePacket.ConvertShortToArray(body.Length)
                        Array.Copy(lengthByte, 0, tmpBody, pos, lengthByte.Length)
                        pos += lengthByte.Length
                        Array.Copy(body, 0, tmpBody, pos, body.Length)
                        pos += body.Length
                        '根据advProperty添加tts包头过滤使用语音还是文本
                        ' Byte[4N+)	附加信息段	play tag	1	Byte
                        'len[1]	1	Byte	表示后面的数据长度
                        'tag[2]	2	Byte	表示具体的tag值
                        'fpvalue[n]	 -	Byte	具体值
                        Dim advPropertyStrs() As String = advProperty.Split(",")
                        Dim advExtByteTotal() As Byte = New Byte() {}
                        Dim extBytes() As Byte = GetAdvExtinfo(EnumAdvExtProperty.存储位置, i)
                        Dim lastLength As Integer = advExtByteTotal.Length
                        Array.Resize(Of Byte)(advExtByteTotal, advExtByteTotal.Length + extBytes.Length)
                        Array.Copy(extBytes, 0, advExtByteTotal, lastLength, extBytes.Length)
                        ' The body is grown by the extension length and the extension is copied
                        ' where the text ended. The packet is complete before it is queued.
                        Array.Resize(Of Byte)(tmpBody, tmpBody.Length + advExtByteTotal.Length)
                        Array.Copy(advExtByteTotal, 0, tmpBody, pos, advExtByteTotal.Length)
                        Me.voiceAdvMsgHashTTS.Add(New KeyValuePair(Of String, Byte())(terminalID, tmpBody))
                        i += 1
                    Next
                    Dim ackIndex As Byte = 0
                    Dim kvp As KeyValuePair(Of String, Byte()) = GetKVFromHashTTS(terminalID)
                    If Not kvp.Value Is Nothing Then
                        BatchSendMsg(EnumGBMsgDefine.信息播报下发, terminalID, kvp.Value, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
                    End If
                Case EnumAdvType.提示信息
                    Dim body() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(advContentStr)
                    Dim tmpBody(0 To body.Length + 1 + 1 + 2 + 1 - 1) As Byte
                    Dim pos As Integer = 0
                    tmpBody(pos) = advType
                    pos += 1
                    tmpBody(pos) = 1
                    pos += 1
                    tmpBody(pos) = 0
                    pos += 1
                    Dim lengthByte() As Byte = ModulePacket.ConvertShortToArray(body.Length)
                    Array.Copy(lengthByte, 0, tmpBody, pos, lengthByte.Length)
                    pos += lengthByte.Length
                    Array.Copy(body, 0, tmpBody, pos, body.Length)
                    pos += body.Length
                    ' advProperty must hold at least two comma-separated numbers, the interval
                    ' first and the count second. Missing or non-numeric parts throw and are only
                    ' logged.
                    Dim advPropertyStrs() As String = advProperty.Split(",")
                    Dim advExtByteTotal() As Byte = New Byte() {}
                    Dim lastLength As Integer = 0
                    lengthByte = GetAdvExtinfo(EnumAdvExtProperty.提示信息播放间隔, advPropertyStrs(0))
                    Array.Resize(Of Byte)(advExtByteTotal, advExtByteTotal.Length + lengthByte.Length)
                    Array.Copy(lengthByte, 0, advExtByteTotal, lastLength, lengthByte.Length)
                    lastLength += lengthByte.Length

                    lengthByte = GetAdvExtinfo(EnumAdvExtProperty.提示信息播放次数, advPropertyStrs(1))
                    Array.Resize(Of Byte)(advExtByteTotal, advExtByteTotal.Length + lengthByte.Length)
                    Array.Copy(lengthByte, 0, advExtByteTotal, lastLength, lengthByte.Length)

                    Array.Resize(Of Byte)(tmpBody, tmpBody.Length + advExtByteTotal.Length)
                    Array.Copy(advExtByteTotal, 0, tmpBody, pos, advExtByteTotal.Length)
                    If Not tmpBody Is Nothing Then
                        BatchSendMsg(EnumGBMsgDefine.信息播报下发, terminalID, tmpBody, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
                    End If
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSendAdvMsgToTerminal")
        End Try
    End Sub
    ''' <summary>
    ''' Builds one extension block: type byte, length byte, value. 存储位置 with 3 gives [type, 01, 03].
    ''' The two 提示信息 types give four bytes with a 2-byte value. Any other type returns just the type
    ''' byte.
    ''' </summary>
    Public Function GetAdvExtinfo(ByVal advExtType As EnumAdvExtProperty, ByVal extValue As Integer) As Byte()
        Dim result() As Byte = New Byte() {advExtType}
        Dim pos As Integer = 0
        Select Case advExtType
            Case EnumAdvExtProperty.存储位置
                Array.Resize(Of Byte)(result, 3)
                result(pos) = advExtType
                pos += 1
                result(pos) = 1
                pos += 1
                ' The value is converted to one byte, so 存储位置 values must lie in 0 to 255.
                result(pos) = extValue
            Case EnumAdvExtProperty.提示信息播放间隔
                Array.Resize(Of Byte)(result, 4)
                result(pos) = advExtType
                pos += 1
                result(pos) = 2
                pos += 1
                Dim intervalByte() As Byte = ModulePacket.ConvertShortToArray(extValue)
                Array.Copy(intervalByte, 0, result, pos, intervalByte.Length)
            Case EnumAdvExtProperty.提示信息播放次数
                Array.Resize(Of Byte)(result, 4)
                result(pos) = advExtType
                pos += 1
                result(pos) = 2
                pos += 1
                Dim countByte() As Byte = ModulePacket.ConvertShortToArray(extValue)
                Array.Copy(countByte, 0, result, pos, countByte.Length)
        End Select
        Return result
    End Function
    ''' <summary>
    ''' Fills a ClassGBTerminalControl for 无线升级, putting serverIp in both the URL and the address
    ''' and leaving the dial fields empty. Returns its ToBytes result, or Nothing if building fails.
    ''' </summary>
    Private Function CmdTerminalControlUpgrade(ByVal serverIp As String, Optional ByVal tcpPort As UInt16 = 0, Optional ByVal udpPort As UInt16 = 0, Optional ByVal manuID As String = Nothing, Optional ByVal hdVer As String = Nothing, Optional ByVal firmVer As String = Nothing, Optional ByVal time As UInt16 = 0, Optional ByVal ftpUserName As String = Nothing, Optional ByVal ftpPass As String = Nothing) As Array
        Try
            Dim tc As New ClassGBTerminalControl
            With tc
                .URL地址 = serverIp
                .拨号点名称 = Nothing
                .拨号用户名 = Nothing
                .拨号密码 = Nothing
                .地址 = serverIp
                If tcpPort = 0 Then
                    .TCP端口 = 0
                Else
                    .TCP端口 = tcpPort
                End If
                If udpPort = 0 Then
                    .UDP端口 = 0
                Else
                    .UDP端口 = udpPort
                End If
                .制造商ID = manuID
                .硬件版本 = hdVer
                .固件版本 = firmVer
                If time = 0 Then
                    .连接到指定服务器时限 = 0
                Else
                    .连接到指定服务器时限 = time
                End If
                .FtpUserName = ftpUserName
                .FtpPass = ftpPass
            End With
            Return tc.ToBytes(EnumGBTerminalControlCmd.无线升级)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTerminalControlUpgrade")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Only builds the 控制终端连接指定服务器 body from the given settings. The caller must send it, for
    ''' example with BatchSendMsg and 终端控制.
    ''' </summary>
    Public Function CmdTerminalControlConnectToServer(ByVal serverMode As ClassGBTerminalControl.连接控制Enum, Optional ByVal pwd As String = Nothing, Optional ByVal apn As String = Nothing, Optional ByVal dialName As String = Nothing, Optional ByVal dialPwd As String = Nothing, Optional ByVal serverIp As String = Nothing, Optional ByVal tcpPort As UInt16 = 0, Optional ByVal udpPort As UInt16 = 0, Optional ByVal time As UInt16 = 0) As Array
        Try
            Dim tc As New ClassGBTerminalControl
            With tc
                .连接控制 = serverMode
                .监控平台鉴权码 = pwd
                .拨号点名称 = apn
                .拨号密码 = dialPwd
                .拨号用户名 = dialName
                .地址 = serverIp
                .TCP端口 = tcpPort
                .UDP端口 = udpPort
                .连接到指定服务器时限 = time
            End With
            Return tc.ToBytes(EnumGBTerminalControlCmd.控制终端连接指定服务器)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTerminalControlConnectToServer")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns, without sending, byte 2 followed by the GBK text of EnumUpdateModule.传感器's numeric
    ''' value and a semicolon, because &amp; turns the enum into its number.
    ''' </summary>
    Public Function CmdConnectToServer() As Array
        Dim p As String = EnumUpdateModule.传感器 & ";"
        Dim RecBytes() As Byte = System.Text.Encoding.GetEncoding("GBK").GetBytes(p)
        Dim f(0 To RecBytes.Length) As Byte
        Dim pos As Integer = 0
        f(pos) = 2
        pos += 1
        Array.Copy(RecBytes, 0, f, pos, RecBytes.Length)
        Return f
    End Function
    ''' <summary>
    ''' Sent through the terminal manager with the caller's crcList. A phone book that does not
    ''' serialise only leaves a log entry.
    ''' </summary>
    Public Sub CmdTelePhoneBookSet(ByVal tPBS As ClassTelePhoneBookSet, ByVal terminalID As String, ByVal tm As ClassTerminalManager, ByVal crcList As ClassCrcSendByte)
        Try
            Dim body() As Byte = tPBS.ToBytes()
            If Not body Is Nothing Then
                tm.SendMsgToTerminal(EnumGBMsgDefine.设置电话本, terminalID, body, crcList)
            Else
                My.Application.Log.WriteEntry("EnumGBMsgDefine.设置电话本 is nothing")
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTelePhoneBookSet")
        End Try
    End Sub
    Public Sub CmdTelephoneCallBack(ByVal terminalID As String, ByVal callType As ClassTelephoneCallBack.CallType, ByVal phoneNum As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            ' Numbers longer than 20 characters are cut to their first 20.
            If phoneNum.Length > 20 Then
                phoneNum = Left(phoneNum, 20)
            End If
            ' The body is sized from the character count. The copy below therefore needs
            ' ConvertStringToArray to return no more bytes than the number has characters.
            Dim body(0 To 1 + phoneNum.Length - 1) As Byte
            Dim pos As Integer = 0
            body(pos) = callType
            pos += 1
            Dim phoneBytes() As Byte = ModulePacket.ConvertStringToArray(phoneNum)
            Array.Copy(phoneBytes, 0, body, pos, phoneBytes.Length)
            pos += phoneBytes.Length
            BatchSendMsg(EnumGBMsgDefine.电话回拨, terminalID, body, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTelephoneCallBack")
        End Try
    End Sub
    ''' <summary>
    ''' One-byte control body holding the command's value, shared by all the control shortcuts.
    ''' </summary>
    Private Function CmdNormal(ByVal cmd As EnumGBTerminalControlCmd) As Array
        Try
            Dim p(0) As Byte
            p(0) = cmd
            Return p
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdNormal")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The parameter manager builds the body with this class's crcList. Query and set differ only
    ''' in the message ID they send.
    ''' </summary>
    Public Sub CmdSendTerminalParameterQuery(ByVal terminalID As String, ByVal itcp As TITCP, ByVal tm As ClassGBTerminalParameterManager, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            BatchSendMsg(EnumGBMsgDefine.查询终端参数, terminalID, tm.GetTerminalParameterForSend(terminalID, crcList), itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalParameterQuery")
        End Try
    End Sub
    Public Sub CmdSendTerminalParameterSet(ByVal terminalID As String, ByVal itcp As TITCP, ByVal tm As ClassGBTerminalParameterManager, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            BatchSendMsg(EnumGBMsgDefine.设置终端参数, terminalID, tm.GetTerminalParameterForSend(terminalID, crcList), itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalParameterSet")
        End Try
    End Sub
    Public Sub CmdSendTerminalVoiceParaQuery(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        '语播参数查询 0x81
        '语播开关控制 0x88
        '修改频道号 0x82
        '修改远程服务器IP 地址 0x83
        'MMI通话锁定 0x84
        '监听频道控制0x85 
        Try
            ' The body is only the sub-command byte; the reply is parsed in the dispatcher's
            ' 对讲协议上传 branch.
            Dim voiceBody(0) As Byte
            Array.Resize(voiceBody, 1)
            Dim pos As Integer = 0
            voiceBody(pos) = EnumVoiceSubCmd.获取终端对讲信息
            BatchSendMsg(EnumGBMsgDefine.对讲协议下发, terminalID, voiceBody, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVoiceParaQuery")
        End Try
    End Sub
    ''' <summary>
    ''' Two bytes: sub-command, then the open or close mode.
    ''' </summary>
    Public Sub CmdSendTerminalVoiceOpenClose(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal oc As EnumVoiceOpenCloseMode)
        Try
            Dim voiceBody(0 To 1) As Byte
            Dim pos As Integer = 0
            voiceBody(pos) = EnumVoiceSubCmd.关闭_开启对讲功能
            pos += 1
            voiceBody(pos) = oc
            BatchSendMsg(EnumGBMsgDefine.对讲协议下发, terminalID, voiceBody, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVoiceOpenClose")
        End Try
    End Sub
    ''' <summary>
    ''' Two bytes: sub-command, then the new talk channel.
    ''' </summary>
    Public Sub CmdSendTerminalVoiceModifyChannelid(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal channelId As Byte)
        Try
            Dim voiceBody(0) As Byte
            Array.Resize(voiceBody, 2)
            Dim pos As Integer = 0
            voiceBody(pos) = EnumVoiceSubCmd.修改终端对讲频道
            pos += 1
            voiceBody(pos) = channelId
            BatchSendMsg(EnumGBMsgDefine.对讲协议下发, terminalID, voiceBody, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVoiceModifyChannelid")
        End Try
    End Sub
    ''' <summary>
    ''' Body: sub-command, host length, ASCII host, 2-byte port. A 12-character host gives 2 + 12 +
    ''' 2 = 16 bytes. The ASCII encoder writes one byte per character, so the length byte matches
    ''' the text.
    ''' </summary>
    Public Sub CmdSendTerminalVoiceModifyIp(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal voiceIp As String, ByVal voicePort As UInt16)
        Try
            Dim voiceBody(0) As Byte
            voiceIp = Trim(voiceIp)
            Dim voiceLength As Integer = 2 + voiceIp.Length + 2
            Array.Resize(voiceBody, voiceLength)
            Dim pos As Integer = 0
            voiceBody(pos) = EnumVoiceSubCmd.修改对讲服务器地址
            pos += 1
            voiceBody(pos) = voiceIp.Length
            pos += 1
            Dim voiceIpByte() As Byte = System.Text.Encoding.ASCII.GetBytes(voiceIp)
            Array.Copy(voiceIpByte, 0, voiceBody, pos, voiceIpByte.Length)
            pos += voiceIpByte.Length
            voiceIpByte = ModulePacket.ConvertShortToArray(voicePort)
            Array.Copy(voiceIpByte, 0, voiceBody, pos, voiceIpByte.Length)
            pos += voiceIpByte.Length
            BatchSendMsg(EnumGBMsgDefine.对讲协议下发, terminalID, voiceBody, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVoiceModifyIp")
        End Try
    End Sub
    ''' <summary>
    ''' Two bytes: sub-command, then 1 to lock or 0 to unlock.
    ''' </summary>
    Public Sub CmdSendTerminalVoiceChannelLock(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal isLockIt As Boolean)
        Try
            Dim voiceBody(0) As Byte
            Array.Resize(voiceBody, 1 + 1)
            Dim pos As Integer = 0
            voiceBody(pos) = EnumVoiceSubCmd.修改终端频道锁定状态
            pos += 1
            voiceBody(pos) = IIf(isLockIt, 1, 0)
            BatchSendMsg(EnumGBMsgDefine.对讲协议下发, terminalID, voiceBody, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVoiceChannelLock")
        End Try
    End Sub
    ''' <summary>
    ''' Two bytes: sub-command, then the new listen channel.
    ''' </summary>
    Public Sub CmdSendTerminalModifyVoiceListenChannel(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal channelId As Byte)
        Try
            Dim voiceBody(0) As Byte
            Array.Resize(voiceBody, 2)
            Dim pos As Integer = 0
            voiceBody(pos) = EnumVoiceSubCmd.修改终端监听频道
            pos += 1
            voiceBody(pos) = channelId
            BatchSendMsg(EnumGBMsgDefine.对讲协议下发, terminalID, voiceBody, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalModifyVoiceListenChannel")
        End Try
    End Sub
    ''' <summary>
    ''' Forwards a fully reassembled multimedia upload to subscribers unchanged.
    ''' </summary>
    Private Sub multiMediaManager_recEntirePacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData) Handles multiMediaManager.recEntirePacket
        Try
            RaiseEvent recTerminalMultiMediaEntirePacket(o, mmd)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "multiMediaManager_recEntirePacket")
        End Try
    End Sub
    ''' <summary>
    ''' Sends the reply for 多媒体事件信息上传 with the message's own serial before raising the event, so a
    ''' failing handler does not hold back the terminal's reply.
    ''' </summary>
    Private Sub multiMediaManager_recMsgPacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData, ByVal mc As ClassGBMsgContent) Handles multiMediaManager.recMsgPacket
        Try
            SendNormalACKToTerminal(mc, mc.SerialNo, EnumGBMsgDefine.多媒体事件信息上传, EnumACKResult.成功_确认)
            RaiseEvent recTerminalMultiMediaMsgUpload(o, mmd.ToString, mc)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "multiMediaManager_recMsgPacket")
        End Try
    End Sub
    ''' <summary>
    ''' The manager supplies the list of chunks it still needs. That list goes back to the terminal
    ''' on the original connection as the 多媒体数据上传应答 body, without expecting a reply.
    ''' </summary>
    Private Sub multiMediaManager_recNeedResendPacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData, ByVal resendArray As Array) Handles multiMediaManager.recNeedResendPacket
        Try
            BatchSendMsg(EnumGBMsgDefine.多媒体数据上传应答, resendArray, mmd.MsgContent, EnumGBIsNeedAck.不用确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "multiMediaManager_recNeedResendPacket")
        End Try
    End Sub
    ''' <summary>
    ''' Forwards photo data together with its position record and the message header.
    ''' </summary>
    Private Sub multiMediaManager_recPhotoDataPacket(ByVal o As Object, ByVal mmb As ClassGBMultiMediaBasic, ByVal mc As ClassGBMsgContent, ByVal gpsData As ClassGBBasicPositionInfo, ByVal mmd As ClassGBMultiMediaData) Handles multiMediaManager.recPhotoDataPacket
        RaiseEvent recTerminalPhotoPacket(o, mmb, mc, gpsData, mmd)
    End Sub
End Class
End Namespace
