' Turns raw bytes from a TITCP connection into position reports, alerts and login notices, and
' builds the command and acknowledgement frames sent back. BatchRec finds the start byte, reads a
' message-define byte and a 4-byte body length, and raises one of two private events. Handlers in
' the same class catch those events through Handles Me, read the terminal id, sequence and command
' bytes, and raise further private events. The last of these decode the parameters and raise the
' public recAlert, recNormalPos and recLogReqMsgPara events. Outgoing commands are built inside
' out: GetEscapePacket lays out the inner command and its CRC, then EscapePacket wraps it in the
' outer frame.
Imports System.Text

Public Class GpsProtocolHandler


    Sub New()
        ' BatchRec searches for this byte to find where a frame starts. EscapePacket and SendAck
        ' write the same value as a literal.
        head = &H7E
    End Sub

    Dim head As Byte


#Region "接收相关"


    ''' <summary>
    ''' 接收确认函数
    ''' </summary>
    Private Event recMsgAck(ByVal o As Object, ByVal body As Byte(), ByVal itcp As TITCP, ByVal msgDefine As EnumXWRJMsgDefine)

    Private Event recPacket(ByVal o As Object, ByVal body As Byte(), ByVal itcp As TITCP, ByVal msgDefine As EnumXWRJMsgDefine)


    ''' <summary>
    ''' 接收函数
    ''' </summary>
    Public Sub BatchRec(ByVal recBytes As Byte(), ByVal itcp As TITCP)

        Dim body As Byte()
        Dim packetIndex As Integer
        Dim bodyLen As UInteger
        Dim msgDefine As EnumXWRJMsgDefine

        Try

            ' If the buffer holds no start byte, nothing is raised and nothing is logged.
            packetIndex = GetArrayIndex(recBytes, New Byte() {head}, 0)
            If packetIndex = -1 Then
                Return
            End If


            '信息定义
            packetIndex = packetIndex + 1
            msgDefine = recBytes(packetIndex)

            packetIndex = packetIndex + 1

            '信息主体
            bodyLen = GetInt32FromByteArray(recBytes, packetIndex)
            packetIndex = packetIndex + 4

            ' The check uses Long on both sides so that a huge UInteger length cannot overflow. A
            ' frame whose declared length is longer than the bytes that arrived is dropped
            ' silently rather than waited for.
            If CLng(bodyLen) > CLng(recBytes.Length) - packetIndex Then
                Return
            End If

            ReDim body(1)
            Array.Resize(body, CInt(bodyLen))
            Array.Copy(recBytes, packetIndex, body, 0, bodyLen)

            ' Any other message-define value is ignored. Both events are private and are handled
            ' only by the two handlers further down in this class.
            Select Case msgDefine

                Case EnumXWRJMsgDefine.确认
                    RaiseEvent recMsgAck(recBytes, body, itcp, msgDefine)
                    '消息
                Case EnumXWRJMsgDefine.消息
                    RaiseEvent recPacket(recBytes, body, itcp, msgDefine)

            End Select


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRec")
        End Try

    End Sub


    ''' <summary>
    ''' 逃逸处理
    ''' </summary>
    ''' <remarks>字节顺序 小模式</remarks>
    Private Function EscapePacket(ByVal msgDefine As EnumXWRJMsgDefine, ByVal body As Byte()) As Array

        Try
            Dim index As Integer
            Dim bodyLen As Byte()
            Dim packet(6 + body.Length - 1) As Byte

            index = 0

            '起始位
            packet(index) = &H7E
            index = index + 1
            '消息定义
            packet(index) = msgDefine
            index = index + 1

            '体长 低位—高位
            bodyLen = ConvertInt32ToArray(CUInt(body.Length))

            Array.Copy(bodyLen, 0, packet, index, bodyLen.Length)
            index = index + bodyLen.Length

            '消息主体
            Array.Copy(body, 0, packet, index, body.Length)

            Return packet

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapePacket")

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' The version query has no parameters, so para is shrunk to zero length. GetEscapePacket then
    ''' produces a 17-byte inner packet with its CRC over the first 15 bytes, and EscapePacket wraps
    ''' that into a 23-byte frame.
    ''' </summary>
    Public Sub SendVer(ByVal itcp As TITCP, ByVal tid As String)

        Try

            Dim packet As Byte()
            Dim para(0) As Byte

            Array.Resize(para, 0)

            packet = GetEscapePacket(tid, EnumXWRJCmdType.参数设置与参数查询, EnumXWRJCmdSubPARA.查询版本信息, para)


            My.Application.Log.WriteEntry("SendInterval" & BitConverter.ToString(packet))
            itcp.Send(packet)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendVer")
        End Try

    End Sub
    ''' <summary>
    ''' para is 9 bytes and indexes 0 and 1 stay zero. The interval is written big-endian twice,
    ''' around the constant bytes 30, 0, 1. Example: interval 300 (0x012C) gives 00 00 01 2C 1E 00
    ''' 01 01 2C. Only the low 16 bits of the interval are sent.
    ''' </summary>
    Public Sub SendInterval(ByVal itcp As TITCP, ByVal interval As Integer, ByVal tid As String)

        Try

            Dim packet As Byte(), para(8) As Byte
            Dim index As Integer

            index = 0
            index = index + 2
            para(index) = (interval >> 8) And 255
            index = index + 1
            para(index) = (interval) And 255
            index = index + 1
            para(index) = 30
            index = index + 1
            para(index) = 0
            index = index + 1
            para(index) = 1
            index = index + 1
            para(index) = (interval >> 8) And 255
            index = index + 1
            para(index) = (interval) And 255

            ' The EnumXWRJCmdSubPos overload is chosen here, so the frame carries the
            ' position-monitoring command and sub-command.
            packet = GetEscapePacket(tid, EnumXWRJCmdType.定位监控, EnumXWRJCmdSubPos.定时监控设置, para)

            itcp.Send(packet)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendInterval")
        End Try

    End Sub


    ''' <summary>
    ''' 下传
    ''' </summary>
    Private Function GetEscapePacket(ByVal tid As String, ByVal cmd As EnumXWRJCmdType, ByVal subCmd As EnumXWRJCmdSubPos, ByVal para() As Byte) As Array

        Try

            Dim packet(17 + para.Length - 1) As Byte
            Dim index As Integer, tmp() As Byte, tmpCrc As Byte()

            index = 0

            packet(index) = &H26
            index = index + 1
            packet(index) = &H26
            index = index + 1

            ' GetBCDArrayAf is given 12 digits, and index moves on by a fixed 6 whatever length
            ' tmp has.
            tmp = GetBCDArrayAf(tid, 12)
            Array.Copy(tmp, 0, packet, index, tmp.Length)
            index = index + 6
            packet(index) = &H30

            '预留4字节
            index = index + 1

            index = index + 4

            '消息命令类型
            packet(index) = cmd
            index = index + 1
            packet(index) = subCmd
            index = index + 1

            Array.Copy(para, 0, packet, index, para.Length)

            index = index + para.Length

            ' The CRC covers every byte except the last two, which are the CRC slot itself. After
            ' the para copy, index already points at that slot.
            Dim CrcTemp(packet.Length - 2 - 1) As Byte
            '起始符 到包长
            Array.Copy(packet, 0, CrcTemp, 0, CrcTemp.Length)

            tmpCrc = GBPlatform.ModuleCRC16.CRC16(CrcTemp)

            Array.Copy(tmpCrc, 0, packet, index, 2)

            Return EscapePacket(EnumXWRJMsgDefine.消息, packet)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEscapePacket")
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Builds the same byte layout as the EnumXWRJCmdSubPos overload; only the type of the
    ''' sub-command parameter differs. The reserved bytes stay zero because tmp is never copied into
    ''' the packet.
    ''' </summary>
    Private Function GetEscapePacket(ByVal tid As String, ByVal cmd As EnumXWRJCmdType, ByVal subCmd As EnumXWRJCmdSubPARA, ByVal para() As Byte) As Array

        Try

            Dim packet(17 + para.Length - 1) As Byte
            Dim index As Integer, tmp() As Byte, tmpCrc As Byte()

            index = 0

            packet(index) = &H26
            index = index + 1
            packet(index) = &H26
            index = index + 1

            tmp = GetBCDArrayAf(tid, 12)
            Array.Copy(tmp, 0, packet, index, tmp.Length)
            index = index + 6
            packet(index) = &H30
            index = index + 1

            '预留4字节


            tmp = ConvertInt32ToArray(0)


            index = index + 4

            '消息命令类型
            packet(index) = cmd
            index = index + 1
            packet(index) = subCmd
            index = index + 1

            Array.Copy(para, 0, packet, index, para.Length)

            index = index + para.Length

            Dim Crctemp(packet.Length - 2 - 1) As Byte

            Array.Copy(packet, 0, Crctemp, 0, Crctemp.Length)

            tmpCrc = GBPlatform.ModuleCRC16.CRC16(Crctemp)

            Array.Copy(tmpCrc, 0, packet, index, 2)

            Return EscapePacket(EnumXWRJMsgDefine.消息, packet)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEscapePacket")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Encoding.Default depends on the machine, so the bytes searched for can differ between
    ''' systems.
    ''' </summary>
    Private Function GetArrayIndex(ByVal packet As Byte(), ByVal ph As String, ByVal startIndex As Integer) As Integer

        Try

            Dim PhArray As Byte() = Encoding.Default.GetBytes(ph)
            Return GetArrayIndex(packet, PhArray, startIndex)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetArrayIndexXWRJ")
        End Try

    End Function

    ''' <summary>
    ''' Finds the first byte of the pattern with Array.IndexOf and checks the rest with
    ''' IsContainsArray. On a mismatch it calls itself again from the next position. It returns the
    ''' start index of the match, or -1 if there is none.
    ''' </summary>
    Private Function GetArrayIndex(ByVal packet As Byte(), ByVal ph As Byte(), ByVal startIndex As Integer) As Integer

        Try

            Dim tmp As Integer

            tmp = Array.IndexOf(packet, ph(0), startIndex)

            If tmp = -1 Then
                Return -1
            End If

            '如果startIndex  到  起始标识符 都相同
            If IsContainsArray(packet, ph, tmp) Then
                Return tmp
            End If

            ' The search continues only while the pattern could still fit after the candidate.
            ' This stops the recursion near the end of the buffer.
            If tmp + ph.Length <= packet.Length Then

                Return GetArrayIndex(packet, ph, tmp + 1)

            End If

            Return -1

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetArrayIndexXWRJ1")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' A pattern that runs past the end of packet throws IndexOutOfRangeException. The Catch logs
    ''' it and the method returns False.
    ''' </summary>
    Private Function IsContainsArray(ByVal packet As Byte(), ByVal ph As Byte(), ByVal startIndex As Integer) As Boolean

        Try

            Dim i As Integer

            For i = 0 To ph.Length - 1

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
    Public Delegate Sub recAlertEventHandler(ByVal o As Object, ByVal itcp As TITCP, ByVal sm As ClassSendMsg, ByVal alert As EnumAlertBit)
    Public Delegate Sub recNormalPosEventHandler(ByVal o As Object, ByVal body As Byte(), ByVal itcp As TITCP, ByVal sm As ClassSendMsg)
    Public Event recNormalPos As recNormalPosEventHandler
    Public Event recAlert As recAlertEventHandler


#Region "处理接收解密事件"

    ''' <summary>
    ''' These private delegates and events form the second stage of dispatch.
    ''' GpsProtocolHandler_recPacket raises them, and handlers in this class that use Handles Me
    ''' consume them.
    ''' </summary>
    Private Delegate Sub recMingWenMsgParaEventHandler(ByVal o As Object, ByVal tid As String, ByVal seq As ULong, ByVal cmdType As EnumXWRJCmdType, ByVal subCmd As EnumXWRJCmdSubPARA, ByVal para() As Byte, ByVal itcp As TITCP)
    Private Event recMingWenMsgPara As recMingWenMsgParaEventHandler

    Public Delegate Sub recLogReqMsgParaEventHandler(ByVal o As Object, ByVal tid As String, ByVal itcp As TITCP)
    Public Event recLogReqMsgPara As recLogReqMsgParaEventHandler

    Private Delegate Sub recMingWenMsgPosEventHandler(ByVal o As Object, ByVal tid As String, ByVal seq As ULong, ByVal cmdType As EnumXWRJCmdType, ByVal subCmd As EnumXWRJCmdSubPos, ByVal para() As Byte, ByVal itcp As TITCP)
    Private Event recMingWenMsgPos As recMingWenMsgPosEventHandler

    Private Delegate Sub recCompressMsgEventHandler(ByVal o As Object, ByVal tid As String, ByVal seq As ULong, ByVal cmdType As EnumXWRJCmdType, ByVal subCmd As EnumXWRJCmdSubPARA, ByVal para() As Byte, ByVal itcp As TITCP)
    Private Event recCompressMsg As recCompressMsgEventHandler
    ''' <summary>
    ''' 收到的信息主体
    ''' </summary>
    Private Sub GpsProtocolHandler_recCompressMsg(ByVal o As Object, ByVal tid As String, ByVal seq As ULong, ByVal cmdType As EnumXWRJCmdType, ByVal subCmd As EnumXWRJCmdSubPARA, ByVal para() As Byte, ByVal itcp As TITCP) Handles Me.recCompressMsg

        Try


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGPSXWRJ_recMsgAck")
        End Try

    End Sub
    ''' <summary>
    ''' Parameter replies are only acknowledged, with the fixed SendAck frame. The parameters
    ''' themselves are not read.
    ''' </summary>
    Private Sub GpsProtocolHandler_recMingWenMsg(ByVal o As Object, ByVal tid As String, ByVal seq As ULong, ByVal cmdType As EnumXWRJCmdType, ByVal subCmd As EnumXWRJCmdSubPARA, ByVal para() As Byte, ByVal itcp As TITCP) Handles Me.recMingWenMsgPara

        Try

            '发送确认
            SendAck(itcp)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGPSXWRJ_recMsgAck")
        End Try

    End Sub
    ''' <summary>
    ''' para layout: 4 status bytes, 6 date bytes (year after 2000, month, day, hour, minute,
    ''' second), 4 longitude bytes, 4 latitude bytes, speed, angle, reserved, 2-byte distance,
    ''' 2-byte altitude, reserved, parent-station flag, then the 4-byte cumulative distance. That is
    ''' 30 bytes in total. A shorter para throws, and the exception is logged before any event or
    ''' ack is sent.
    ''' </summary>
    Private Sub GpsProtocolHandler_recMingWenMsgPos(ByVal o As Object, ByVal tid As String, ByVal seq As ULong, ByVal cmdType As EnumXWRJCmdType, ByVal subCmd As EnumXWRJCmdSubPos, ByVal para() As Byte, ByVal itcp As TITCP) Handles Me.recMingWenMsgPos


        Try
            Dim index As Integer

            index = 0

            Dim ArrayStatus(3) As Byte

            Array.Copy(para, index, ArrayStatus, 0, ArrayStatus.Length)

            index = index + ArrayStatus.Length

            Dim msgDate As DateTime = Now()

            Try
                ' An impossible date, such as month 0, throws. The inner Catch then falls back to
                ' the local clock, so one bad timestamp does not lose the whole report. The
                ' fallback time is not shifted by the eight hours.
                msgDate = New DateTime(para(index) + 2000, para(index + 1), para(index + 2), para(index + 3), para(index + 4), para(index + 5))
                msgDate = DateAdd(DateInterval.Hour, 8, msgDate)
            Catch ex As Exception
                msgDate = Now()
            End Try

            index = index + 6

            ' Each coordinate is whole degrees plus minutes over 60. The minutes come from a
            ' whole-minute byte, a hundredths byte and a ten-thousandths byte. Example: 113, 20,
            ' 50, 25 gives 113 + (20 + 0.5 + 0.0025) / 60, which is about 113.3417.
            Dim Longtitude As Double = para(index) + (para(index + 1) + para(index + 2) / 100 + para(index + 3) / 10000) / 60

            index = index + 4

            Dim Latitude As Double = para(index) + (para(index + 1) + para(index + 2) / 100 + para(index + 3) / 10000) / 60

            index = index + 4

            Dim Speed As Byte = para(index)

            index = index + 1

            Dim Angel As Byte = para(index)
            index = index + 1

            '预留字节
            index = index + 1

            ' This 2-byte value is overwritten below by the 4-byte cumulative distance, so only
            ' the later value reaches sMsg.
            Dim distance As UInt32 = GetShortFromByteArray(para, index)
            index = index + 2

            '高程
            Dim Altitude As UInt16 = GetShortFromByteArray(para, index)
            index = index + 2

            '预留字节
            index = index + 1

            '父站信息标志
            index = index + 1

            '累计里程
            distance = GetInt32FromByteArray(para, index)
            index = index + 4


            Dim sMsg As New ClassSendMsg


            With sMsg

                .altitude = Altitude
                .Distance = distance

                Dim statusByte As Byte = ArrayStatus(0)
                If (statusByte And &H1) = 1 Then
                    .IsValideGpsInfo = EnumIsValideGps.高精度
                Else
                    .IsValideGpsInfo = EnumIsValideGps.无效
                End If

                '震动状态
                Select Case (statusByte >> 2) And 3
                    Case 0
                    Case 1
                        .IsLoadOn = EnumLoadOnState.停转
                    Case 2
                        .IsLoadOn = EnumLoadOnState.反转
                    Case 3
                        .IsLoadOn = EnumLoadOnState.正转
                End Select

                statusByte = ArrayStatus(1)
                '充电状态
                If ((statusByte >> 6) And 1) <> 0 Then
                    .IsPowerOn = EnumIsPowerOn.点火
                Else
                    .IsPowerOn = EnumIsPowerOn.熄火
                End If

                ' IsPowerOn is assigned again from bit 0 of the third status byte. This assignment
                ' runs last, so it decides the value sMsg carries.
                statusByte = ArrayStatus(2)

                '点火状态

                If (statusByte And 1) <> 0 Then
                    .IsPowerOn = EnumIsPowerOn.点火
                Else
                    .IsPowerOn = EnumIsPowerOn.熄火
                End If

                '角度
                .MyRecAngel = Angel * 2

                '获取时间
                .MyRecDate = msgDate

                '获取纬度
                .MyRecLatitude = Latitude

                '获取经度
                .MyRecLongtitude = Longtitude

                '速度
                .MyRecSpeed = Speed * 1.852

                .MyTerminalID = tid

                .SystemTime = Now()

            End With

            ' Alerts are raised once sMsg is filled, so they carry the time, position, speed,
            ' heading and terminal id of this report.
            '紧急报警
            If ((ArrayStatus(0) >> 1) And 1) <> 0 Then
                RaiseEvent recAlert(o, itcp, sMsg, EnumAlertBit.紧急报警信息)
            End If

            '超速报警
            If ((ArrayStatus(1) >> 4) And 1) <> 0 Then
                RaiseEvent recAlert(o, itcp, sMsg, EnumAlertBit.超速报警)
            End If

            '欠压报警
            If (ArrayStatus(1) And 1) <> 0 Then
                RaiseEvent recAlert(o, itcp, sMsg, EnumAlertBit.欠压报警)
            End If

            '断电报警
            If ((ArrayStatus(1) >> 1) And 1) <> 0 Then
                RaiseEvent recAlert(o, itcp, sMsg, EnumAlertBit.断电报警)
            End If

            '触发实时数据事件
            RaiseEvent recNormalPos(o, para, itcp, sMsg)

            '发送确认
            SendAck(itcp)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGPSXWRJ_recMingWenMsgPos")
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' 消息头为7e,第一个字节,02 说明是站应答
    ''' </summary>
    Private Sub GpsProtocolHandler_recMsgAck(ByVal o As Object, ByVal body As Byte(), ByVal itcp As TITCP, ByVal msgDefine As EnumXWRJMsgDefine) Handles Me.recMsgAck

        Try

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGPSXWRJ_recMsgAck")
        End Try

    End Sub
    ''' <summary>
    ''' Body layout read here: 2 leading bytes skipped, 6 BCD bytes of the terminal id, 1
    ''' plain/compressed code, a 4-byte sequence, cmd, sub-command, parameters, then 2 trailing
    ''' bytes. Parameters therefore start at index 15 and run to body.Length - 2. Example: a 40-byte
    ''' body gives 23 parameter bytes.
    ''' </summary>
    Private Sub GpsProtocolHandler_recPacket(ByVal o As Object, ByVal body As Byte(), ByVal itcp As TITCP, ByVal msgDefine As EnumXWRJMsgDefine) Handles Me.recPacket

        Try


            Dim index As Integer

            Dim tid As String
            Dim cmd As EnumXWRJCmdType
            Dim oprAckCode As EnumXWRJOprAckCode
            Dim MWPara As Byte()
            Dim MWPara1 As Byte()
            Dim seq As ULong

            index = 2

            tid = GetBCDStr(body, 12, index)
            ' The BCD field gives 12 digits, and only the first 11 are kept as the terminal id.
            tid = Left(tid, 11)

            index = index + 6
            '明文加密标识 有效信息长度 要素信息
            oprAckCode = body(index)
            index = index + 1

            seq = GetInt32FromByteArray(body, index)

            index = index + 4
            cmd = body(index)
            index = index + 1


            ' Any code other than plain or compressed-success is ignored. Every path raises at
            ' most one event.
            Select Case oprAckCode
                Case EnumXWRJOprAckCode.明文

                    Select Case cmd

                        Case EnumXWRJCmdType.参数设置与参数查询
                            Dim Subcmd2 As EnumXWRJCmdSubPARA = body(index)
                            index = index + 1

                            ' The array is sized body.Length - index - 2, which leaves out the two
                            ' trailing bytes. A body shorter than 17 bytes gives a negative size,
                            ' which throws and is logged by the outer Catch.
                            ReDim MWPara(body.Length - 1 - index - 2)

                            Array.Copy(body, index, MWPara, 0, MWPara.Length)

                            RaiseEvent recMingWenMsgPara(body, tid, seq, cmd, Subcmd2, MWPara, itcp)

                        Case EnumXWRJCmdType.上传命令

                        Case EnumXWRJCmdType.参数设置与参数查询

                        Case EnumXWRJCmdType.定位监控
                            Dim Subcmd1 As EnumXWRJCmdSubPos = body(index)
                            index = index + 1

                            Select Case Subcmd1
                                Case EnumXWRJCmdSubPos.登陆请求
                                    ' For a login request, the ack is sent before subscribers hear
                                    ' of it, so the terminal is answered even if a handler later
                                    ' throws.
                                    SendAck(itcp)
                                    RaiseEvent recLogReqMsgPara(o, tid, itcp)

                                Case EnumXWRJCmdSubPos.定次监控设置

                                ' Both timed and counted upload replies copy their parameters and
                                ' go through the same recMingWenMsgPos handler, which decodes the
                                ' position.
                                Case EnumXWRJCmdSubPos.定次上传应答
                                    ReDim MWPara(body.Length - 1 - index - 2)
                                    Array.Copy(body, index, MWPara, 0, MWPara.Length)

                                    RaiseEvent recMingWenMsgPos(body, tid, seq, cmd, Subcmd1, MWPara, itcp)

                                Case EnumXWRJCmdSubPos.定时上传应答
                                    ReDim MWPara1(body.Length - 1 - index - 2)
                                    Array.Copy(body, index, MWPara1, 0, MWPara1.Length)

                                    RaiseEvent recMingWenMsgPos(body, tid, seq, cmd, Subcmd1, MWPara1, itcp)

                                Case EnumXWRJCmdSubPos.监控取消应答

                            End Select


                        Case EnumXWRJCmdType.终端控制

                        Case EnumXWRJCmdType.升级命令

                    End Select

                Case EnumXWRJOprAckCode.压缩报文_成功

                    Select Case cmd

                        Case EnumXWRJCmdType.参数设置与参数查询

                        Case EnumXWRJCmdType.上传命令

                        Case EnumXWRJCmdType.参数设置与参数查询

                        Case EnumXWRJCmdType.定位监控

                        Case EnumXWRJCmdType.终端控制

                        Case EnumXWRJCmdType.升级命令

                    End Select

                    ' For compressed messages the inner Select has no statements. The sub-command
                    ' and parameters are read the same way whatever cmd is, then recCompressMsg is
                    ' raised.
                    Dim Subcmd3 As EnumXWRJCmdSubPos = body(index)
                    index = index + 1

                    Dim Body3 As Byte()

                    ReDim Body3(body.Length - 1 - index - 2)

                    Array.Copy(body, index, Body3, 0, Body3.Length)

                    RaiseEvent recCompressMsg(body, tid, seq, cmd, Subcmd3, Body3, itcp)

            End Select


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGPSXWRJ_recPacket")
        End Try


    End Sub
    ''' <summary>
    ''' Sends a fixed 6-byte frame in the EscapePacket layout: the start byte, define byte 0x80 and
    ''' a zero body length. No terminal id, sequence or CRC is included, so every message gets the
    ''' same ack.
    ''' </summary>
    Public Sub SendAck(ByVal itcp As TITCP)

        Dim packet As Byte()

        Try

            ReDim packet(5)

            packet(0) = &H7E
            packet(1) = &H80
            packet(2) = &H0
            packet(3) = &H0
            packet(4) = &H0
            packet(5) = &H0

            itcp.Send(packet)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "xwrj_SendAck")
        End Try

    End Sub


#End Region
End Class
