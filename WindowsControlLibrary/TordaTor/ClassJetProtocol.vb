Imports System.Text

Namespace TordaTor

''' <summary>
''' Each command builder wraps its body with EscapBasicPakcet and returns the frame for the caller
''' to send, or Nothing if an exception was logged. Received bytes go in through BatchRec. Whole
''' frames come back through batchEntir_RecEntirePacket, which checks the checksum and raises
''' recProtocolData. ClassJetProtocol_recProtocolData then turns each frame into one of the public
''' events.
''' </summary>
Public Class ClassJetProtocol
    '包头
    Private recHeader() As Byte = {&H55, &H7A}

    '不再检测包头   防止数据头被截留
    Private WithEvents batchEntir As ClassBatchEntirePacket = New ClassBatchEntirePacket(recHeader, Nothing)
    ''' <summary>
    ''' This is an internal step only. It is raised once a frame's checksum matches and is handled
    ''' in this same class, which separates framing from command dispatch.
    ''' </summary>
    Private Event recProtocolData(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal body() As Byte)

    ''' <summary>
    ''' This holds the map between terminal IDs and TCP connections. Registration writes to it, and
    ''' every other reply looks up its tid through GetTID on the connection.
    ''' </summary>
    Private terminalManagerValue As New ClassTerminalLoginInfoManager

    Public Property terminalManager() As ClassTerminalLoginInfoManager
        Get
            Return terminalManagerValue
        End Get
        Set(ByVal value As ClassTerminalLoginInfoManager)
            terminalManagerValue = value
        End Set
    End Property


#Region "包裹命令，校验码"


    ''' <summary>
    ''' Frame layout: two fixed header bytes, the command, the body length as 16-bit big-endian, one
    ''' zero byte, the body, and one checksum byte. For a 2-byte body the frame is 9 bytes: 0-1
    ''' header, 2 cmd, 3-4 length (0,2), 5 zero, 6-7 body, 8 checksum.
    ''' </summary>
    Public Function EscapBasicPakcet(ByVal cmd As EnumCommand, ByVal data() As Byte) As Byte()

        Try

            ' The 6 fixed leading bytes plus the body plus 1 checksum byte. A null data throws
            ' here, is logged, and the function returns Nothing.
            Dim originalPacket(6 + data.Length + 1 - 1) As Byte
            Dim indexPacket As Integer = 0

            originalPacket(indexPacket) = 170
            indexPacket += 1
            originalPacket(indexPacket) = 117
            indexPacket += 1
            originalPacket(indexPacket) = cmd
            indexPacket += 1

            ' Only the low 16 bits of the length are encoded, so the body must stay under 65536
            ' bytes for the length field to match.
            originalPacket(indexPacket) = (data.Length >> 8) And 255
            indexPacket += 1
            originalPacket(indexPacket) = data.Length And 255
            indexPacket += 1

            ' The sixth byte is left at 0 on send. On receive this position carries the result
            ' code.
            indexPacket += 1


            Array.Copy(data, 0, originalPacket, indexPacket, data.Length)
            indexPacket += data.Length

            ' The checksum slot is still 0 when the whole array is passed in. The receive path
            ' calls the same helper on the full received frame, so both sides compute it the same
            ' way.
            originalPacket(indexPacket) = GetXorCrcLastIsCrc(originalPacket) 'Xor校验值

            Return originalPacket

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapBasicPakcet")
        End Try
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' This shares the EnumCommand.报警包 command number with CutOil. The first body byte tells the
    ''' terminal which action is meant.
    ''' </summary>
    Public Function CancelAlert() As Byte()
        Try
            Dim data(1) As Byte
            data(0) = &H10
            data(1) = &H0
            Return EscapBasicPakcet(EnumCommand.报警包, data)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CancelAlert")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The body is the action byte followed by 1 to cut or 0 to restore.
    ''' </summary>
    Public Function CutOil(ByVal isCut As Boolean) As Byte()
        Try
            Dim data(1) As Byte
            data(0) = &H60
            If isCut = True Then
                data(1) = &H1
            Else
                data(1) = &H0
            End If
            Return EscapBasicPakcet(EnumCommand.报警包, data)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CutOil")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Both values go out as raw single bytes. Their units are not interpreted here.
    ''' </summary>
    Public Function SetOverSpeed(ByVal speed As Byte, ByVal time As Byte) As Byte()
        Try
            Dim data(1) As Byte
            data(0) = speed
            data(1) = time
            Return EscapBasicPakcet(EnumCommand.超速限制设置, data)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetOverSpeed")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The body is 4 bytes: the driving time and then the stop time, each converted by
    ''' ModulePacket.ConvertShortToArray.
    ''' </summary>
    Public Function SetLongTimeDriving(ByVal drivingTime As UInt16, ByVal stopTime As UInt16) As Byte()
        Try
            Dim data(3) As Byte
            Dim drivingArr() As Byte = ModulePacket.ConvertShortToArray(drivingTime)
            Dim index As Integer = 0
            Array.Copy(drivingArr, 0, data, index, drivingArr.Length)
            index += drivingArr.Length

            drivingArr = ModulePacket.ConvertShortToArray(stopTime)
            Array.Copy(drivingArr, 0, data, index, drivingArr.Length)
            index += drivingArr.Length

            Return EscapBasicPakcet(EnumCommand.疲劳驾驶设置, data)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetLongTimeDriving")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The body is 7 bytes: the interval, the distance, and a final flag byte that records which of
    ''' the two is active.
    ''' </summary>
    Public Function SetTimeDistancePosition(ByVal interval As UInt32, ByVal distance As UInt16) As Byte()
        Try
            Dim data(6) As Byte
            Dim passageArr() As Byte = ModulePacket.ConvertInt32ToArray(interval)
            Dim index As Integer = 0

            Array.Copy(passageArr, 0, data, index, passageArr.Length)
            index += passageArr.Length

            passageArr = ModulePacket.ConvertShortToArray(distance)
            Array.Copy(passageArr, 0, data, index, passageArr.Length)
            index += passageArr.Length

            Dim typeByte As Byte

            ' The high nibble marks a non-zero interval and the low nibble a non-zero distance.
            ' Both set gives &H11, interval only gives &H10, distance only gives &H01, and both
            ' zero gives 0.
            If interval <> 0 Then
                typeByte = 1
                typeByte <<= 4
            End If
            If distance <> 0 Then
                typeByte += 1
            End If
            data(index) = typeByte

            Return EscapBasicPakcet(EnumCommand.检测时间设置, data)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetTimeDistancePosition")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Bit 1 is long-time driving and bit 0 is overspeed. For example, both True gives 3 and only
    ''' overspeed gives 1.
    ''' </summary>
    Public Function SetValide(ByVal overSpeedIsValid As Boolean, ByVal longTimeDriving As Boolean) As Byte()
        Try
            Dim data(0) As Byte
            If longTimeDriving = True Then
                data(0) = &H2
            End If
            If overSpeedIsValid = True Then
                data(0) += 1
            End If
            Return EscapBasicPakcet(EnumCommand.有效设置, data)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetValide")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' The body is resized to zero length, so the result is a 7-byte frame whose length field is 0.
    ''' This is used for queries, restart, sync replies and registration requests.
    ''' </summary>
    Public Function GetEmptyPacket(ByVal cmd As EnumCommand) As Byte()
        Try
            Dim data(0) As Byte
            Array.Resize(data, 0)
            Return EscapBasicPakcet(cmd, data)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEmptyPacket")
        End Try
        Return Nothing
    End Function

    Public Function GetHardVer() As Byte()
        Return GetEmptyPacket(EnumCommand.设备版本)
    End Function

    Public Function ResetTerminal() As Byte()
        Return GetEmptyPacket(EnumCommand.设备重启)
    End Function

    ''' <summary>
    ''' IDs shorter than 20 characters are passed through ModulePacket.StrDup with 20. Longer IDs
    ''' are encoded at full length, and the frame length field follows that.
    ''' </summary>
    Public Function ModifyID(ByVal id As String) As Byte()
        Try
            If id.Length < 20 Then
                id = ModulePacket.StrDup(id, 20)
            End If
            Dim bufArr() As Byte = System.Text.Encoding.ASCII.GetBytes(id)
            Return EscapBasicPakcet(EnumCommand.设备编码设置, bufArr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ModifyID")
        End Try
        Return Nothing
    End Function

    Public Function ModifyIPPort(ByVal ip As String, ByVal port As Integer, ByVal vpn As String) As Byte()
        Try
            ' The fixed 26-byte body holds the IP, the port and a 20-byte VPN field. Unused VPN
            ' bytes stay zero.
            Dim data(4 + 2 + 20 - 1) As Byte

            Dim index As Integer = 0
            Dim portArr() As Byte

            Dim ipArr() As Byte = ModuleFuctions.ConvertIPStrToArr(ip)
            Array.Copy(ipArr, 0, data, index, ipArr.Length)
            index += ipArr.Length

            ' CType throws OverflowException for ports outside 0 to 65535. The Catch below logs it
            ' and Nothing is returned.
            portArr = ConvertShortToArray(CType(port, UInt16))
            Array.Copy(portArr, 0, data, index, portArr.Length)
            index += portArr.Length


            portArr = Encoding.ASCII.GetBytes(vpn)
            ' The copy is clamped to the space left after the IP and port, so a VPN string longer
            ' than 20 bytes is truncated.
            Array.Copy(portArr, 0, data, index, Math.Min(portArr.Length, data.Length - index))
            Return EscapBasicPakcet(EnumCommand.IP端口设置, data)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ModifyIPPort")
        End Try
        Return Nothing
    End Function

    Public Function CmdListen(ByVal phone As String) As Byte()
        Try
            Dim bufArr() As Byte = System.Text.Encoding.ASCII.GetBytes(phone)
            ' Array.Resize truncates longer numbers or zero-pads shorter ones, so the body is
            ' always exactly 20 bytes.
            Array.Resize(bufArr, 20)
            Return EscapBasicPakcet(EnumCommand.监听, bufArr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdListen")
        End Try
        Return Nothing
    End Function

    Public Function SendTxt(ByVal txt As String) As Byte()
        Try
            Dim bufArr() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes(txt)
            ' The text is UTF-16 big-endian, so 140 bytes hold 70 code units. Longer text is cut
            ' and shorter text is zero-padded.
            Array.Resize(bufArr, 140)
            Return EscapBasicPakcet(EnumCommand.下发GPRS短信, bufArr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendTxt")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The body is the serial number, the BCD timestamp from Now, the source label, the source
    ''' position, the destination label and the destination position, all in UTF-16 big-endian.
    ''' </summary>
    Public Function SendDianZhao(ByVal srcStrPos As String, ByVal dstStrPos As String, ByVal serialNo As Byte) As Byte()
        Try
            Dim bcdDatetimeArr() As Byte = ModulePacket.ConvertDateToBcd(Now)

            Dim srcLabelArr() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes("客户位置")
            Dim dstLabelArr() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes("目的地")

            Dim srcPosArr() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes(srcStrPos)
            Dim dstPosArr() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes(dstStrPos)

            ' The 2-byte terms are the three separators inserted below. The size must stay in step
            ' with those inserts or the copies will overrun.
            Dim data(1 + bcdDatetimeArr.Length + srcLabelArr.Length + 2 + srcPosArr.Length + 2 + dstLabelArr.Length + 2 + dstPosArr.Length - 1) As Byte
            Dim index As Integer = 0

            data(index) = serialNo
            index += 1
            Array.Copy(bcdDatetimeArr, 0, data, index, bcdDatetimeArr.Length)
            index += bcdDatetimeArr.Length

            Array.Copy(srcLabelArr, 0, data, index, srcLabelArr.Length)
            index += srcLabelArr.Length
            ' 00 3A is a colon in UTF-16 big-endian and separates each label from its value. 00 3B
            ' below is a semicolon that separates the two entries.
            data(index) = &H0
            index += 1
            data(index) = &H3A
            index += 1

            Array.Copy(srcPosArr, 0, data, index, srcPosArr.Length)
            index += srcPosArr.Length
            data(index) = &H0
            index += 1
            data(index) = &H3B
            index += 1

            Array.Copy(dstLabelArr, 0, data, index, dstLabelArr.Length)
            index += dstLabelArr.Length
            data(index) = &H0
            index += 1
            data(index) = &H3A
            index += 1

            Array.Copy(dstPosArr, 0, data, index, dstPosArr.Length)
            index += dstPosArr.Length

            Return EscapBasicPakcet(EnumCommand.电召命令, data)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendDianZhao")
        End Try
        Return Nothing
    End Function



    '有数据包接收到
    Public Sub BatchRec(ByVal recBytes() As Byte, ByVal itcp As TITCP)
        Try
            ' Bytes may arrive split or joined. The splitter raises RecEntirePacket once per
            ' complete frame, which may be zero, one or several times per call.
            batchEntir.BatchEntirePacketForTordaTor(recBytes, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRec")
        End Try
    End Sub

    ''' <summary>
    ''' Parsing mirrors EscapBasicPakcet. For example, length bytes 01 02 give a body length of 258.
    ''' A frame shorter than its declared length throws while copying and is only logged.
    ''' </summary>
    Private Sub batchEntir_RecEntirePacket(ByVal sender As Object, ByVal entirePakcet As System.Array) Handles batchEntir.RecEntirePacket
        Try
            Dim index As Integer = 0

            '包头
            index += 2
            Dim cmd As EnumCommand = CType(entirePakcet(index), EnumCommand)
            index += 1

            Dim bodyLength As UInt16 = 0
            bodyLength = entirePakcet(index)
            bodyLength <<= 8
            index += 1
            bodyLength += entirePakcet(index)

            index += 1
            Dim result As EnumResult = CType(entirePakcet(index), EnumResult)
            index += 1

            ' A length of 0 gives data(-1), which is an empty array, so empty replies still
            ' dispatch.
            Dim data(bodyLength - 1) As Byte
            Array.Copy(entirePakcet, index, data, 0, bodyLength)

            index += bodyLength
            Dim recCrc As Byte = entirePakcet(index)

            Dim crc As Byte = GetXorCrcLastIsCrc(entirePakcet)
            ' A mismatched frame is dropped silently. No error reply is sent.
            If crc <> recCrc Then
                Return
            End If

            RaiseEvent recProtocolData(sender, cmd, result, data)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "batchEntir_RecEntirePacket")
        End Try
    End Sub


    '最简单的数据包收到事件 数据也未经过任何处理
    Private Sub ClassJetProtocol_recProtocolData(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal body() As Byte) Handles Me.recProtocolData
        Try
            '手台不发起命令，所有收到的数据都是手台发送的 定位台发往手台的数据可以直接队列发送

            Dim con As TITCP = sender

            Dim index As Integer = 0
            Select Case cmd
                Case EnumCommand.设备注册包, EnumCommand.设备注册包
                    ' Only the 20-byte ASCII ID is used. The index steps that follow skip fields
                    ' this code does not read, and the connection is then bound to that ID.
                    Dim terminalID As String = System.Text.Encoding.ASCII.GetString(body, index, 20)
                    index += 20
                    index += 5
                    'date 
                    index += 3
                    index += 2

                    '上线标志
                    index += 2

                    terminalManager.UpDateVehicle(terminalID, con.RemoteIp, con.RemotePort, con, EnumIsValideGps.高精度, EnumTerminalLoginMode.Tcp, "", 0, 0)
                Case EnumCommand.报警包, EnumCommand.经纬度包, EnumCommand.定位点名
                    ' An EnumCommand.报警包 frame with a non-success result is the acknowledgement of
                    ' CancelAlert or CutOil. It does not carry a position.
                    If cmd = EnumCommand.报警包 AndAlso result <> EnumResult.成功 Then
                        '取消报警、断油电、恢复油电的应答与报警包同一命令号，以结果区分
                        RaiseEvent RecCancelAlertCutOilResult(sender, cmd, result, body, terminalManager.GetTID(con))
                        Return
                    End If
                    '定位数据返回
                    Dim sm As New ClassSendMsg
                    With sm
                        .MyTerminalID = terminalManager.GetTID(con)
                        ' When the connection has no registered ID, an empty registration packet
                        ' is sent and this frame is discarded.
                        If .MyTerminalID Is Nothing Then
                            '向对方发送映射请求 对方没有发送注册包
                            con.Send(GetEmptyPacket(EnumCommand.设备注册包))
                            Return
                        End If

                        Dim t1 As UInt32 = body(index)
                        t1 <<= 8
                        index += 1
                        t1 += body(index)
                        t1 <<= 8
                        index += 1
                        t1 += body(index)

                        index += 1
                        ' Longitude and latitude are 4 BCD bytes each, read at body offsets 3 and
                        ' 7.
                        .MyRecLongtitude = GetLngLat(body, 4, index)
                        index += 4
                        .MyRecLatitude = GetLngLat(body, 4, index)
                        index += 4

                        '第一位  是否上电  1表示下电 0表示上电                               默认是1
                        '第二位  经纬度信息是否有效  1无效 0有效
                        Dim twoByte As Byte = body(index)

                        ' Bit 7 of the status byte is the power flag and bit 6 is the GPS-valid
                        ' flag. Each is shifted down to 0 or 1.
                        .IsPowerOn = (twoByte >> 7) And 1
                        .IsValideGpsInfo = (twoByte >> 6) And 1

                        index += 1
                        ' The angle is sent in hundredths and the speed in tenths. For example, a
                        ' raw speed of 653 becomes 65.3.
                        .MyRecAngel = ModulePacket.GetShortFromByteArray(body, index) / 100
                        index += 2

                        .MyRecSpeed = ModulePacket.GetShortFromByteArray(body, index) / 10
                        index += 2

                        '定位数据返回
                        Dim strMyRecDate As String = ModulePacket.GetBCDStr(body, 6, index)


                        ' The 6 BCD bytes are read as yymmddhhmmss with 2000 added to the year.
                        ' The terminal's time is used only when GPS is valid; otherwise the local
                        ' time is used.
                        If .IsValideGpsInfo = EnumIsValideGps.高精度 Then
                            .MyRecDate = New DateTime(2000 + Mid(strMyRecDate, 1, 2), Mid(strMyRecDate, 3, 2), Mid(strMyRecDate, 5, 2),
                                                        Mid(strMyRecDate, 7, 2), Mid(strMyRecDate, 9, 2), Mid(strMyRecDate, 11, 2))
                        Else
                            .MyRecDate = Now
                        End If

                        index += 6
                    End With

                    RaiseEvent RecPosPacket(sender, cmd, sm, body)

                Case EnumCommand.报警包
                    Dim tid As String = terminalManager.GetTID(con)
                    RaiseEvent RecCancelAlertCutOilResult(sender, cmd, result, body, tid)
                Case EnumCommand.超速限制设置, EnumCommand.疲劳驾驶设置, EnumCommand.检测时间设置, EnumCommand.有效设置, EnumCommand.IP端口设置,
                    EnumCommand.监听, EnumCommand.设备重启
                    '通用返回代码
                    Dim tid As String = terminalManager.GetTID(con)
                    RaiseEvent RecNormalCommandResult(sender, cmd, result, body, tid)
                Case EnumCommand.同步包
                    ' A sync frame is answered with an empty sync frame on the same connection.
                    con.Send(GetEmptyPacket(EnumCommand.同步包))
                Case EnumCommand.电召命令
                    ' Byte 0 of a dispatch acknowledgement echoes the serial number given to
                    ' SendDianZhao, and byte 1 is the terminal's result.
                    Dim recDzNo As Byte = body(index)
                    index += 1
                    Dim actRes As EnumDianZhaoResult = body(index)
                    Dim tid As String = terminalManager.GetTID(con)
                    RaiseEvent RecDianZhaoAckResult(sender, cmd, actRes, body, recDzNo, tid)
                Case EnumCommand.设备版本
                    Dim tid As String = terminalManager.GetTID(con)
                    ' The body is 5 ASCII model characters, then 5 hardware version bytes and 5
                    ' LCD version bytes. Each version is rendered as dotted numbers.
                    Dim model As String = System.Text.Encoding.ASCII.GetString(body, index, 5)

                    index += 5
                    Dim hardVer As String = GetStringFromBytesSplitWithDot(body, index, 5)
                    index += 5
                    Dim lcdVer As String = GetStringFromBytesSplitWithDot(body, index, 5)
                    RaiseEvent RecQueryVer(sender, cmd, model, hardVer, lcdVer, body, tid)

                Case Else
                    Dim tid As String = terminalManager.GetTID(con)
                    ' Unrecognised commands are logged with their body bytes in hex and the
                    ' terminal ID.
                    My.Application.Log.WriteEntry("收到未知命令" & BitConverter.ToString(body) + "tid:" & tid)
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassJetProtocol_recProtocolData")
        End Try
    End Sub

    ''' <summary>
    ''' This turns BCD degrees-and-minutes into decimal degrees. For example, the digits 11330500
    ''' give 113 + (113.305 - 113) × 100 / 60 = 113.50833.
    ''' </summary>
    Public Function GetLngLat(ByVal lArr() As Byte, ByVal len As Integer, ByVal startIndex As Integer) As Double
        Dim v As Double = GetBCDStr(lArr, len, startIndex)
        v = CLng(v) \ 100000 + (v / 100000 - CLng(v) \ 100000) * 100 / 60
        Return v
    End Function

    ''' <summary>
    ''' Each byte is written as a decimal number with a dot between bytes, so {1,2,0,3,4} becomes
    ''' "1.2.0.3.4". When len is 0, Left is called with -1 and throws, so the result is
    ''' String.Empty.
    ''' </summary>
    Private Function GetStringFromBytesSplitWithDot(ByVal b() As Byte, ByVal index As Integer, ByVal len As Byte) As String
        Try
            Dim i As Integer = 0
            Dim str As String = String.Empty
            While i < len
                str &= b(index + i) & "."
                i += 1
            End While
            str = Left(str, str.Length - 1)
            Return str
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetStringFromBytesSplitWithDot")
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' serialNo matches the serial number passed to SendDianZhao, which lets a caller pair an
    ''' acknowledgement with its request.
    ''' </summary>
    Public Event RecDianZhaoAckResult(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumDianZhaoResult, ByVal data() As Byte, ByVal serialNo As Byte, ByVal tid As String)
    Public Event RecQueryVer(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal model As String, ByVal hardVer As String, ByVal lcdVer As String, ByVal data() As Byte, ByVal tid As String)
    ''' <summary>
    ''' This is raised only for connections with a known terminal ID, which is carried in
    ''' sm.MyTerminalID.
    ''' </summary>
    Public Event RecPosPacket(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal sm As ClassSendMsg, ByVal data() As Byte)
    Public Event RecCancelAlertCutOilResult(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal data() As Byte, ByVal tid As String)
    ''' <summary>
    ''' This covers the settings, listen and restart commands. The result code is passed through as
    ''' it was received.
    ''' </summary>
    Public Event RecNormalCommandResult(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal data() As Byte, ByVal tid As String)


End Class

End Namespace
