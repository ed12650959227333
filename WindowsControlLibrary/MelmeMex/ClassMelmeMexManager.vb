Imports System.Threading
Imports WindowsControlLibrary.GBPlatform

Namespace MelmeMex
Public Class ClassMelmeMexManager
    Private Enum EnumNormalHeadFlag
        TerminalHeadFlag = &H7E '服务器到终端封包数据
        TerminalReplaceFlag = &H7D
        PlatFormHeadFlag = &H24
        PlatFormReplaceFlag = &H7C
        ClientHeadFlag = &H23
        ClientReplaceFlag = &H22
    End Enum
    ''' <summary>
    ''' The frame delimiter and escape byte used by GetEscapeBasicPacket for every outgoing packet
    ''' built by GetSendData and GetClientServerSendData. Only the terminal pair from
    ''' EnumNormalHeadFlag is used, so changing these two fields changes the framing of all sent
    ''' data.
    ''' </summary>
    Private headFlag As Byte = EnumNormalHeadFlag.TerminalHeadFlag
    Private replaceFlag As Byte = EnumNormalHeadFlag.TerminalReplaceFlag

    Private pHead() As Byte = New Byte() {&H7E}
    Private pEnd() As Byte = New Byte() {&H7E}

    ''' <summary>
    ''' Raw bytes from BatchRecData go into this packet manager. It raises RecEntireData with one
    ''' complete frame at a time, and entirePacket_RecEntireData below handles each frame.
    ''' </summary>
    Private WithEvents entirePacket As New ClassGBTerminalPacketManager
    ''' <summary>
    ''' A counter shared by all senders. It is only changed through Interlocked.Increment in
    ''' GetSerialNo, so calls from several threads never get the same increment.
    ''' </summary>
    Private serialNo As Integer = 0

    ''' <summary>
    ''' When True, GetSendData logs every packet it builds successfully. GetClientServerSendData
    ''' does not check this flag.
    ''' </summary>
    Private writeFile As Boolean


    Public Sub New(ByVal wr As Boolean)
        writeFile = wr
    End Sub


    ''' <summary>
    ''' The masked, wrapped counter is folded into 0..65530. For example, a counter value of 65531
    ''' gives 0 and 65532 gives 1. Once the Integer wraps to Int32.MinValue, the mask turns it into
    ''' 0, so the result is never negative.
    ''' </summary>
    Public Function GetSerialNo() As UInt16
        Dim v As Integer = System.Threading.Interlocked.Increment(serialNo) And &H7FFFFFFF
        Return CType(v Mod 65531, UInt16)
    End Function

    ''' <summary>
    ''' Reinterprets the two bytes of an unsigned value as signed without range checking. For
    ''' example, 65530 becomes -6 and 40000 becomes -25536. This lets GetSerialNo results be passed
    ''' to the Int16 serial parameters of the client-server builders.
    ''' </summary>
    Friend Shared Function ToInt16Bits(ByVal v As UInt16) As Int16
        Return BitConverter.ToInt16(BitConverter.GetBytes(v), 0)
    End Function

    ''' <summary>
    ''' Only forwards the data. The itcp and trackManager passed here come back unchanged in
    ''' RecEntireData, so replies are sent on the connection the data arrived on.
    ''' </summary>
    Public Sub BatchRecData(ByVal data() As Byte, ByVal itcp As TITCP, ByVal para As Object, ByVal trackManager As ClassTrackTidManager)
        entirePacket.BatchRecDataPara(data, itcp, para, trackManager)
    End Sub

    '登录请求
    Public Event LoginRequestEvent(ByVal sender As Object, ByVal msgBody As ClassMelmeMexMsgBody, ByVal itcp As TITCP, ByVal reqLoginIp As String, ByVal reqLoginPort As Integer, ByVal logMode As EnumTerminalLoginMode, ByVal recBytes() As Byte, ByVal imsi As String)
    '时间同步请求
    Public Event TimeRequestEvent(ByVal sender As Object, ByVal msgBody As ClassMelmeMexMsgBody, ByVal itcp As TITCP, ByVal reqTimeReason As EnumMelmeMexTimeRequestReason, ByVal recBytes() As Byte)
    '执行结果上报
    Public Event ExcuteResultEvent(ByVal sender As Object, ByVal msgBody As ClassMelmeMexMsgBody, ByVal itcp As TITCP, ByVal ackMsgID As EnumMelmeMexDownloadMsgID, ByVal ackResult As EnumMelmeMexCmdResult, ByVal extContent As Byte, ByVal recBytes() As Byte, ByVal ackSerialNo As UInt16)
    '状态上报
    Public Event StateUploadEvent(ByVal sender As Object, ByVal msgBody As ClassMelmeMexMsgBody, ByVal itcp As TITCP, ByVal deviceTime As Date, ByVal workModeState As Byte, ByVal deviceState As Int16, ByVal alertState As Int16, ByVal controlerID As Byte, ByVal uploadReason As EnumMelmeMexUploadReason, ByVal recBytes() As Byte)
    Private WithEvents photoManager As New ClassPhotoManager
    Public Event RecPhotoData(ByVal sender As Object, ByVal mc As ClassMelmeMexMsgBody, ByVal photoData() As Byte, ByVal index As Integer, ByVal total As Integer, ByVal tid As String)


    ''' <summary>
    ''' Handles one whole frame in this layout: a 4-byte key (pass) in clear, then a body encrypted
    ''' with that key, then a trailing XOR check byte. The frame is dropped if the check fails or
    ''' ClassMelmeMexMsgBody.FromBytes rejects the body. Otherwise the frame is tracked, then
    ''' decoded by MsgID, then RecData is raised. Any exception, such as a body shorter than its
    ''' case reads, is logged and stops processing before RecData.
    ''' </summary>
    Private Sub entirePacket_RecEntireData(ByVal sender As Object, ByVal recBytes() As Byte, ByVal itcp As TITCP, ByVal trackManager As ClassTrackTidManager, ByVal oriData() As Byte) Handles entirePacket.RecEntireData
        Try
            If recBytes.Length = 0 Then Exit Sub
            Dim recXor As Byte = recBytes(recBytes.Length - 1)
            ' The last byte is compared with GetXorCrcLastIsCrc's result over the whole array. On
            ' a mismatch, the frame is logged as hex and ignored.
            Dim testXor As Byte = GetXorCrcLastIsCrc(recBytes)
            If recXor <> testXor Then
                My.Application.Log.WriteEntry(String.Format("校验码不对:recXor:{0},testXor:{1},recBytes:{2}", recXor, testXor, BitConverter.ToString(recBytes)))
                Exit Sub
            End If
            Dim pos As Integer = 0
            Dim pass As UInt64 = GetUInt32FromByteArray(recBytes, pos)
            pos += 4
            ' The upper bound Length-6 gives Length-5 elements, leaving out the 4-byte key and the
            ' check byte. For example, a 30-byte frame yields 25 body bytes, taken from indexes 4
            ' to 28.
            Dim body(recBytes.Length - 1 - 5) As Byte
            Array.Copy(recBytes, pos, body, 0, body.Length)
            ' encrype XORs with a keystream that depends only on the key and the byte position, so
            ' the same call that encrypts on the sending side decrypts here.
            body = encrype(pass, body)

            Dim mc As New ClassMelmeMexMsgBody()
            Dim re As Boolean = mc.FromBytes(body)
            If re = False Then
                Exit Sub
            End If

            ' Tracking happens only for frames that passed both the checksum and FromBytes, keyed
            ' by the parsed terminal ID.
            trackManager.BatchTrack(mc.TerminalID, recBytes)

            mc.pass = pass
            ' Every case below parses MsgBody from offset 0, so pos is reset after being used as
            ' the frame offset.
            pos = 0

            With mc
                Select Case mc.MsgID
                    Case EnumMelmeMexUploadMsgID.登录请求
                        ' Login body layout: 4-byte IP, 2-byte port, 1-byte login mode, then an
                        ' optional length-prefixed IMSI. A 7-byte body raises the event with an
                        ' empty IMSI. A length byte of 0 also gives an empty array, and so an
                        ' empty string.
                        Dim re_ip As String = GetIpStrFromArr(.MsgBody, CType(pos, Byte))
                        pos += 4
                        Dim re_port As Integer = GetShortFromByteArray(.MsgBody, pos)
                        pos += 2
                        Dim loginType As EnumTerminalLoginMode = CType(.MsgBody(pos), EnumTerminalLoginMode)
                        pos += 1
                        If .MsgBody.Length > pos Then
                            Dim imsiLen As Byte = .MsgBody(pos)
                            pos += 1
                            Dim recImsi(imsiLen - 1) As Byte
                            Array.Copy(.MsgBody, pos, recImsi, 0, recImsi.Length)
                            ' The IMSI bytes are decoded as GB2312 text.
                            Dim imsi As String = System.Text.Encoding.GetEncoding("gb2312").GetString(recImsi)
                            RaiseEvent LoginRequestEvent(Me, mc, itcp, re_ip, re_port, loginType, recBytes, imsi)
                        Else
                            RaiseEvent LoginRequestEvent(Me, mc, itcp, re_ip, re_port, loginType, recBytes, "")
                        End If
                        Exit Select
                    Case EnumMelmeMexUploadMsgID.时间同步请求
                        ' Every reason branch below is empty, so each reason gets the same reply.
                        Dim timeReason As EnumMelmeMexTimeRequestReason = CType(.MsgBody(pos), EnumMelmeMexTimeRequestReason)
                        Select Case timeReason
                            Case EnumMelmeMexTimeRequestReason.上电
                            Case EnumMelmeMexTimeRequestReason.定期
                            Case EnumMelmeMexTimeRequestReason.设防
                        End Select
                        ' The reply is sent before the event is raised. It carries the server's
                        ' local time from Now and serial 0.
                        itcp.Send(GetSendData(.TerminalID, CType(pass, UInteger), EnumMelmeMexDownloadMsgID.时间同步应答, ConvertDateToBytes(Now), 0))
                        RaiseEvent TimeRequestEvent(Me, mc, itcp, timeReason, recBytes)
                        Exit Select
                    ' Body layout: the answered download MsgID and a result byte are required. An
                    ' extension byte and a 2-byte serial are optional and default to 0. A 2-byte
                    ' body gives 0 and 0, and a 3-byte body fills only extContent.
                    Case EnumMelmeMexUploadMsgID.执行结果上报
                        Dim ackMsgID As EnumMelmeMexDownloadMsgID = CType(.MsgBody(pos), EnumMelmeMexDownloadMsgID) : pos += 1
                        Dim ackResult As EnumMelmeMexCmdResult = CType(.MsgBody(pos), EnumMelmeMexCmdResult) : pos += 1
                        Dim extContent As Byte = 0
                        ' In a single-line If, the statement after the colon also belongs to Then,
                        ' so pos advances only when the byte is present.
                        If .MsgBody.Length > pos Then extContent = .MsgBody(pos) : pos += 1
                        Dim ackSerialNo As Long = 0
                        If .MsgBody.Length > pos Then ackSerialNo = GetShortFromByteArray(.MsgBody, pos)
                        RaiseEvent ExcuteResultEvent(Me, mc, itcp, ackMsgID, ackResult, extContent, recBytes, CType(ackSerialNo, UInt16))
                        Exit Select
                    ' Photo chunk layout: picture ID, total and chunk length, each 2 bytes,
                    ' followed by that many bytes of data. The chunk is stored in photoManager,
                    ' acknowledged with the picture ID, and then reported through RecPhotoData
                    ' with picID as the index.
                    Case EnumMelmeMexUploadMsgID.照片数据上传
                        Dim picID As Int16 = CType(GetShortFromByteArray(.MsgBody, pos), Int16) : pos += 2
                        Dim total As Int16 = CType(GetShortFromByteArray(.MsgBody, pos), Int16) : pos += 2
                        Dim bodyLen As Int16 = CType(GetShortFromByteArray(.MsgBody, pos), Int16) : pos += 2
                        Dim photoData(bodyLen - 1) As Byte
                        Array.Copy(.MsgBody, pos, photoData, 0, photoData.Length)
                        photoManager.Add(.TerminalID, picID, total, photoData)
                        Dim ackBody(1) As Byte
                        ' The acknowledgement body is the two bytes that ConvertShortToArray
                        ' returns for picID, so the terminal can match the acknowledgement to its
                        ' chunk.
                        ackBody = CType(ConvertShortToArray(CType(picID, UInt16)), Byte())
                        itcp.Send(GetSendData(.TerminalID, CType(pass, UInteger), EnumMelmeMexDownloadMsgID.照片传输确认收到, ackBody, 0))
                        RaiseEvent RecPhotoData(Me, mc, photoData, picID, total, .TerminalID)
                        Exit Select
                    ' State body layout: a 6-byte time at offset 0, control ID, work mode byte,
                    ' device state byte, two alert bytes (low byte first), one further byte, and
                    ' the upload reason.
                    Case EnumMelmeMexUploadMsgID.状态上报消息
                        Dim deviceDate As Date = GetDateFromBytes(.MsgBody, 0)
                        pos += 6
                        Dim controlID As Byte = .MsgBody(pos) : pos += 1
                        Dim workModeState As Byte = .MsgBody(pos) : pos += 1
                        ' deviceSt puts the device state byte in the high byte and the work mode
                        ' byte in the low byte. For example, device byte 0x01 with work mode 0x05
                        ' gives 0x0105, which is 261. The low byte is zero after the shift, so the
                        ' addition cannot overflow.
                        Dim deviceSt As Int16 = CType(.MsgBody(pos), Int16)
                        deviceSt = CType(deviceSt << 8, Int16)
                        deviceSt = CType(deviceSt + workModeState, Int16)
                        pos += 1
                        Dim alertSt0 As Byte = .MsgBody(pos) : pos += 1
                        Dim alertSt1 As Byte = .MsgBody(pos)
                        ' The second alert byte becomes the high byte. For example, received bytes
                        ' 0x34, 0x12 give alertSt 0x1234.
                        Dim alertSt As Int16 = CType(alertSt1, Int16)
                        alertSt = CType(alertSt << 8, Int16)
                        alertSt = CType(alertSt + alertSt0, Int16)
                        pos += 1
                        Dim resState As Byte = .MsgBody(pos) : pos += 1
                        Dim stateUploadReason As EnumMelmeMexUploadReason = CType(.MsgBody(pos), EnumMelmeMexUploadReason) : pos += 1

                        RaiseEvent StateUploadEvent(Me, mc, itcp, deviceDate, workModeState, deviceSt, alertSt, controlID, stateUploadReason, recBytes)
                        Exit Select
                    ' The heartbeat from a sub-server raises RecServerClientHeart first, with the
                    ' key reinterpreted as Int32 (0xFFFFFFFF becomes -1). It is then answered with
                    ' a heartbeat acknowledgement carrying a fresh serial. If a handler throws,
                    ' the Catch skips the reply.
                    Case EnumMelmeMexUploadMsgID.分服务器发送心跳
                        RaiseEvent RecServerClientHeart(Me, itcp, mc.TerminalID, BitConverter.ToInt32(BitConverter.GetBytes(CType(mc.pass, UInt32)), 0))
                        itcp.Send(GetServerHeartAckData(mc.TerminalID, CType(mc.pass, UInteger), ToInt16Bits(GetSerialNo())))
                        Exit Select
                    Case EnumMelmeMexUploadMsgID.主服务器心跳确认
                        RaiseEvent RecServerHeartAck(Me, .TerminalID)
                        Exit Select
                    ' Command body layout: tidLen, an ASCII target ID, a 1-byte command, cmdLen,
                    ' then cmdLen parameter bytes. This is the layout that GetServerCommandData
                    ' writes. The acknowledgement echoes the target, the command and this
                    ' message's SerialNo, and it is sent only after RecServerCommandData handlers
                    ' return.
                    Case EnumMelmeMexUploadMsgID.主服务器下发命令
                        Dim tidLen As Byte = mc.MsgBody(pos)
                        pos += 1
                        Dim dstTid As String = System.Text.Encoding.ASCII.GetString(mc.MsgBody, pos, CType(tidLen, Int32))
                        pos += tidLen
                        Dim dstCmd As EnumMelmeMexDownloadMsgID = CType(.MsgBody(pos), EnumMelmeMexDownloadMsgID)
                        pos += 1
                        Dim cmdLen As Byte = mc.MsgBody(pos)
                        pos += 1
                        Dim dstCmdPara(cmdLen - 1) As Byte
                        Array.Copy(.MsgBody, pos, dstCmdPara, 0, CType(cmdLen, Int32))
                        RaiseEvent RecServerCommandData(Me, dstTid, dstCmd, dstCmdPara)
                        itcp.Send(GetServerCommandAckData(.TerminalID, CType(.pass, UInteger), dstTid, dstCmd, .SerialNo))
                        Exit Select
                    ' Parses the body written by GetServerCommandAckData: tidLen, an ASCII target
                    ' ID, a command byte, then the 2-byte serial of the command being
                    ' acknowledged.
                    Case EnumMelmeMexUploadMsgID.分服务器回复下发命令确认
                        Dim dstTidLen As Byte = .MsgBody(pos)
                        pos += 1
                        Dim dstTid As String = System.Text.Encoding.ASCII.GetString(.MsgBody, pos, CType(dstTidLen, Int32))
                        pos += dstTidLen
                        Dim dstCmd As EnumMelmeMexUploadMsgID = CType(.MsgBody(pos), EnumMelmeMexUploadMsgID)
                        pos += 1
                        Dim oriSerialNo As UInt16 = GetShortFromByteArray(.MsgBody, pos)
                        RaiseEvent RecServerCommandAck(Me, .TerminalID, dstTid, dstCmd, oriSerialNo)
                        Exit Select
                End Select

            End With

            ' Raised after the specific event for every message that passed the checksum and
            ' FromBytes. This includes MsgIDs that match no case, because the Select has no Case
            ' Else.
            RaiseEvent RecData(Me, itcp, mc)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "entirePacket_RecEntirePacket")
        End Try
    End Sub

    Public Event RecData(ByVal sender As Object, ByVal itcp As TITCP, ByVal mc As ClassMelmeMexMsgBody)


    Public Event RecServerHeartAck(ByVal sender As Object, ByVal tid As String)
    Public Event RecServerCommandAck(ByVal sender As Object, ByVal tid As String, ByVal dstTid As String, ByVal dstCmd As EnumMelmeMexUploadMsgID, ByVal oriSerialNo As UInt16)
    ''' <summary>
    ''' Builds a sub-server heartbeat with an empty body and a fresh serial, in the client-server
    ''' frame.
    ''' </summary>
    Public Function GetServerHeart(ByVal tid As String, ByVal pass As UInt32) As Byte()
        Dim para(-1) As Byte
        Return GetClientServerSendData(tid, pass, EnumMelmeMexDownloadMsgID.分服务器发送心跳, para, ToInt16Bits(GetSerialNo()))
    End Function

    ''' <summary>
    ''' The body is [target length][ASCII target][command][parameter length][parameters], which is 3
    ''' + dstTid.Length + para.Length bytes. For example, target "123" with 2 parameter bytes gives
    ''' 8 bytes. ASCII encoding yields one byte per character, so dstTid.Length matches the copied
    ''' byte count.
    ''' </summary>
    Public Function GetServerCommandData(ByVal tid As String, ByVal pass As UInt32, ByVal dstTid As String, ByVal dstCmd As EnumMelmeMexDownloadMsgID, ByVal para() As Byte, ByVal serialNo As Int16) As Byte()
        Dim mainBody(1 + dstTid.Length + 1 + 1 + para.Length - 1) As Byte
        Dim pos As Integer = 0
        mainBody(pos) = CType(dstTid.Length, Byte)
        pos += 1
        Dim tidResultArr() As Byte = System.Text.Encoding.ASCII.GetBytes(dstTid)
        Array.Copy(tidResultArr, 0, mainBody, pos, tidResultArr.Length)
        pos += tidResultArr.Length
        mainBody(pos) = CType(dstCmd, Byte)
        pos += 1
        mainBody(pos) = CType(para.Length, Byte)
        pos += 1
        Array.Copy(para, 0, mainBody, pos, para.Length)
        Return GetClientServerSendData(tid, pass, EnumMelmeMexDownloadMsgID.主服务器下发命令, mainBody, serialNo)
    End Function

    ''' <summary>
    ''' The body is [target length][ASCII target][command][2-byte source serial], which is 4 +
    ''' dstTid.Length bytes. The echoed serial lets the main server match this acknowledgement to
    ''' its command.
    ''' </summary>
    Public Function GetServerCommandAckData(ByVal tid As String, ByVal pass As UInt32, ByVal dstTid As String, ByVal dstCmd As EnumMelmeMexDownloadMsgID, ByVal srcSerialNo As UInt16) As Byte()
        Dim mainBody(1 + dstTid.Length + 1 + 2 - 1) As Byte
        Dim pos As Integer = 0
        mainBody(pos) = CType(dstTid.Length, Byte)
        pos += 1
        Dim tidResultArr() As Byte = System.Text.Encoding.ASCII.GetBytes(dstTid)
        Array.Copy(tidResultArr, 0, mainBody, pos, tidResultArr.Length)
        pos += tidResultArr.Length
        mainBody(pos) = CType(dstCmd, Byte)
        pos += 1
        tidResultArr = CType(ConvertShortToArray(srcSerialNo), Byte())
        Array.Copy(tidResultArr, 0, mainBody, pos, tidResultArr.Length)
        Return GetClientServerSendData(tid, pass, EnumMelmeMexDownloadMsgID.分服务器回复下发命令确认, mainBody, ToInt16Bits(GetSerialNo()))
    End Function

    Public Event RecServerCommandData(ByVal sender As Object, ByVal dstTid As String, ByVal dstCmd As EnumMelmeMexDownloadMsgID, ByVal dstCmdData() As Byte)
    ''' <summary>
    ''' When raised from the heartbeat case, zipFlag carries the sender's terminal ID and pass
    ''' carries its key reinterpreted as Int32.
    ''' </summary>
    Public Event RecServerClientHeart(ByVal sender As Object, ByVal itcp As TITCP, ByVal zipFlag As String, ByVal pass As Integer)

    ''' <summary>
    ''' Resizing the one-element array to 0 leaves an empty body, so the acknowledgement carries
    ''' only the header.
    ''' </summary>
    Public Function GetServerHeartAckData(ByVal tid As String, ByVal pass As UInt32, ByVal serialNo As Int16) As Byte()
        Dim body(0) As Byte
        Array.Resize(body, 0)
        Return GetClientServerSendData(tid, pass, EnumMelmeMexDownloadMsgID.主服务器心跳确认, body, serialNo)
    End Function


    ''' <summary>
    ''' Tests bits 0 to 2 of workState, with bit 0 as the lowest, and appends a space plus one label
    ''' per bit. For example, 0x05 gives " 服务欠费 设防模式 报警喇叭工作". Bits 3 to 7 are looped over but add no
    ''' text.
    ''' </summary>
    Public Function GetWorkModeStr(ByVal workState As Byte) As String
        Dim re As String = ""
        For index As Integer = 0 To 7
            Dim itemState As Byte = CType((((workState >> (index And &H7))) And CType(&H1, Byte)), Byte)
            Select Case index
                Case 0
                    re &= " " & IIf(itemState = 1, "服务欠费", "服务正常")
                Case 1
                    re &= " " & IIf(itemState = 1, "撤防模式", "设防模式")
                Case 2
                    re &= " " & IIf(itemState = 1, "报警喇叭工作", "报警喇叭关闭")

            End Select
        Next
        Return re
    End Function

    ''' <summary>
    ''' The body is always 8 bytes. For 允许登录 and 禁止登录, only the result byte is set and the other
    ''' seven bytes stay zero. Any other result adds the redirect IP (4 bytes), port (2 bytes) and
    ''' protocol (1 byte), which fills exactly 8 bytes when ConvertIPStrToArr returns 4 bytes.
    ''' </summary>
    Public Function GetLoginAckData(ByVal tid As String, ByVal pass As UInt32, ByVal ackResult As EnumMelmeMexLoginAck, ByVal loginIp As String, ByVal loginPort As Integer, ByVal protocolType As EnumTerminalLoginMode) As Byte()
        Dim body(7) As Byte
        Dim pos As Integer = 0
        body(pos) = CType(ackResult, Byte)
        Select Case ackResult
            Case EnumMelmeMexLoginAck.允许登录, EnumMelmeMexLoginAck.禁止登录
                Return GetSendData(tid, pass, EnumMelmeMexDownloadMsgID.登录回应, body, 0)
            Case Else
                pos += 1
                Dim ipArr() As Byte = ConvertIPStrToArr(loginIp)
                Array.Copy(ipArr, 0, body, pos, ipArr.Length)
                pos += ipArr.Length
                ipArr = CType(ConvertShortToArray(CType(loginPort, UInt16)), Byte())
                Array.Copy(ipArr, 0, body, pos, ipArr.Length)
                pos += ipArr.Length
                body(pos) = CType(protocolType, Byte)
                Return GetSendData(tid, pass, EnumMelmeMexDownloadMsgID.登录回应, body, 0)
        End Select
    End Function

    ''' <summary>
    ''' The body is camera ID then resolution, 2 bytes in total. GetTakePhotoDataBody builds the
    ''' same bytes without framing, so the two must stay in step.
    ''' </summary>
    Public Function GetTakePhotoData(ByVal tid As String, ByVal pass As UInt32, ByVal cameraID As Byte, ByVal photoResolution As Byte, ByVal serialNo As UInt16) As Byte()
        Dim body(1) As Byte
        Dim pos As Integer = 0
        body(pos) = cameraID : pos += 1
        body(pos) = photoResolution
        Return GetSendData(tid, pass, EnumMelmeMexDownloadMsgID.拍照, body, serialNo)
    End Function

    Public Function GetTakePhotoDataBody(ByVal cameraID As Byte, ByVal photoResolution As Byte) As Byte()
        Dim body(1) As Byte
        Dim pos As Integer = 0
        body(pos) = cameraID : pos += 1
        body(pos) = photoResolution
        Return body
    End Function

    ''' <summary>
    ''' The 17-byte body is the parameter code, main IP (4 bytes), main port (2), backup IP (4),
    ''' backup port (2), tTime (2) and mTime (2). It is always sent as 查询设备参数, and the para byte
    ''' selects which parameter is meant. GetQueryOrSetParaDataBody repeats this layout without
    ''' framing, so changes must be made to both.
    ''' </summary>
    Public Function GetQueryOrSetParaData(ByVal tid As String, ByVal pass As UInt32, ByVal para As EnumMelmeMexQuerySetPara, ByVal serialNo As UInt16, Optional ByVal tTime As UInt16 = 10, Optional ByVal mTime As UInt16 = 30, Optional ByVal mainIP As String = "", Optional ByVal mainPort As Integer = 0, Optional ByVal backIp As String = "", Optional ByVal backPort As Integer = 0) As Byte()
        Dim body(16) As Byte
        Dim pos As Integer = 0
        body(pos) = CType(para, Byte) : pos += 1
        Dim bodyArr() As Byte = ConvertIPStrToArr(mainIP)
        Array.Copy(bodyArr, 0, body, pos, bodyArr.Length)
        pos += bodyArr.Length
        bodyArr = CType(ConvertShortToArray(CType(mainPort, UInt16)), Byte())
        Array.Copy(bodyArr, 0, body, pos, bodyArr.Length)
        pos += bodyArr.Length
        bodyArr = ConvertIPStrToArr(backIp)
        Array.Copy(bodyArr, 0, body, pos, bodyArr.Length)
        pos += bodyArr.Length
        bodyArr = CType(ConvertShortToArray(CType(backPort, UInt16)), Byte())
        Array.Copy(bodyArr, 0, body, pos, bodyArr.Length)
        pos += bodyArr.Length

        bodyArr = CType(ConvertShortToArray(tTime), Byte())
        Array.Copy(bodyArr, 0, body, pos, bodyArr.Length)
        pos += bodyArr.Length

        bodyArr = CType(ConvertShortToArray(mTime), Byte())
        Array.Copy(bodyArr, 0, body, pos, bodyArr.Length)
        pos += bodyArr.Length

        Return GetSendData(tid, pass, EnumMelmeMexDownloadMsgID.查询设备参数, body, serialNo)
    End Function
    Public Function GetQueryOrSetParaDataBody(ByVal para As EnumMelmeMexQuerySetPara, Optional ByVal tTime As UInt16 = 10, Optional ByVal mTime As UInt16 = 30, Optional ByVal mainIP As String = "", Optional ByVal mainPort As Integer = 0, Optional ByVal backIp As String = "", Optional ByVal backPort As Integer = 0) As Byte()
        Dim body(16) As Byte
        Dim pos As Integer = 0
        body(pos) = CType(para, Byte) : pos += 1
        Dim bodyArr() As Byte = ConvertIPStrToArr(mainIP)
        Array.Copy(bodyArr, 0, body, pos, bodyArr.Length)
        pos += bodyArr.Length
        bodyArr = CType(ConvertShortToArray(CType(mainPort, UInt16)), Byte())
        Array.Copy(bodyArr, 0, body, pos, bodyArr.Length)
        pos += bodyArr.Length
        bodyArr = ConvertIPStrToArr(backIp)
        Array.Copy(bodyArr, 0, body, pos, bodyArr.Length)
        pos += bodyArr.Length
        bodyArr = CType(ConvertShortToArray(CType(backPort, UInt16)), Byte())
        Array.Copy(bodyArr, 0, body, pos, bodyArr.Length)
        pos += bodyArr.Length

        bodyArr = CType(ConvertShortToArray(tTime), Byte())
        Array.Copy(bodyArr, 0, body, pos, bodyArr.Length)
        pos += bodyArr.Length

        bodyArr = CType(ConvertShortToArray(mTime), Byte())
        Array.Copy(bodyArr, 0, body, pos, bodyArr.Length)
        pos += bodyArr.Length

        Return body
    End Function

    ''' <summary>
    ''' The 6-byte body is the upgrade server IP (4 bytes) followed by its port (2 bytes).
    ''' GetUpgradeDataBody returns the same bytes without framing.
    ''' </summary>
    Public Function GetUpgradeData(ByVal tid As String, ByVal pass As UInt32, ByVal ip As String, ByVal port As Integer, ByVal serialNo As UInt16) As Byte()
        Dim body(5) As Byte
        Dim pos As Integer = 0
        Dim ipArr() As Byte = ConvertIPStrToArr(ip)
        Array.Copy(ipArr, 0, body, pos, ipArr.Length)
        pos += ipArr.Length
        ipArr = CType(ConvertShortToArray(CType(port, UInt16)), Byte())
        Array.Copy(ipArr, 0, body, pos, ipArr.Length)
        Return GetSendData(tid, pass, EnumMelmeMexDownloadMsgID.远程升级指令, body, serialNo)
    End Function
    Public Function GetUpgradeDataBody(ByVal ip As String, ByVal port As Integer) As Byte()
        Dim body(5) As Byte
        Dim pos As Integer = 0
        Dim ipArr() As Byte = ConvertIPStrToArr(ip)
        Array.Copy(ipArr, 0, body, pos, ipArr.Length)
        pos += ipArr.Length
        ipArr = CType(ConvertShortToArray(CType(port, UInt16)), Byte())
        Array.Copy(ipArr, 0, body, pos, ipArr.Length)
        Return body
    End Function

    ''' <summary>
    ''' Only the low byte of the alert type is sent. For example, a value of 0x0103 is sent as 0x03.
    ''' GetAlertAckDataBody follows the same rule.
    ''' </summary>
    Public Function GetAlertAckData(ByVal tid As String, ByVal pass As UInt32, ByVal ackAlertType As EnumMelmeMexAlertType, ByVal serialNo As UInt16) As Byte()
        Dim iAlertType As UInt16 = CType(ackAlertType, UInt16)
        Dim body() As Byte = New Byte() {CType(iAlertType And &HFF, Byte)}
        Return GetSendData(tid, pass, EnumMelmeMexDownloadMsgID.警情确认, body, serialNo)
    End Function
    Public Function GetAlertAckDataBody(ByVal ackAlertType As EnumMelmeMexAlertType) As Byte()
        Dim iAlertType As UInt16 = CType(ackAlertType, UInt16)
        Dim body() As Byte = New Byte() {CType(iAlertType And &HFF, Byte)}
        Return body
    End Function

    ''' <summary>
    ''' Frames a command that has no parameters. GetSendData still appends the 2-byte serial, so the
    ''' body on the wire has 2 bytes.
    ''' </summary>
    Public Function GetSendEmptyBodyCmdData(ByVal tid As String, ByVal pass As UInt32, ByVal msgId As EnumMelmeMexDownloadMsgID, ByVal serialNo As UInt16) As Byte()
        Dim para(-1) As Byte
        Return GetSendData(tid, pass, msgId, para, serialNo)
    End Function
    Public Function GetSendEmptyBodyCmdDataBody() As Byte()
        Dim para(-1) As Byte
        Return para
    End Function


    ''' <summary>
    ''' ver, CountryCode and runnerId are written only into the GetClientServerSendData header. They
    ''' default to 0 until set.
    ''' </summary>
    Private verValue As Byte
    Public Property ver() As Byte
        Get
            Return verValue
        End Get
        Set(ByVal value As Byte)
            verValue = value
        End Set
    End Property
    Private countryCodeValue As Int16
    Public Property CountryCode() As Int16
        Get
            Return countryCodeValue
        End Get
        Set(ByVal value As Int16)
            countryCodeValue = value
        End Set
    End Property
    Private runnerIdValue As Byte
    Public Property runnerId() As Byte
        Get
            Return runnerIdValue
        End Get
        Set(ByVal value As Byte)
            runnerIdValue = value
        End Set
    End Property

    ''' <summary>
    ''' Plain layout: ver, 2-byte serial, BCD terminal ID, 2-byte country code, runnerId, 2 zero
    ''' bytes (标识), 2 zero bytes (direction), MsgID, then the body. The other fixed fields take 11
    ''' bytes, so the 19-byte size assumes an 8-byte BCD ID. The plain bytes are encrypted with
    ''' pass, the key is prefixed in clear, and the result is escaped and framed. On any failure the
    ''' function returns Nothing, so callers must check before sending.
    ''' </summary>
    Public Function GetClientServerSendData(ByVal tid As String, ByVal pass As UInt32, ByVal msgID As EnumMelmeMexDownloadMsgID, ByVal msgBody() As Byte, ByVal serialNo As Int16) As Byte()
        Try
            Dim pos As Integer = 0
            Dim data(19 + msgBody.Length - 1) As Byte
            data(pos) = ver : pos += 1
            Dim tmp() As Byte
            ' The signed serial is turned back into its UInt16 bit pattern before conversion. For
            ' example, -6 is written as 65530.
            tmp = CType(ConvertShortToArray(BitConverter.ToUInt16(BitConverter.GetBytes(serialNo), 0)), Byte())
            Array.Copy(tmp, 0, data, pos, tmp.Length)
            pos += tmp.Length
            tmp = CType(GetBCDArray(tid, 16, ""), Byte())
            Array.Copy(tmp, 0, data, pos, tmp.Length)
            pos += tmp.Length


            tmp = CType(ConvertShortToArray(CType(CountryCode, UInt16)), Byte())
            Array.Copy(tmp, 0, data, pos, tmp.Length)
            pos += tmp.Length
            data(pos) = runnerId : pos += 1

            pos += 2 '标识
            pos += 2 '经度纬度方向
            data(pos) = CType(msgID, Byte) : pos += 1
            Array.Copy(msgBody, 0, data, pos, msgBody.Length)

            data = encrype(pass, data)

            pos = 0
            ' An upper bound of 3 + data.Length gives 4 + data.Length elements: the 4 key bytes
            ' followed by the encrypted data.
            Dim encrypBody(3 + data.Length) As Byte
            tmp = CType(ConvertInt32ToArray(pass), Byte())
            Array.Copy(tmp, 0, encrypBody, pos, tmp.Length)
            pos += tmp.Length
            Array.Copy(data, 0, encrypBody, pos, data.Length)
            pos += data.Length

            Dim xorb As Byte = GetXorCrcBasic(encrypBody)

            Dim re() As Byte = GetEscapeBasicPacket(encrypBody, headFlag, replaceFlag)
            If re Is Nothing Then
                My.Application.Log.WriteEntry(String.Format("CS封装包失败,tid:{0}, pass:{1}, msgID:{2},msgBody:{3}", tid, pass, msgID, BitConverter.ToString(msgBody)))
                Return Nothing
            End If
            Return re

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClientServerSendData")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Terminal frame: unlike the client-server frame, the serial is appended after the body
    ''' instead of placed in a header. The plain layout is BCD terminal ID, MsgID, body, serial, and
    ''' the 9-byte fixed part assumes an 8-byte ID. It is then encrypted with pass, prefixed with
    ''' the key in clear, and escaped and framed in the same way as GetClientServerSendData.
    ''' </summary>
    Public Function GetSendData(ByVal tid As String, ByVal pass As UInt32, ByVal msgID As EnumMelmeMexDownloadMsgID, ByVal msgBody() As Byte, ByVal serialNo As UInt16) As Byte()
        Try
            Dim pos As Integer = 0
            Dim tmp() As Byte = CType(ConvertShortToArray(serialNo), Byte())

            pos = msgBody.Length

            ' Array.Resize assigns a new array only to this ByVal parameter, so the caller's array
            ' keeps its original length. The log line below shows the body with the serial
            ' appended.
            Array.Resize(msgBody, msgBody.Length + 2)
            Array.Copy(tmp, 0, msgBody, pos, tmp.Length)

            pos = 0

            Dim data(9 + msgBody.Length - 1) As Byte
            tmp = CType(GetBCDArray(tid, 16, ""), Byte())
            Array.Copy(tmp, 0, data, pos, tmp.Length)
            pos += tmp.Length 'terminalID
            data(pos) = CType(msgID, Byte) : pos += 1
            Array.Copy(msgBody, 0, data, pos, msgBody.Length)
            data = encrype(pass, data)
            pos = 0
            Dim encrypBody(3 + data.Length) As Byte
            tmp = CType(ConvertInt32ToArray(pass), Byte())
            Array.Copy(tmp, 0, encrypBody, pos, tmp.Length)
            pos += tmp.Length
            Array.Copy(data, 0, encrypBody, pos, data.Length)
            pos += data.Length
            Dim xorb As Byte = GetXorCrcBasic(encrypBody)
            Dim re() As Byte = GetEscapeBasicPacket(encrypBody, headFlag, replaceFlag)
            If re Is Nothing Then
                My.Application.Log.WriteEntry(String.Format("封装包失败,tid:{0}, pass:{1}, msgID:{2},msgBody:{3}", tid, pass, msgID, BitConverter.ToString(msgBody)))
                Return Nothing
            End If
            If writeFile Then My.Application.Log.WriteEntry(String.Format("发送数据,tid:{0}, pass:{1}, msgID:{2},msgBody:{3}", tid, pass, msgID, BitConverter.ToString(msgBody)))
            Return re

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMelmeMexManager_SendData")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' The XOR check is computed over the bytes before escaping, and then the body is escaped. The
    ''' output is: head flag, escaped body, check byte, head flag. If the check byte itself equals a
    ''' flag, it is written as the replace flag followed by 2 (for the head flag) or 1 (for the
    ''' replace flag), which makes the frame one byte longer.
    ''' </summary>
    Private Function GetEscapeBasicPacket(ByVal packetBody() As Byte, ByVal headFlag As Byte, ByVal replaceFlag As Byte) As Byte()
        Try
            Dim xorb As Byte = GetXorCrcBasic(packetBody)
            Escap(packetBody, 0, headFlag, replaceFlag)
            Dim data(1 + 1 + packetBody.Length) As Byte
            Dim pos As Integer = 0
            data(pos) = headFlag : pos += 1
            Array.Copy(packetBody, 0, data, pos, packetBody.Length)
            pos += packetBody.Length
            pos += 1
            data(pos) = headFlag
            If xorb = headFlag OrElse xorb = replaceFlag Then
                Array.Resize(data, data.Length + 1)
                data(data.Length - 3) = replaceFlag
                data(data.Length - 2) = CType(IIf(xorb = headFlag, 2, 1), Byte)
            Else
                data(data.Length - 2) = xorb
            End If
            data(data.Length - 1) = headFlag
            Return data
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEscapeBasicPacket")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces the first head or replace byte at or after startPos with the replace flag plus a
    ''' code: 1 for the replace flag, 2 for the head flag. It then recurses after the inserted pair,
    ''' so each escaped byte adds one call and one array copy. For example, {01,7E,02} with the
    ''' terminal flags becomes {01,7D,02,02}. Because b is ByRef, the caller receives the grown
    ''' array.
    ''' </summary>
    Public Sub Escap(ByRef b() As Byte, ByVal startPos As Integer, ByVal headFlag As Byte, ByVal replaceFlag As Byte)
        Try
            Dim contentByte As Byte = 0
            Dim pos As Integer = IsContainsFlag(b, contentByte, startPos, headFlag, replaceFlag)
            If pos = -1 Then Exit Sub
            Dim replaceByte As Byte
            Select Case contentByte
                Case replaceFlag
                    replaceByte = &H1
                Case headFlag
                    replaceByte = &H2
            End Select
            Dim tmp(b.Length) As Byte
            Array.Copy(b, 0, tmp, 0, pos)
            tmp(pos) = replaceFlag
            tmp(pos + 1) = replaceByte
            Array.Copy(b, pos + 1, tmp, pos + 2, tmp.Length - pos - 2)
            b = tmp
            ' Restarting at pos + 2 skips the inserted code byte, so a code of 1 or 2 is never
            ' rescanned.
            Escap(b, pos + 2, headFlag, replaceFlag)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Escap")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the index of the first head or replace byte from startPos, and sets f to the byte
    ''' found. It returns -1 when there is none, including when startPos is past the end.
    ''' </summary>
    Private Function IsContainsFlag(ByVal b() As Byte, ByRef f As Byte, ByVal startPos As Integer, ByVal headFlag As Byte, ByVal replaceFlag As Byte) As Integer
        Try
            For i As Integer = startPos To b.Length - 1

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

    Private m1 As UInt32 = &HF5F5F5F5UI
    Private ia1 As UInt32 = &HF6F6F6F6UI
    Private ic1 As UInt32 = &HF7F7F7F7UI
    ''' <summary>
    ''' Produces a keystream in which each step sets key to ia1 × (key mod m1) + ic1, keeping the
    ''' low 32 bits. Each output byte is the input byte XORed with bits 20 to 27 of the new key. A
    ''' key of 0 is treated as 1. The result depends only on the key and the position, so one call
    ''' both encrypts and decrypts. The input buffer is not changed.
    ''' </summary>
    Public Function encrype(ByVal key As UInt64, ByVal buffer() As Byte) As Byte()
        Dim position As UInt16 = 0
        If key = 0 Then key = 1
        Dim re(buffer.Length - 1) As Byte
        While position < buffer.Length
            Dim d As UInteger = CType(key Mod m1, UInt32)
            Dim value As UInt64 = ia1
            value = value * d + ic1
            ' Shifting left and then right by 32 keeps only the low 32 bits of the product.
            key = CType(value << 32 >> 32, UInt32)
            re(position) = CType(buffer(position) Xor ((key >> 20) And 255), Byte)
            position += CType(1, Byte)
        End While
        Return re
    End Function

    Public Event recEntireTerminalPhoto(ByVal sender As Object, ByVal tid As String, ByVal photo() As Byte)
    ''' <summary>
    ''' Re-raises photoManager's event with photoManager, not this manager, as the sender.
    ''' </summary>
    Private Sub photoManager_recEntireTerminalPhoto(ByVal sender As Object, ByVal tid As String, ByVal photo() As Byte) Handles photoManager.recEntireTerminalPhoto
        RaiseEvent recEntireTerminalPhoto(sender, tid, photo)
    End Sub
End Class
End Namespace
