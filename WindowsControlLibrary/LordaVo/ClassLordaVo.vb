' Parses and builds packets for a GSM vehicle-terminal protocol framed by a four-byte head flag
' and a CR LF tail. Incoming bytes go from BatchRec to a packet splitter. Each whole packet is cut
' into terminal ID, sequence number, command byte and content, and passed on through the private
' RecProtocolData event. The RecProtocolData handler answers most packets with a platform
' acknowledgement, turns known commands into ClassSendMsg objects or text, and raises the public
' events. The downlink builders wrap their command content with EscapeBasicPacket, which is the
' only place that lays out the header, length, checksum and tail.
Imports WindowsControlLibrary.FuctionLibrary

Namespace LordaVo
''' <summary>
''' 北京天禾gsm数据解析，针对命令上下行
''' </summary>
''' <remarks></remarks>
Public Class ClassLordaVo

#Region "局部字段、事件"
    '包头
    Private headFlag() As Byte = {&H40, &H40, &H50, &H65}

    '包尾
    Private endFlag() As Byte = {&HD, &HA}

    '用于获取整包数据
    Private WithEvents batchEntire As ClassBatchEntirePacket = New ClassBatchEntirePacket(headFlag, endFlag)

    '接收到应用层协议解析后的数据
    Private Event RecProtocolData(ByVal o As Object, ip As String, port As Integer, tid As String, sno As UInt32, pro As EnumLordaVoCommand, content As Byte())
#End Region

#Region "公有方法"
    '分包调用
    Public Sub BatchRec(recBytes() As Byte, ip As String, port As Integer)
        Try
            ' The ip and port travel with the bytes as a two-element object array, and the
            ' splitter hands that array back as the sender of each whole packet.
            batchEntire.BatchEntirePacket(recBytes, New Object() {ip, port})
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRec")
        End Try
    End Sub
#End Region

#Region "私有方法"
    '分包处理
    Private Sub batchEntire_RecEntirePacket(sender As Object, entirePakcet As Byte()) Handles batchEntire.RecEntirePacket
        Try
            ' Read in the same order BatchRec packs them: index 0 is the address, index 1 the
            ' port.
            Dim ip As String = sender(0)
            Dim port As Integer = sender(1)

            ' Fixed header is 16 bytes: head 4, length 2, terminal ID 4, sequence 4, command 1,
            ' content length 1, so content always starts at offset 16.
            Dim ptr As Integer = 0

            '包头 4
            ptr += 4

            '命令长度 2
            ptr += 2

            '终端ID号 4
            Dim tid As String = GetUInt32FromByteArray(entirePakcet, ptr)
            ptr += 4

            '信息序列 4
            Dim sno As UInt32 = GetInt32FromByteArray(entirePakcet, ptr)
            ptr += 4

            '命令字 1
            Dim pro As EnumLordaVoCommand = entirePakcet(ptr)
            ptr += 1

            '命令内容长度 1
            Dim len As Byte = entirePakcet(ptr)
            ptr += 1

            '命令内容 len
            Dim content(len - 1) As Byte
            Array.Copy(entirePakcet, ptr, content, 0, content.Length)
            ptr += content.Length

            ' The whole raw packet is sent as the first argument, because the handler needs it to
            ' echo header bytes 4 to 15 in the acknowledgement.
            RaiseEvent RecProtocolData(entirePakcet, ip, port, tid, sno, pro, content)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "batchEntire_RecEntirePacket")
        End Try
    End Sub

    '组装基本协议包
    Private Function EscapeBasicPacket(tid As String, sno As UInt32, pro As EnumLordaVoCommand, content As Byte()) As System.Array
        Try
            ' Size is the 16-byte header plus content plus 2 CRC bytes plus the 2-byte tail; for 6
            ' bytes of content this gives 26.
            Dim re As Byte() = New Byte(16 + content.Length + 2 + 2 - 1) {}
            Dim crc As Short

            Dim ptr As Integer = 0

            '写入包头
            Array.Copy(headFlag, 0, re, ptr, headFlag.Length)
            ptr += headFlag.Length

            '写入命令长度
            re(ptr) = (re.Length >> 8) And &HFF
            re(ptr + 1) = re.Length And &HFF
            ptr += 2

            '写入终端ID号
            Dim buf() As Byte = ConvertInt32ToArray(tid)
            Array.Copy(buf, 0, re, ptr, buf.Length)
            ptr += buf.Length

            '写入信息序列号
            buf = ConvertInt32ToArray(sno)
            Array.Copy(buf, 0, re, ptr, buf.Length)
            ptr += buf.Length

            '写入命令字
            re(ptr) = pro
            ptr += 1

            '写入内容长度
            re(ptr) = content.Length
            ptr += 1

            '写入内容
            Array.Copy(content, 0, re, ptr, content.Length)
            ptr += content.Length

            '写入CRC校验
            crc = GetAndCrc(re, ptr)
            ' The sum is written high byte first; a Short of -2 (0xFFFE) gives 0xFF then 0xFE,
            ' because the shift keeps the sign and the mask keeps one byte.
            re(ptr) = (crc >> 8) And &HFF
            ptr += 1
            re(ptr) = crc And &HFF
            ptr += 1

            '写入包尾
            Array.Copy(endFlag, 0, re, ptr, endFlag.Length)
            Return re
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapeBasicPacket")
        End Try

        Return Nothing
    End Function

    '附加累加和校验
    Private Function GetAndCrc(tmp As Byte(), len As Integer) As Short
        ' An upper bound of len gives len + 1 elements, so the copy needs tmp to be at least one
        ' byte longer than len.
        Dim buf(len) As Byte
        Array.Copy(tmp, 0, buf, 0, buf.Length)
        Return GetAndCrc(buf)
    End Function

    Private Function GetAndCrc(tmp As Byte()) As Short
        Try
            Dim re As Integer = 0
            For Each v As Byte In tmp
                ' The sum is kept to its low 16 bits. A value above 32767 is returned as the
                ' matching negative Short, so the written bytes are the low 16 bits of the sum.
                re = (re + v) And &HFFFF
            Next
            If re > &H7FFF Then re -= &H10000
            Return CShort(re)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAndCrc")
        End Try

        ' Returned only when summing fails, and then written as the two bytes 0xFF 0xFF.
        Return -1
    End Function
#End Region

#Region "设置上下行"
    '设置时间间隔
    Public Function SetInterval(tid As String, gprs As UInt16, gsm As UInt16, interval As UInt16, infoSEQ As Integer) As System.Array
        Try
            ' Six bytes hold three UInt16 values in the order gprs, gsm, interval.
            Dim content(5) As Byte
            Dim ptr As Integer = 0

            ' BitConverter uses the machine byte order, which on little-endian hosts puts the low
            ' byte first, unlike the length and CRC fields; a gprs value of 30 becomes 0x1E 0x00.
            Dim buf() As Byte = BitConverter.GetBytes(gprs)
            Array.Copy(buf, 0, content, ptr, buf.Length)
            ptr += buf.Length

            buf = BitConverter.GetBytes(gsm)
            Array.Copy(buf, 0, content, ptr, buf.Length)
            ptr += buf.Length

            buf = BitConverter.GetBytes(interval)
            Array.Copy(buf, 0, content, ptr, buf.Length)
            ptr += buf.Length

            ' infoSEQ is widened to the UInt32 sequence parameter; a negative value fails that
            ' conversion, and the error is logged with Nothing returned.
            Return EscapeBasicPacket(tid, infoSEQ, EnumLordaVoCommand.设置时间间隔, content)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetInterval")
        End Try

        Return Nothing
    End Function

    '控制中心发送断油断电指令式
    Public Function Cut(tid As String, cutMode As EnumCmdCutMode, infoSeq As Integer) As System.Array
        Try
            Dim content() As Byte = {cutMode}

            Return EscapeBasicPacket(tid, infoSeq, EnumLordaVoCommand.断油断电, content)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Cut")
        End Try

        Return Nothing
    End Function

    '下发短消息
    Public Function SendMsg(tid As String, msg As String, infoSeq As Integer) As System.Array
        Try
            ' Encoded with the system default code page, so the byte count, and with it the
            ' 255-byte content limit, depends on the characters used.
            Dim content() As Byte = System.Text.Encoding.Default.GetBytes(msg)

            Return EscapeBasicPacket(tid, infoSeq, EnumLordaVoCommand.下发短消息, content)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendMsg")
        End Try

        Return Nothing
    End Function

    '超速报警门限
    Public Function OverSpeed(tid As String, ByVal infoSeq As Integer, speed As Byte) As System.Array
        ' Two content bytes: the speed threshold, then a fixed 0x01 selecting the speed source.
        Dim content(1) As Byte
        content(0) = speed
        content(1) = &H1 'GPS速度

        ' Unlike most builders here, this one has no handler of its own, so a failure in argument
        ' conversion reaches the caller; errors inside EscapeBasicPacket are still logged and give
        ' Nothing.
        Return EscapeBasicPacket(tid, infoSeq, EnumLordaVoCommand.设置超速报警门限, content)
    End Function

    '压缩码非压缩码
    Public Function SetMode(tid As String, infoSeq As Integer, mode As EnumCompressMode) As System.Array
        Dim content() As Byte = {mode}
        Return EscapeBasicPacket(tid, infoSeq, EnumLordaVoCommand.控制中心设置车台发送数据格式命令, content)
    End Function

    '查询参数
    Public Function QueryPara(tid As String, infoSeq As Integer, qm As EnumQueryCommand) As System.Array
        Dim content() As Byte = {qm}
        Return EscapeBasicPacket(tid, infoSeq, EnumLordaVoCommand.参数查询, content)
    End Function

    '透明传输
    Public Function Transmit(tid As String, infoSeq As Integer, data() As Byte) As System.Array
        Return EscapeBasicPacket(tid, infoSeq, EnumLordaVoCommand.透明传输, data)
    End Function

    '监听 length 15
    Public Function Listen(tid As String, infoSeq As Integer, phone As String) As System.Array
        ' Each character of the phone number becomes one ASCII byte, so the content length equals
        ' the number of digits.
        Dim buf() As Byte = System.Text.Encoding.ASCII.GetBytes(phone)
        Return EscapeBasicPacket(tid, infoSeq, EnumLordaVoCommand.监听, buf)
    End Function

    '点名
    Public Function Position(tid As String, infoSeq As Integer) As System.Array
        ' Sends a single zero byte as content.
        Dim content(0) As Byte
        Return EscapeBasicPacket(tid, infoSeq, EnumLordaVoCommand.点名, content)
    End Function
#End Region

#Region "设置ID,车载终端将被设置成新ID号，而旧ID号将不能再用于与其通信。"
    '修改ID
    Public Function ModifyID(tid As String, newID As String, infoSeq As Integer) As System.Array
        Try
            ' The new ID is turned into four bytes in the same way as the header ID in
            ' EscapeBasicPacket.
            Dim content() As Byte = ConvertInt32ToArray(newID)

            Return EscapeBasicPacket(tid, infoSeq, EnumLordaVoCommand.设置车台ID号码, content)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ModifyID")
        End Try

        Return Nothing
    End Function

    '修改IP
    Public Function ModifyIp(tid As String, ip As String, infoSeq As Integer) As System.Array
        Try
            ' The address text is turned into bytes by ConvertIPStrToArr, and those bytes make up
            ' the whole content.
            Dim content() As Byte = ConvertIPStrToArr(ip)

            Return EscapeBasicPacket(tid, infoSeq, EnumLordaVoCommand.设置车台发送对象的IP地址, content)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ModifyIp")
        End Try

        Return Nothing
    End Function
#End Region

#Region "上行数据"
    '处理接收到的应用层数据
    Private Sub ClassLordaVo_RecProtocolData(ByVal o As Object, ip As String, port As Integer, tid As String, sno As UInt32, pro As EnumLordaVoCommand, content As Byte()) Handles Me.RecProtocolData
        Try
            '自动应答
            Select Case pro
                ' Commands 16 (0x10, acknowledgement from the terminal) and 17 (0x11) get no
                ' reply; every other command is answered before it is handled.
                Case 16, 17
                Case Else
                    ' o is the raw packet from the splitter, so the reply echoes its header bytes.
                    Dim ack() As Byte = GetPlatformAck(tid, o)
                    RaiseEvent NeedSendAck(o, ip, port, ack)
            End Select

            Select Case pro
                Case &H22 '34 响应信息 查询参数响应的内容以文本方式发送返回
                    Try
                        Dim sm As New ClassSendMsg
                        With sm
                            Dim i = 0
                            Dim commResult As EnumQueryCommand = content(0)
                            i += 1
                            ' tmp holds the content after the first byte, which gives the query
                            ' type; content of length 1 gives an empty tmp.
                            Dim tmp(content.Length - 1 - 1) As Byte
                            Array.Copy(content, i, tmp, 0, tmp.Length)
                            Dim result As String = String.Empty
                            Select Case commResult
                                Case EnumQueryCommand.查询车台地址, EnumQueryCommand.查询车台ID号
                                    result = System.Text.Encoding.ASCII.GetString(tmp)
                                Case EnumQueryCommand.查询车台发送时间间隔, EnumQueryCommand.查询速度报警门限阀制, _
                                EnumQueryCommand.查询模拟量值, EnumQueryCommand.查询车台端口号
                                    ' Two-byte values are read as a short number and sent as
                                    ' decimal text.
                                    result = GetShortFromByteArray(tmp, 0)
                                ' No decoding is done for the position query, so its result stays
                                ' an empty string.
                                Case EnumQueryCommand.查询车台所在的位置信息
                                Case EnumQueryCommand.查询车台设置的IP地址
                                    result = GetIpStrFromArr(tmp)
                                Case EnumQueryCommand.查询压缩码非压缩码
                                    Dim modeValue As Byte = tmp(0)
                                    If modeValue = 1 Then
                                        result = "非压缩"
                                    Else
                                        result = "压缩"
                                    End If
                                Case EnumQueryCommand.查询各种开关量状态, EnumQueryCommand.查询车台状态
                                    ' The first status byte is sent as its decimal value, so 0x05
                                    ' becomes "5".
                                    result = tmp(0)
                            End Select

                            RaiseEvent RecCommandACK(content, result.ToString, tid)
                        End With
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "RecAnswerForCenter")
                    End Try
                Case &H0
                Case &H18 '24
                    ' Commands 0x18, 0x1A, 0x11 and 0x12 share one position layout, handled by
                    ' BatchBasicPosition.
                    BatchBasicPosition(content, sno, tid, ip, port, o)
                Case &H1A '26
                    BatchBasicPosition(content, sno, tid, ip, port, o)
                Case &H38 ''56 压缩码非压缩码
                Case &H13 ''19 短信息阅读
                    Dim sm As New ClassSendMsg
                    With sm
                        ' The message text is carried in the MyRemoteHostIP field of the message
                        ' object.
                        .MyRemoteHostIP = System.Text.Encoding.Default.GetString(content)
                        .MyProtocolNo = AckInfo.RecMessage
                        .MyTerminalID = tid
                        .MyRecDate = Now
                    End With

                    RaiseEvent RecMsgInfo(content, sm)
                    sm = Nothing
                Case &H31 '... 修改ID号码
                Case &H11 '17 追加定位信息压缩
                    BatchBasicPosition(content, sno, tid, ip, port, o)
                Case &H39 '... 发送时间间隔
                Case &H17 '23 报警信息包
                    Dim alertFlag As Byte = content(0)
                    Dim sm As New ClassSendMsg
                    With sm
                        .MyRecDate = Now
                        .MyTerminalID = tid
                        .MyRemoteHostIP = ip
                        .MyRemotePort = port
                        .MyProtocolNo = AckInfo.RecAlert
                        ' Bit 0 of the first alert byte is mapped onto MyRecBytesTotal: clear
                        ' gives 0, set gives 2.
                        If (alertFlag And &H1) = 0 Then
                            .MyRecBytesTotal = 0
                        Else
                            .MyRecBytesTotal = 2
                        End If
                    End With

                    RaiseEvent RecAlert(o, sm)
                    sm = Nothing
                Case &H3F '63 修改车台发送对象的IP地址
                Case &H14 '20 事件回报
                    ' Only the first content byte is used, and the error code is sent as the
                    ' acknowledgement text.
                    Dim errCode As EnumLordaVoError = content(0)

                    RaiseEvent RecCommandACK(content, errCode, tid)
                Case &H10 '16 控制中心应答
                    Dim ptr As Integer = 0

                    '应答序列
                    ptr += 10

                    '命令字节
                    Dim pc As EnumLordaVoCommand = content(ptr)
                    RaiseEvent RecCommandACK(content, pc, tid)
                Case &H3A '58 参数查询
                Case &H35 ''53 参数查询
                Case &H34 ''52 信息查询
                Case &H30 ''48 修改终端ID的命令
                Case &H37 '55 修改IP
                Case &H80 ''128 录音数据传输
                Case &H32 ''50 录音设定
                Case &H60 '96 录音数据通知
                Case &H33 ''51 录音数据全部或者部分传送完毕的命令
                Case &H12 '18 追加定位信息
                    BatchBasicPosition(content, sno, tid, ip, port, o)
                Case &H81 '129 数据传输
                    Try
                        Dim ptr As Integer = 0
                        '时间
                        Dim dt As DateTime = GetDate(content, ptr)
                        ' The date takes 7 bytes; GetDate gets the index by value, so the caller
                        ' moves past it itself.
                        ptr += 7
                        '秒表状态
                        Dim secondTable(9) As UInt32
                        Dim idx As Integer = 0
                        ' The first stopwatch value is 2 bytes and the next nine are 4 bytes each,
                        ' so the content needs 7 + 2 + 36 = 45 bytes.
                        secondTable(idx) = GetShortFromByteArray(content, ptr)
                        idx += 1
                        ptr += 2
                        While idx < 10
                            secondTable(idx) = GetInt32FromByteArray(content, ptr)
                            ptr += 4
                            idx += 1
                        End While

                        Dim str As String = String.Empty
                        For Each i As UInt32 In secondTable
                            str = str & i & "|"
                        Next
                        ' Drops the trailing separator, so ten values become text such as
                        ' "5|0|0|0|0|0|0|0|0|12".
                        str = Left(str, str.Length - 1)

                        Dim sm As New ClassSendMsg
                        With sm
                            .MyRecDate = dt
                            .MyProtocolNo = AckInfo.transitData
                            .MyTerminalID = tid
                            .MyRemotePort = port
                            .MyRemoteHostIP = ip
                            .MySendInfoSeq = str

                        End With

                        ' A packet shorter than 45 bytes makes the reads above fail; only this
                        ' branch is dropped and logged, and RecUpdateInfo is still raised.
                        RaiseEvent RecCalviFenTrans(o, sm)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "黄工透传板")
                    End Try
            End Select


            '更新添加数据
            RaiseEvent RecUpdateInfo(o, tid, ip, port)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassLordaVo_RecProtocolData")
        End Try
    End Sub

    Public Event RecCalviFenTrans(o As Object, sm As ClassSendMsg)

    '接收到报警信息
    Public Event RecAlert(o As Object, sm As ClassSendMsg)

    '接收到各种设置命令回应信息
    Public Event RecCommandACK(o As Object, ackInfo As String, tid As String)

    '更新数据库信息
    Public Event RecUpdateInfo(o As Object, tid As String, ip As String, port As Integer)

    '获取通用时间
    Private Function GetDate(content() As Byte, i As Integer) As DateTime
        Try
            Dim re As DateTime = Now
            Dim year As UInt16
            Dim month, day, hour, minute, second As Byte
            ' Layout is a two-byte year, then one byte each for month, day, hour, minute and
            ' second, 7 bytes in all.
            year = GetShortFromByteArray(content, i)
            i += 2
            month = content(i)
            i += 1
            day = content(i)
            i += 1
            hour = content(i)
            i += 1
            minute = content(i)
            i += 1
            second = content(i)
            i += 1

            Try
                ' Values out of range fall back to the current time; a month of 13, for example,
                ' returns Now.
                If year > Now.Year Then
                    Return Now
                ElseIf month > 12 Then
                    Return Now
                ElseIf day > 31 Then
                    Return Now
                ElseIf hour > 23 Then
                    Return Now
                ElseIf minute > 60 Then
                    Return Now
                ElseIf second > 60 Then
                    Return Now
                Else
                    ' The date and time parts are joined as text and converted back. Values that
                    ' pass the checks above but are not a real date or time, such as month 0 or
                    ' minute 60, throw and fall back to Now.
                    re = DateValue(year & "-" & month & "-" & day) & " " & TimeValue(hour & ":" & minute & ":" & second)
                End If
            Catch ex As Exception
                re = Now
            End Try

            Return re
        Catch ex As Exception
        End Try

        Return Now
    End Function

    '批量返回事件 GPRS
    Public Sub BatchBasicPosition(content() As Byte, sno As Integer, tid As String, ip As String, port As Integer, entirePacket() As Byte)
        Try
            Dim sm As New ClassSendMsg
            With sm
                Dim i = 0
                ' Position content is 18 bytes: date 7, latitude 4, longitude 4, speed 1, heading
                ' 1, status 1.
                .MyRecDate = GetDate(content, i)
                i += 7

                Dim tmp As Double

                '纬度 DWORD 定位数据 精度1/3600*100 .RecpLatitude
                tmp = GetDWordFromByte(content, i)
                ' The raw value is in thousandths of an arc-second, so dividing by 3600 and then
                ' 1000 gives degrees; 144000000 becomes 40.
                tmp = tmp / 3600 / 1000
                .MyRecLatitude = tmp
                i += 4

                '经度
                tmp = GetDWordFromByte(content, i)
                tmp = tmp / 3600 / 1000
                .MyRecLongtitude = tmp
                i += 4

                '速度
                Dim speed As Byte = content(i)
                .MyRecSpeed = speed
                i += 1

                '角度
                Dim angel As UInt16 = content(i) * 2
                .MyRecAngel = angel
                i += 1

                '状态
                Dim sta As Byte = content(i)
                Dim valGps As EnumIsValideGps
                ' Only bit 0 of the status byte is used: set marks the fix as 高精度, clear as 无效.
                If (sta And 1) = 1 Then
                    valGps = EnumIsValideGps.高精度
                Else
                    valGps = EnumIsValideGps.无效
                End If
                .IsValideGpsInfo = valGps

                '信息序列号
                .MySendInfoSeq = sno
                '是否点火
                .IsPowerOn = EnumIsPowerOn.点火

                '终端ID号
                .MyTerminalID = tid
                '客户端IP
                .MyRemoteHostIP = ip
                '端口号
                .MyRemotePort = port
                .MyProtocolNo = AckInfo.RecIntervalPosition

            End With
            RaiseEvent RecPositionInfo(content, sm)
        Catch ex As Exception
            ' The whole packet is used only for this log text, written as hex.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "非压缩的定位信息" & System.BitConverter.ToString(entirePacket))
        End Try
    End Sub

    '发送平台确认
    Public Function GetPlatformAck(tid As String, srcBytes() As Byte) As System.Array
        Try
            ' Twelve bytes from offset 4 of the received packet: its length, terminal ID,
            ' sequence, command and content length.
            Dim content() As Byte = New Byte(11) {}
            Array.Copy(srcBytes, 4, content, 0, content.Length)
            ' The reply always uses sequence number 0.
            Return EscapeBasicPacket(tid, 0, EnumLordaVoCommand.下发确认信息, content)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPlatformAck")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Raised with the acknowledgement bytes and the sender's address so that the host can send
    ''' them back; this class does no sending itself.
    ''' </summary>
    Public Event NeedSendAck(ByVal o As Object, ip As String, port As Integer, sendBytes() As Byte)

    '接收到位置信息
    Public Event RecPositionInfo(o As Object, sm As ClassSendMsg)

    '接收到短信息
    Public Event RecMsgInfo(o As Object, sm As ClassSendMsg)

#End Region


End Class
End Namespace
