Public Class ClassIxveVioGpsTrans
    Public Sub New()
        ' The interval is set and the timer started only in BatchSendHeart, so it never fires
        ' before then. AutoReset keeps its default, so once started it repeats.
        heartTimer = New Timers.Timer()
    End Sub
    ''' <summary>
    ''' Declared WithEvents so that heartTimer_Elapsed can handle Elapsed through its Handles
    ''' clause.
    ''' </summary>
    Private WithEvents heartTimer As Timers.Timer
    ''' <summary>
    ''' Connection the heartbeat is sent on. Every BatchSendHeart call replaces it, so heartbeats go
    ''' to the connection given last.
    ''' </summary>
    Private _Itcp As TITCP

#Region "获取包在五米数据包的索引"
    Private Function GetArrayIndex(ByVal packet As Byte(), ByVal ph As String, ByVal startIndex As Integer) As Integer
        Try
            Dim arrph As Byte() = System.Text.Encoding.Default.GetBytes(ph)
            Return GetArrayIndex(packet, arrph, startIndex)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetArrayIndexDORLALOR")
        End Try

    End Function
    Private Function GetArrayIndex(ByVal packet As Byte(), ByVal ph As Byte(), ByVal startIndex As Integer) As Integer
        Try
            Dim index As Integer = Array.IndexOf(packet, ph(0), startIndex)
            If index = -1 Then
                Return -1
            End If
            If IsContainsArray(packet, ph, index) Then
                Return index
            Else
                ' Retry only while the pattern could still fit after the failed start; a candidate
                ' nearer the end ends the search with -1.
                If (index + ph.Length) <= packet.Length Then
                    Return GetArrayIndex(packet, ph, index + 1)
                Else
                    Return -1
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetArrayIndexDORLALOR1")
        End Try
        Return -1
    End Function
#End Region

    ''' <summary>
    ''' Compares ph with packet byte by byte from startIndex. If the pattern would run past the end
    ''' of packet, the index error is caught, logged as critical and treated as no match, as when a
    ''' buffer ends with part of a header.
    ''' </summary>
    Private Function IsContainsArray(ByVal packet As Byte(), ByVal ph As Byte(), ByVal startIndex As Integer) As Boolean
        Try
            For i As Integer = 0 To ph.Length - 1
                If packet(startIndex + i) <> ph(i) Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsArray")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' This private event hands each complete frame to ClassIxveVioGpsTrans_RecEntirePacket and is
    ''' raised synchronously.
    ''' </summary>
    Private Event RecEntirePacket(ByVal o As Object, ByVal entirePacket As Byte(), ByVal itcp As TITCP)
#Region "批量接收数据包"
    Public Sub BatchRecPacket(ByVal recBytes As Byte(), ByVal itcp As TITCP)
        Try
            Dim phIndex As Integer = GetArrayIndex(recBytes, "@@DA", 0)
            If phIndex = -1 Then Return
            ' At least 10 bytes from the header on must be present before the command and length
            ' bytes are read.
            If recBytes.Length < 10 + phIndex Then Return
            ' Header offsets 4 and 5 hold the source and destination node bytes, as EscapePacket
            ' writes them, so the command byte is at offset 6.
            Dim index As Integer = 4
            index += 1 '过滤终端编号
            index += 1 '网元类型
            Dim cmd As EnumKMHGPSCommand = CType(recBytes(phIndex + index), EnumKMHGPSCommand)
            ' Single-byte length by default; for SMS frames it is replaced below by the two-byte
            ' form.
            Dim dataPackLen As UShort = recBytes(phIndex + 4 + 1 + 1 + 1)
            Dim entirePacket As Byte() = New Byte(8 + dataPackLen + 2 - 1) {}
            Select Case cmd
                Case EnumKMHGPSCommand.SMS命令
                    ' SMS frames carry a 16-bit length, high byte first, at offsets 7 and 8. Bytes
                    ' 0x01 0x02 give 258 and a buffer of 9 + 258 + 2 = 269 bytes.
                    dataPackLen = recBytes(phIndex + 4 + 1 + 1 + 1)
                    dataPackLen <<= 8
                    dataPackLen += recBytes(phIndex + 4 + 1 + 1 + 1 + 1)
                    Array.Resize(entirePacket, 9 + dataPackLen + 2)
                Case Else
            End Select
            '不够一个包 :部分包
            If entirePacket.Length > recBytes.Length Then
                ' A frame that does not fit in the buffer is dropped together with the rest of the
                ' buffer; this class keeps none of it for the next call.
                Return
            End If
            Array.Copy(recBytes, phIndex, entirePacket, 0, entirePacket.Length)
            ' Raised synchronously, so the handler decodes the frame and raises its public event
            ' before the remaining bytes are scanned. The sender argument is the whole received
            ' buffer, not the frame.
            RaiseEvent RecEntirePacket(recBytes, entirePacket, itcp)
            phIndex = phIndex + entirePacket.Length
            ' Recurse only when more than one byte follows the frame. Example: a 20-byte buffer
            ' with a 15-byte frame at 0 gives phIndex 15 and passes the last 5 bytes on, while a
            ' single trailing byte is dropped. entirePacket is reused to hold the remainder.
            If recBytes.Length > phIndex + 1 Then
                Array.Resize(entirePacket, recBytes.Length - phIndex)
                Array.Copy(recBytes, phIndex, entirePacket, 0, entirePacket.Length)
                BatchRecPacket(entirePacket, itcp)
            End If

        Catch ex As Exception
            ' The log entry carries the whole buffer as hyphen-separated hex.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassIxveVioGpsTrans_BatchRecPacket" + BitConverter.ToString(recBytes))
        End Try
    End Sub
#End Region
#Region "添加包头包尾"
#Region "添加头尾"
    Private Function GetPositionPacket(ByVal sm As ClassSendMsg) As Array
        Try
            Dim content As New System.Text.StringBuilder
            content.Append("@@BP")
            content.Append(",")
            content.Append(GetStatus(sm))
            content.Append(",")
            ' Integer division by 1 writes angle and speed as whole numbers.
            content.Append(sm.MyRecAngel \ 1)
            content.Append(",")
            content.Append(sm.MyRecSpeed \ 1)
            content.Append(",")
            content.Append(sm.MyRecLongtitude.ToString("f8"))
            content.Append(",")
            content.Append(sm.MyRecLatitude.ToString("f8"))
            content.Append(",")
            content.Append(sm.MyRecDate)
            content.Append(",")
            content.Append("0")
            content.Append(",")
            Dim tid As String = sm.MyTerminalID
            ' Terminal IDs are forced to 11 characters. Longer ones keep their last 11 and shorter
            ' ones are left-padded with zeros, so "12345" becomes "00000012345".
            If tid.Length > 11 Then
                tid = Right(tid, 11)
            Else
                tid = Strings.StrDup(11 - tid.Length, "0") + tid
            End If
            content.Append(tid)
            content.Append(",")
            Dim extend As New System.Text.StringBuilder
            If sm.IsValideGpsInfo = EnumIsValideGps.高精度 Then
                extend.Append("PO:1")
            Else
                extend.Append("PO:0")
            End If
            ' OL is always written as 1 and WK as 0, whatever sm holds; only PO and UL reflect the
            ' message.
            extend.Append(":OL:1:WK:0:")
            If sm.IsLoadOn = EnumLoadOnState.正转 Then
                extend.Append("UL:1")
            Else
                extend.Append("UL:0")
            End If
            ' Only RecMessage reports add the remote host IP as an SM item.
            If sm.MyProtocolNo = AckInfo.RecMessage Then
                extend.Append(":SM:" + sm.MyRemoteHostIP)
            End If
            Dim result As String = content.ToString + extend.ToString
            ' ASCII encoding turns any non-ASCII character, for example in the date or terminal
            ' ID, into '?'.
            Return System.Text.Encoding.ASCII.GetBytes(result)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPostitionPacket")
        End Try
        Return Nothing
    End Function
#End Region
    ''' <summary>
    ''' Decodes the status number of an incoming position report into sm and the two flags. Bit 7
    ''' (128) gives GPS validity, bit 6 (64) the load state, bit 5 (32) power, bit 4 (16) the
    ''' overspeed flag and bit 1 (2) the emergency flag, while bits 3, 2 and 0 are skipped. Example:
    ''' 226 = 128+64+32+2 gives 高精度, 正转, 点火, no overspeed and an emergency.
    ''' </summary>
    Sub GetStatusFromUinteger(ByRef sm As ClassSendMsg, ByVal b As UInteger, ByRef isOverSpeed As Boolean, ByRef isEmergency As Boolean)
        With sm
            Dim i As Byte = 7
            Dim bit As Byte = CByte((b >> i) And 1)
            If bit = 1 Then
                .IsValideGpsInfo = EnumIsValideGps.高精度
            Else
                .IsValideGpsInfo = EnumIsValideGps.无效
            End If
            i = i - 1
            bit = CByte((b >> i) And 1)
            If bit = 1 Then
                .IsLoadOn = EnumLoadOnState.正转
            Else
                .IsLoadOn = EnumLoadOnState.反转
            End If
            i = i - 1
            bit = CByte((b >> i) And 1)
            If bit = 1 Then
                .IsPowerOn = EnumIsPowerOn.点火
            Else
                .IsPowerOn = EnumIsPowerOn.熄火
            End If
            i = i - 1
            bit = CByte((b >> i) And 1)
            If bit = 1 Then
                isOverSpeed = True
            Else
                isOverSpeed = False
            End If
            ' Three decrements move from bit 4 down to bit 1, skipping bits 3 and 2.
            i = i - 1
            i = i - 1
            i = i - 1
            bit = CByte((b >> i) And 1)
            If bit = 1 Then
                isEmergency = True
            Else
                isEmergency = False
            End If
        End With
    End Sub
    ''' <summary>
    ''' Private overload that builds the status number; the public GetStatus with a string argument
    ''' parses the extension items instead.
    ''' </summary>
    Private Function GetStatus(ByVal sm As ClassSendMsg) As UInteger
        With sm
            Dim result As UInteger
            result = 0
            ' Bit values are 128 for valid GPS, 64 for load 正转, 32 for power on, then 8 for an
            ' overspeed alert, 4 for 入界, 2 for an emergency alert and 1 for 越界. Valid, loaded,
            ' powered and in an overspeed alert gives 128+64+32+8 = 232; without an alert it is 224.
            ' The value 16 is never set.
            If .IsValideGpsInfo = EnumIsValideGps.高精度 Then
                result += 128
            End If
            If .IsLoadOn = EnumLoadOnState.正转 Then
                result += 64
            End If
            If .IsPowerOn = EnumIsPowerOn.点火 Then
                result += 32
            End If
            ' All four alert tests compare the same MyRecBytesTotal against different alert types,
            ' so for messages that are not alerts every alert bit stays clear.
            Dim alerton As Byte = GetAlertState(sm, EnumAlertBit.超速报警)
            '超速点火
            If alerton = 1 Then
                result += 8
            End If
            '超速为3
            alerton = GetAlertState(sm, EnumAlertBit.入界报警)
            If alerton = 1 Then
                result += 4
            End If
            '紧急报警
            alerton = GetAlertState(sm, EnumAlertBit.紧急报警信息)
            If alerton = 1 Then
                result += 2
            End If
            alerton = GetAlertState(sm, EnumAlertBit.越界报警)
            If alerton = 1 Then
                result += 1
            End If
            Return result
        End With
    End Function
    Private Function GetAlertState(sm As ClassSendMsg, alertType As EnumAlertBit) As Byte
        Try
            With sm
                Dim result As Byte
                result = 0
                ' Only alert messages can set the alert bits. For those, the alert type in the
                ' total must be the one asked for.
                If .MyProtocolNo = AckInfo.RecAlert Then
                    ' The Case expression is the alertType argument, so this is a plain equality
                    ' test between the cast total and that argument.
                    Select Case CType(.MyRecBytesTotal, EnumAlertBit)
                        Case alertType
                            result = 1
                        Case Else
                            result = 0
                    End Select
                End If
                Return result
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlert")
        End Try
        ' Reached only after a logged exception, and the alert then counts as off.
        Return 0
    End Function
#Region " "
    ''' <summary>
    ''' 位置包 
    ''' </summary>
    Public Function GetPositionEscapePacket(ByVal sm As ClassSendMsg) As Array
        Try
            ' If the text could not be built, Nothing reaches EscapePacket, whose own handler logs
            ' the error and also returns Nothing.
            Dim packet As Byte() = GetPositionPacket(sm)
            Return EscapePacket(EnumKMHGPSCommand.GPS数据包, packet)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPositionPacket")
        End Try
        Return Nothing
    End Function
#End Region
    ''' <summary>
    ''' Frames a one-byte payload holding the link command, giving an 11-byte frame (8 + 1 + 2).
    ''' </summary>
    Public Function GetLinkCmdPacket(ByVal cmd As EnumKMHGPSLinkCmdPacket) As Array
        Try
            Dim data As Byte() = New Byte() {cmd}
            Return EscapePacket(EnumKMHGPSCommand.链路命令, data)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLinkCmdPacket")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Public entry that fixes the source node to 监控终端 and the destination to GPS数据网关.
    ''' </summary>
    Public Function EscapePacket(ByVal cmdType As EnumKMHGPSCommand, ByVal data As Byte()) As Array
        Return EscapePacket(EnumKMHGPSNodeType.监控终端, EnumKMHGPSNodeType.GPS数据网关, cmdType, data)
    End Function
    Private Function EscapePacket(ByVal sourceNode As EnumKMHGPSNodeType, ByVal dstNode As EnumKMHGPSNodeType, ByVal cmdType As EnumKMHGPSCommand, ByVal data As Byte()) As Array
        Try
            Const ph As String = "@@DA"
            Dim start As Integer
            Dim packet As Byte() = New Byte(8 + data.Length + 2 - 1) {}
            start = 0
            Dim phb As Byte() = System.Text.Encoding.Default.GetBytes(ph)
            Array.Copy(phb, 0, packet, start, phb.Length)
            start += phb.Length
            packet(start) = sourceNode
            start += 1
            packet(start) = dstNode
            start += 1
            packet(start) = cmdType
            start += 1
            packet(start) = data.Length
            start += 1
            Array.Copy(data, 0, packet, start, data.Length)
            start += data.Length
            ' The receive side skips these two trailing bytes without reading them.
            packet(start) = 0
            start += 1
            packet(start) = 0
            Return packet
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassIxveVioGpsTrans_EscapePacket")
        End Try
        Return Nothing
    End Function
#End Region
    ''' <summary>
    ''' Decodes one complete frame from BatchRecPacket. It reads the command at offset 6 and the
    ''' payload length at offset 7 (at 7 and 8 for SMS), copies the payload that follows, then
    ''' dispatches on the command and walks the payload from index 0. Any parse error, such as a
    ''' payload shorter than the fields read, is logged and no event is raised. Commands not listed
    ''' below raise nothing.
    ''' </summary>
    Private Sub ClassIxveVioGpsTrans_RecEntirePacket(ByVal o As Object, ByVal entirePacket As Byte(), ByVal itcp As TITCP) Handles Me.RecEntirePacket
        Try
            Dim index As Integer = 4
            index += 1 '过滤终端编号
            index += 1 '网元类国
            Dim cmd As EnumKMHGPSCommand = CType(entirePacket(index), EnumKMHGPSCommand)
            index += 1
            Dim dataPackLen As UShort = entirePacket(7)
            Dim entirePacketTemp As Byte() = New Byte(8 + dataPackLen + 2 - 1) {}
            Select Case cmd
                Case EnumKMHGPSCommand.SMS命令
                    dataPackLen = entirePacket(7)
                    dataPackLen <<= 8
                    dataPackLen += entirePacket(8)
                    Array.Resize(entirePacketTemp, 8 + dataPackLen + 2 - 1)
                    ' The second length byte moves the SMS payload start from offset 8 to 9.
                    index += 1
                Case Else
            End Select
            index += 1
            Dim data As Byte() = New Byte(dataPackLen - 1) {}
            Array.Copy(entirePacket, index, data, 0, data.Length)
            index += data.Length
            '和校检
            index += 1
            '判断和校检,然后丢弃
            index = 0
            Select Case cmd
                Case EnumKMHGPSCommand.GPS数据包
                    ' Position payloads are the text GetPositionPacket builds. Field 0 is the
                    ' "@@BP" header, field 1 the status number, fields 2 to 6 angle, speed,
                    ' longitude, latitude and date, field 7 is skipped and field 8 is the terminal
                    ' ID; the extension in field 9 is not read here.
                    Dim packetStr As String = System.Text.Encoding.ASCII.GetString(data)
                    Dim fields As String() = packetStr.Split(",")
                    Dim sm As New ClassSendMsg
                    index = 0
                    index += 1 '包头
                    Dim posStr As String = fields(index)
                    Dim isOverSpeed As Boolean
                    Dim isEmergencyAlert As Boolean
                    GetStatusFromUinteger(sm, CUInt(posStr), isOverSpeed, isEmergencyAlert)
                    index += 1
                    ' Text fields are assigned by implicit conversion, so a non-numeric field or
                    ' fewer than nine fields throws, and the error is only logged.
                    sm.MyRecAngel = fields(index) '方向角
                    index += 1
                    sm.MyRecSpeed = fields(index) '速度
                    index += 1
                    sm.MyRecLongtitude = fields(index) '经度
                    index += 1
                    sm.MyRecLatitude = fields(index) '纬度
                    index += 1
                    sm.MyRecDate = fields(index) '日期
                    index += 1
                    index += 1
                    sm.MyTerminalID = fields(index)
                    index += 1
                    index += 1
                    sm.MyProtocolNo = AckInfo.RecIntervalPosition
                    ' A new ClassSendMsg is raised for each frame, marked as RecIntervalPosition,
                    ' with the frame bytes as sender.
                    RaiseEvent recPosition(entirePacket, sm, isOverSpeed, isEmergencyAlert)
                Case EnumKMHGPSCommand.SMS命令
                    ' SMS payload: one sub-command byte, a 7-byte terminal ID decoded with
                    ' Encoding.Default, then content filling the rest. A length of 20 gives 12
                    ' content bytes, and a payload shorter than 8 bytes throws and is logged.
                    Dim smsCmdPacket As EnumKMHGPSSMSCmdPacket = CType(data(index), EnumKMHGPSSMSCmdPacket)
                    index += 1
                    Dim tid As String = System.Text.Encoding.Default.GetString(data, index, 7)
                    index += 7
                    Dim content As String = System.Text.Encoding.Default.GetString(data, index, dataPackLen - 1 - 7)
                    Select Case smsCmdPacket
                        Case EnumKMHGPSSMSCmdPacket.向车载台发送短信
                            RaiseEvent recSendMsg(entirePacket, tid, content, itcp)
                        Case EnumKMHGPSSMSCmdPacket.设置车载台显示屏预设短信
                            RaiseEvent recSetMsg(entirePacket, tid, content, itcp)
                        Case EnumKMHGPSSMSCmdPacket.设置车载台预设电话列表
                            RaiseEvent recSetPhone(entirePacket, tid, content, itcp)
                        Case Else
                    End Select
                Case EnumKMHGPSCommand.错误代码
                    ' The error code is the first payload byte.
                    Dim errorCode As EnumKMHGPSErrorCode = CType(data(index), EnumKMHGPSErrorCode)
                    RaiseEvent recErrorCode(entirePacket, errorCode, itcp)
                Case EnumKMHGPSCommand.控制命令
                    ' Control payloads start with the sub-command byte, followed by the 7-byte
                    ' terminal ID in payload bytes 1 to 7.
                    Dim ctlCmdPacket As EnumKMHGPSCmdCmdPacket = CType(data(index), EnumKMHGPSCmdCmdPacket)
                    index += 1
                    Dim tid As String
                    Select Case ctlCmdPacket
                        Case EnumKMHGPSCmdCmdPacket.查询位置
                            tid = System.Text.Encoding.Default.GetString(data, index, 7)
                            RaiseEvent recQueryPosition(entirePacket, tid, itcp)
                        Case EnumKMHGPSCmdCmdPacket.车载台复位
                            tid = System.Text.Encoding.Default.GetString(data, index, 7)
                            RaiseEvent recResetTerminal(entirePacket, tid, itcp)
                        Case EnumKMHGPSCmdCmdPacket.车载台缓冲区复位
                            tid = System.Text.Encoding.Default.GetString(data, index, 7)
                            RaiseEvent recResetTerminalMemory(entirePacket, tid, itcp)
                        Case EnumKMHGPSCmdCmdPacket.定距跟踪
                            Dim interval As Integer
                            tid = System.Text.Encoding.Default.GetString(data, index, 7)
                            index += 7
                            ' The distance interval is two bytes at payload bytes 8 and 9, high
                            ' byte first, so 0x01 0x2C gives 300 and the range is 0 to 65535.
                            interval = data(index)
                            interval <<= 8
                            index += 1
                            interval += data(index)
                            RaiseEvent recSetDistance(entirePacket, tid, interval, itcp)
                        Case EnumKMHGPSCmdCmdPacket.定时跟踪
                            Dim interval As Integer
                            tid = System.Text.Encoding.Default.GetString(data, index, 7)
                            index += 7
                            ' Same two-byte, high-byte-first layout as 定距跟踪.
                            interval = data(index)
                            interval <<= 8
                            index += 1
                            interval += data(index)
                            RaiseEvent recSetInterval(entirePacket, tid, interval, itcp)
                        Case EnumKMHGPSCmdCmdPacket.读模拟电压
                        Case EnumKMHGPSCmdCmdPacket.断油
                            tid = System.Text.Encoding.Default.GetString(data, index, 7)
                            RaiseEvent recBreakOil(entirePacket, tid, itcp)
                        Case EnumKMHGPSCmdCmdPacket.解除抢劫报警
                            tid = System.Text.Encoding.Default.GetString(data, index, 7)
                            RaiseEvent recRelieveAlarm(entirePacket, tid, itcp)
                        ' VB Select Case does not fall through, so these empty cases and 读模拟电压
                        ' raise no event. Only 停止查询 itself reaches recStopPosition.
                        Case EnumKMHGPSCmdCmdPacket.连续追踪On
                        Case EnumKMHGPSCmdCmdPacket.连续追踪Off
                        Case EnumKMHGPSCmdCmdPacket.连续追踪开关查询
                        Case EnumKMHGPSCmdCmdPacket.停止查询
                            tid = System.Text.Encoding.Default.GetString(data, index, 7)
                            RaiseEvent recStopPosition(entirePacket, tid, itcp)
                        Case EnumKMHGPSCmdCmdPacket.通油
                            tid = System.Text.Encoding.Default.GetString(data, index, 7)
                            RaiseEvent recGiveOil(entirePacket, tid, itcp)
                    End Select
                Case EnumKMHGPSCommand.链路命令
                    ' The link command is the first payload byte, the same one-byte form that
                    ' GetLinkCmdPacket builds.
                    Dim linkCmd As EnumKMHGPSLinkCmdPacket = CType(data(index), EnumKMHGPSLinkCmdPacket)
                    RaiseEvent recLinkCmd(entirePacket, linkCmd, itcp)
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassIxveVioGpsTrans_RecEntirePacket")
        End Try
    End Sub
    ''' <summary>
    ''' Parses the colon-separated extension items of a position report into sm;
    ''' "PO:1:OL:1:WK:0:UL:1" sets 高精度, 点火 and 正转. PO skips its value item, but after OL and UL the
    ''' value items are tested as keys too and match nothing. WK, VT and TP are ignored. A key at
    ''' the end with no value throws, is logged and leaves the fields set so far.
    ''' </summary>
    Public Sub GetStatus(ByRef sm As ClassSendMsg, ByVal statusStr As String)
        Try
            Dim items As String() = statusStr.Split(":"c)
            Dim i As Integer = 0
            While i < items.Length
                Select Case items(i)
                    Case "PO"
                        Dim po As Byte = CByte(items(i + 1))
                        If po = 1 Then
                            sm.IsValideGpsInfo = EnumIsValideGps.高精度
                        Else
                            sm.IsValideGpsInfo = EnumIsValideGps.无效
                        End If
                        i += 1
                    Case "OL"
                        Dim ol As Byte = CByte(items(i + 1))
                        If ol = 1 Then
                            sm.IsPowerOn = EnumIsPowerOn.点火
                        Else
                            sm.IsPowerOn = EnumIsPowerOn.熄火
                        End If
                    Case "WK"
                    Case "UL"
                        Dim ul As Byte = CByte(items(i + 1))
                        If ul = 1 Then
                            sm.IsLoadOn = EnumLoadOnState.正转
                        Else
                            sm.IsLoadOn = EnumLoadOnState.反转
                        End If
                    Case "VT"
                    Case "TP"
                End Select
                i += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetStatus")
        End Try
    End Sub
    ''' <summary>
    ''' Public events raised by ClassIxveVioGpsTrans_RecEntirePacket, one per decoded frame. Each
    ''' sender argument is the complete frame bytes, and itcp, where present, is the connection
    ''' passed with the buffer.
    ''' </summary>
    Public Event recPosition(ByVal o As Object, ByVal sm As ClassSendMsg, ByVal isOverSpeed As Boolean, ByVal isEmergency As Boolean)
    Public Event recSetDistance(ByVal o As Object, ByVal tid As String, ByVal interval As Integer, ByVal itcp As TITCP)
    Public Event recSetInterval(ByVal o As Object, ByVal tid As String, ByVal interval As Integer, ByVal itcp As TITCP)
    Public Event recGiveOil(ByVal o As Object, ByVal tid As String, ByVal itcp As TITCP)
    Public Event recBreakOil(ByVal o As Object, ByVal tid As String, ByVal itcp As TITCP)
    Public Event recStopPosition(ByVal o As Object, ByVal tid As String, ByVal itcp As TITCP)
    Public Event recQueryPosition(ByVal o As Object, ByVal tid As String, ByVal itcp As TITCP)
    Public Event recResetTerminalMemory(ByVal o As Object, ByVal tid As String, ByVal itcp As TITCP)
    Public Event recResetTerminal(ByVal o As Object, ByVal tid As String, ByVal itcp As TITCP)
    Public Event recRelieveAlarm(ByVal o As Object, ByVal tid As String, ByVal itcp As TITCP)
    Public Event recSetPhone(ByVal o As Object, ByVal tid As String, ByVal content As String, ByVal itcp As TITCP)
    Public Event recSetMsg(ByVal o As Object, ByVal tid As String, ByVal content As String, ByVal itcp As TITCP)
    Public Event recSendMsg(ByVal o As Object, ByVal tid As String, ByVal content As String, ByVal itcp As TITCP)
    Public Event recErrorCode(ByVal o As Object, ByVal errorCode As EnumKMHGPSErrorCode, ByVal itcp As TITCP)
    Public Event recLinkCmd(ByVal o As Object, ByVal linkCmd As EnumKMHGPSLinkCmdPacket, ByVal itcp As TITCP)
    Public Event recErrorPacket(ByVal o As Object, ByVal packet As Byte(), ByVal itcp As TITCP)
    ''' <summary>
    ''' Stores conState.Itcp as the heartbeat target, then starts the 20-second heartbeat when the
    ''' state is 已连接 and stops it for any other state. Setting Interval on a running timer restarts
    ''' its count, so repeated connected calls push the next heartbeat back by 20 seconds.
    ''' </summary>
    Public Sub BatchSendHeart(ByVal conState As TcpClientConnState)
        Try
            With heartTimer
                .Interval = 20000
                _Itcp = conState.Itcp
                Select Case conState.SocketConnState
                    Case EnumConnectState.已连接
                        .Start()
                    Case Else
                        .Stop()
                End Select
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchSendHeart")
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread, since no SynchronizingObject is set, and each time sends an
    ''' 11-byte 芯跳检测 link frame to _Itcp. A failed send is only logged and the timer keeps running.
    ''' </summary>
    Private Sub heartTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles heartTimer.Elapsed
        Try
            Dim packet As Byte() = GetLinkCmdPacket(EnumKMHGPSLinkCmdPacket.芯跳检测)
            If packet IsNot Nothing Then _Itcp.Send(packet)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "heartTimer_Elapsed")
        End Try
    End Sub
End Class
