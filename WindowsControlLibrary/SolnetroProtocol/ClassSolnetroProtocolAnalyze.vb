' Turns raw frames from vehicle terminals into ClassSendMsg objects and publishes them through
' events such as RecPosition, RecAlert, RecPhoto and NeedSendMemoInfo. BatchTcp passes TCP reads
' to two packet assemblers. Completed packets return through two handlers:
' batchEntirePacket_recEntirePacket parses '$' packets with BatchForV1Standard and passes 'X' and
' 'Y' packets on as RecV58 and RecV59. batchEntirePacketHQ_RecEntirePacket turns "*HQ" text into
' fields for BatchRecStrForTcp, which dispatches on the command field to BatchForV1, BatchForV10,
' BatchForV4Cmd and the I9 message path. The parsers share BatchForBasic, GetLngLat, BatchForAlert
' and BatchSendExtendInfo, and replies go back to the terminal as "*HQ" command text through the
' SendToTerminalByte overloads. Most methods catch their own exceptions, usually logging them, so
' a malformed frame is dropped rather than passed to the caller.
Imports System.Text
Namespace SolnetroProtocol
    Public Class ClassSolnetroProtocolAnalyze
        '通讯协议解析工具类
        '2013-02-27

        Private Enum ExtendErrType
            BatchForV1 = 0
            DoRecX
            DoRecY
            BatchForV4Cmd
            PositionUdpStandard
            BatchForV1Standard
            I4
        End Enum

        ''' <summary>
        ''' The numeric values match the mode field of S48 and S49 replies: BatchForV4Cmd casts that
        ''' field to this enum and prints the member name with System.Enum.GetName, so a value
        ''' outside 0 to 2 gives no name in the memo text.
        ''' </summary>
        Private Enum ModePara
            查询 = 0
            设置 = 1
            取消 = 2
        End Enum

        ''' <summary>
        ''' Raised from batchEntirePacket_recEntirePacket for flags 88 and 89 with the packet split
        ''' into two-character hex fields; BatchForV58 and BatchForV59 accept the same array and
        ''' byte parameters.
        ''' </summary>
        Public Event RecV58(ByVal sender As Object, ByVal myRecArr() As String, ByVal itcp As TITCP, ByVal tmp() As Byte)
        Public Event RecV59(ByVal sender As Object, ByVal myRecArr() As String, ByVal itcp As TITCP, ByVal tmp() As Byte)
        ''' <summary>
        ''' Raised once a terminal ID has passed ModuleFuctions.ISValideTerminalID in the '$' and
        ''' "*HQ" paths, and again from BatchForV58 and BatchForV59 after parsing, with the GPS
        ''' validity found.
        ''' </summary>
        Public Event NeedUpdateTerminalManager(ByVal sender As Object, ByVal tid As String, ByVal itcp As TITCP, ByVal isValide As EnumIsValideGps)
        ''' <summary>
        ''' Raised by BatchForV4Cmd for each recognised reply type, with the memo built by
        ''' ModulePublicFunction.SendMemoInfo passed both as sender and as sm.
        ''' </summary>
        Public Event NeedSendMemoInfo(ByVal sender As Object, ByVal itcp As TITCP, ByVal sm As ClassSendMsg)
        Public Event RecI1CMD(ByVal sender As Object, ByVal itcp As TITCP, ByVal recBytes() As Byte)
        Public Event RecI4CMD(ByVal sender As Object, ByVal itcp As TITCP, ByVal recBytes() As Byte)
        ''' <summary>
        ''' Assembles frames starting with byte 42 that BatchTcp hands over; each completed packet
        ''' arrives in batchEntirePacketHQ_RecEntirePacket, whose sender is cast to TITCP.
        ''' </summary>
        Private WithEvents batchEntirePacketHQ As New WindowsControlLibrary.ClassBatchEntirePacket("*HQ", "#")

        ''' <summary>
        ''' Takes frames starting with bytes 36, 88 and 89 from BatchTcp along with that byte, and
        ''' reports completed packets to batchEntirePacket_recEntirePacket with the same byte as
        ''' flag.
        ''' </summary>
        Private WithEvents batchEntirePacket As New ClassBatchEntirePacket

        ''' <summary>
        ''' Used only for GetEscap on a photo result before it is wrapped as a "tkepho" frame in
        ''' BatchRecPhoto.
        ''' </summary>
        Private WithEvents commDataManager As New ClassMyDataManager
        ''' <summary>
        ''' Receives every photo chunk in BatchRecPhoto and the resend checks triggered by S39
        ''' replies in BatchForV4Cmd.
        ''' </summary>
        Private WithEvents photoManager As New ClassPhotoManager(10000)
        '其他模块定义的事件
        Public Event RecPosition(ByVal sender As Object, ByVal recBytes() As Byte, ByVal sm As ClassSendMsg)
        Public Event RecPhoto(ByVal sender As Object, ByVal photoBytes() As Byte)
        ''' <summary>
        ''' Raised once per alert found, each time after SetAlertType has marked the same message,
        ''' so one frame can raise it several times.
        ''' </summary>
        Public Event RecAlert(ByVal sender As Object, ByVal sm As ClassSendMsg, ByVal alertType As EnumAlertBit)


        ''' <summary>
        ''' Raised for parsed positions through BatchIsValideInfo, with whatever two extra strings
        ''' the caller extracted or empty strings.
        ''' </summary>
        Public Event NeedBatchForLoc(ByVal sender As Object, ByVal sm As ClassSendMsg, ByVal loc As String, ByVal cell As String)
        Public Event RecControlMessage(ByVal sender As Object, ByVal recArr() As String)
        Public Event RecLLJOilMsg(ByVal sender As Object, ByVal sm As ClassSendMsg)

        ''' <summary>
        ''' Expects recarray to hold one two-character hex string per byte, as
        ''' BitConverter.ToString(...).Split("-") produces. The first 32 fields go through
        ''' GetStandardBinarySendMsg; longer arrays also pass through BatchSendExtendInfo for
        ''' mileage, temperature, fuel and height. The result is marked RecIntervalPosition and
        ''' raised as RecPosition; a Nothing result from GetStandardBinarySendMsg ends the call
        ''' without an event.
        ''' </summary>
        Public Sub PositonUdpStandard(ByVal recarray() As String, ByVal recBytes() As Byte)
            '解析标准10002的D2转发的标准Udp数据
            '无登陆信息，无告警信息
            If recarray.Length < 32 Then
                Exit Sub
            End If
            Try
                '创建sendmsg
                Using sm = GetStandardBinarySendMsg(recarray)
                    If sm Is Nothing Then
                        Exit Sub
                    End If
                    Dim psm As ClassSendMsg = sm
                    Dim poil As Single
                    Dim pdistance As Single
                    Dim ptemp As Single
                    Dim palt As UInt16
                    Dim loc As String = String.Empty
                    Dim cell As String = String.Empty
                    ' BatchSendExtendInfo returns early below 46 fields, so with 33 to 45 fields
                    ' the four values raised here stay at zero.
                    If recarray.Length > 32 Then
                        BatchSendExtendInfo(recarray, sm, ExtendErrType.PositionUdpStandard, Nothing, recBytes, palt, poil, pdistance, ptemp, loc, cell)
                    End If
                    '默认主动上传位置信息
                    psm.MyRecInterval = 0
                    psm.MySendInfoSeq = 0
                    psm.Oil = poil
                    psm.Distance = pdistance
                    psm.temp = ptemp
                    psm.altitude = palt
                    ' This path has no connection object, so the remote endpoint is cleared
                    ' instead of copied from a socket.
                    psm.MyRemoteHostIP = ""
                    psm.MyRemotePort = 0
                    psm.MyRecBytesTotal = recBytes.Length

                    ' NeedBatchForLoc handlers run before MyProtocolNo is assigned on the next
                    ' line, so they see the message without that protocol number.
                    BatchIsValideInfo(sm, loc, cell)
                    psm.MyProtocolNo = AckInfo.RecIntervalPosition
                    ' recBytes is passed as the sender; RaiseEvent runs handlers synchronously, so
                    ' sm is disposed by the Using block only after every handler has returned.
                    RaiseEvent RecPosition(recBytes, recBytes, sm)
                    palt = Nothing
                    pdistance = Nothing
                    poil = Nothing : ptemp = Nothing : loc = Nothing : cell = Nothing
                    psm = Nothing
                End Using
            Catch ex As Exception
                ' Rebuilds the fields as one comma-joined string (with a leading comma) so the log
                ' shows the frame that failed.
                Dim recStr As String = String.Empty
                For Each rec In recarray
                    recStr &= "," & rec
                Next
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "PositonUdpStandard" & recStr)
            End Try
        End Sub

        ''' <summary>
        ''' Only forwards to NeedBatchForLoc with sm as sender; loc and cell are the extra strings
        ''' each caller extracted (fields 17 and 18 in BatchForV1, empty in BatchForV4).
        ''' </summary>
        Private Sub BatchIsValideInfo(ByVal sm As ClassSendMsg,
                                      ByVal loc As String, _
                                      ByVal cell As String)
            RaiseEvent NeedBatchForLoc(sm, sm, loc, cell)
        End Sub

        ''' <summary>
        ''' Reads the extension block of a hex-field frame (fields 32 to 41) and returns mileage,
        ''' temperature, fuel and height through the ByRef parameters. It needs at least 46 fields
        ''' and a non-Nothing sendMsg; otherwise the outputs keep the values the caller passed in.
        ''' Conversion errors are logged with the raw bytes and leave outputs assigned up to the
        ''' failing step.
        ''' </summary>
        Private Sub BatchSendExtendInfo(ByVal recArray() As String,
                                                  ByVal sendMsg As ClassSendMsg,
                                                  ByVal ext As ExtendErrType,
                                                  ByVal mitcp As TITCP,
                                                  ByVal recBytes() As Byte,
                                                  ByRef hb As UInt16,
                                                  ByRef oil As Single,
                                                  ByRef distance As Single,
                                                  ByRef temp As Single,
                                                  ByRef loc As String,
                                                  ByRef cell As String)
            Dim smallvalueb As Integer
            Dim smallvalueSingel As Single
            Try
                If recArray.Length < 46 Then
                    Exit Sub
                Else
                    If sendMsg Is Nothing Then
                        Exit Sub
                    End If
                    ' Fields 32 to 36 are joined and read as one decimal number, so bytes 00 01 23
                    ' 45 67 give 1234567, which is then multiplied by 0.51444.
                    distance = Convert.ToUInt64(recArray(32) & recArray(33) & recArray(34) & recArray(35) & recArray(36)) * 0.51444
                    ' Temperature is the byte value itself: field "1E" gives 30.
                    temp = Convert.ToByte(recArray(37), 16)
                    smallvalueb = Convert.ToByte(recArray(39), 16)
                    ' The fraction byte becomes a decimal fraction with as many places as its
                    ' decimal digits: 0x19 is 25, giving 25 / 10^2 = 0.25; 0x05 gives 5 / 10 =
                    ' 0.5; zero gives 0 / 10 = 0.
                    smallvalueSingel = smallvalueb / Math.Pow(10, smallvalueb.ToString.Length)
                    ' Fuel is the integer byte plus that fraction, divided by 100 on the next
                    ' line: field 38 "05" and field 39 "19" give 5.25 / 100 = 0.0525.
                    oil = Convert.ToByte(recArray(38), 16) + smallvalueSingel
                    oil /= 100
                    ' Height is fields 40 and 41 read as one big-endian hex number: "01" and "F4"
                    ' give 500; integer division by 1 leaves it unchanged.
                    hb = Convert.ToInt32(recArray(40) & recArray(41), 16) \ 1
                    smallvalueb = Nothing
                    smallvalueSingel = Nothing
                End If
            Catch ex As Exception
                ' The log call has its own Try so that a failure while building the log text, for
                ' example a Nothing recBytes, cannot escape the method.
                Try
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, ex.StackTrace & "BatchSendExtendInfo" & BitConverter.ToString(recBytes))
                Catch ex2 As Exception
                    My.Application.Log.WriteEntry("BatchSendExtendInfo ShowStackTrace Error")
                End Try
            End Try
        End Sub

        ''' <summary>
        ''' Decodes the first 32 hex fields of a binary position frame: terminal ID 1-5, time 6-8,
        ''' date 9-11, latitude 12-15, longitude 17-21, speed and heading 22-24, status 25-28 and
        ''' voltage 30. It returns Nothing when there are fewer than 32 fields, when the longitude
        ''' digits are not numeric, or when any conversion throws (logged). Decoding status byte 0
        ''' may raise RecAlert before the message is returned.
        ''' </summary>
        Private Function GetStandardBinarySendMsg(ByVal recArray() As String) As ClassSendMsg
            Dim sm As ClassSendMsg
            Dim tmp As Byte
            Dim szj As String
            Dim gsj As String
            Dim bytes1, bytes2, bytes3, bytes4 As Byte
            Dim bytes() As Byte
            Try
                If recArray.Length < 32 Then
                    Return Nothing
                End If
                sm = New ClassSendMsg
                With sm
                    'ID
                    .MyTerminalID = recArray(1) + recArray(2) + recArray(3) + recArray(4) + recArray(5)
                    ' Validity is bit 1 of the low nibble of field 21: for "3A" the nibble A is
                    ' 1010, And 2 gives 2, and the shift gives 1.
                    .IsValideGpsInfo = Convert.ToByte(Convert.ToByte(Microsoft.VisualBasic.Right(recArray(21), 1), 16) And &H2) >> 1
                    ' Date and time bytes are read as decimal digits (packed BCD): byte 0x13 in
                    ' field 11 gives year 2013 and 0x09 in field 10 gives month 9; a byte with a
                    ' hex letter makes Convert.ToInt32 throw, and the whole frame returns Nothing.
                    If .IsValideGpsInfo = EnumIsValideGps.高精度 Then
                        'date
                        .MyRecDate = New Date(Convert.ToInt32(recArray(11)) + 2000, Convert.ToInt32(recArray(10)), Convert.ToInt32(recArray(9)), _
                                              Convert.ToInt32(recArray(6)), Convert.ToInt32(recArray(7)), Convert.ToInt32(recArray(8)))

                        '+8
                        .MyRecDate = DateAdd(DateInterval.Hour, 8, .MyRecDate)
                        .MyRecDate = ModulePublicFunction.GetDate(.MyRecDate)
                    Else
                        ' Without the validity bit the frame's own time is ignored and the server
                        ' clock is used instead.
                        .MyRecDate = Now
                    End If
                    ' Degrees come from field 12 and minutes from field 13 with fields 14 and 15
                    ' as four decimals: "31", "12", "34", "56" give 31 + 12.3456 / 60 = 31.20576.
                    .MyRecLatitude = Convert.ToInt32(recArray(12)) + Convert.ToSingle(recArray(13) + "." + recArray(14) + recArray(15)) / 60
                    ' szj holds eight digits: three of degrees, two of minutes and three fraction
                    ' digits; the fourth fraction digit is the first character of field 21, whose
                    ' second character carries the validity bit read above.
                    szj = recArray(17) & recArray(18) & recArray(19) & recArray(20)
                    ' A hex letter in these four bytes rejects the frame here, before the Convert
                    ' calls below would throw.
                    If Not Microsoft.VisualBasic.IsNumeric(szj) Then

                        Return Nothing
                    End If
                    ' For fields "12", "13", "45", "67" and field 21 "8A": degrees 121, minutes
                    ' "34" & "." & "567" & "8" = 34.5678, so longitude is 121 + 34.5678 / 60 =
                    ' 121.57613.
                    .MyRecLongtitude = Convert.ToInt32(Microsoft.VisualBasic.Mid(szj, 1, 3)) + Convert.ToSingle(Microsoft.VisualBasic.Mid(szj, 4, 2) & "." & Microsoft.VisualBasic.Mid(szj, 6, szj.Length - 5) & Microsoft.VisualBasic.Left(recArray(21), 1)) / 60
                    szj = Nothing
                    gsj = recArray(22) & recArray(23) & recArray(24)
                    ' The first three digits are multiplied by 1.852 and rounded by
                    ' Convert.ToInt16, then reduced modulo 256: "012345" gives 12 * 1.852 =
                    ' 22.224, so 22.
                    .MyRecSpeed = Convert.ToInt16(Microsoft.VisualBasic.Left(gsj, 3) * 1.852) Mod 256
                    ' The last three digits are the heading: "012345" gives 345.
                    .MyRecAngel = Convert.ToInt16(Microsoft.VisualBasic.Right(gsj, 3))
                    gsj = Nothing
                    ' Fields 25 to 28 are the four status bytes; only bytes 0 and 2 are examined
                    ' in this method.
                    bytes1 = Convert.ToByte(recArray(25), 16)
                    bytes2 = Convert.ToByte(recArray(26), 16)
                    bytes3 = Convert.ToByte(recArray(27), 16)
                    bytes4 = Convert.ToByte(recArray(28), 16)
                    bytes = New Byte() {bytes1, _
                                        bytes2, _
                                        bytes3, _
                                        bytes4}
                    '3.
                    tmp = bytes(2)
                    ' Bit 2 of status byte 2 is the ignition bit: 0 gives 熄火 and 1 gives 点火.
                    If ((tmp >> 2) And &H1) = 0 Then
                        .IsPowerOn = EnumIsPowerOn.熄火
                    Else
                        .IsPowerOn = EnumIsPowerOn.点火
                    End If
                    '4.
                    tmp = bytes(0)
                    ' Bits 5 and 6 combine as follows: bit 5 = 0 and bit 6 = 1 leaves 正转; bit 5 =
                    ' 1 and bit 6 = 0 leaves 反转 with a 卸料报警; both 1 give 停转; both 0 end as 否, but
                    ' only after bit 6 = 0 has already raised the 卸料报警.
                    If ((tmp >> 5) And &H1) = 0 Then
                        .IsLoadOn = EnumLoadOnState.正转
                    End If
                    If ((tmp >> 6) And &H1) = 0 Then
                        .IsLoadOn = EnumLoadOnState.反转
                        SetAlertType(sm, EnumAlertBit.卸料报警)
                        RaiseEvent RecAlert(sm, sm, EnumAlertBit.卸料报警)
                    End If
                    If ((tmp >> 5) And &H1) = 1 And ((tmp >> 6) And &H1) = 1 Then
                        .IsLoadOn = EnumLoadOnState.停转
                    End If
                    If ((tmp >> 5) And &H1) = 0 And ((tmp >> 6) And &H1) = 0 Then
                        .IsLoadOn = EnumLoadOnState.否
                    End If
                    '5.电压
                    tmp = Convert.ToByte(recArray(30), 16)
                    ' Voltage is stored as 128 plus hundredths: 0x8C = 140 gives (140 - 128) / 100
                    ' = 0.12; a byte of 128 or less gives 0.
                    If tmp > 128 Then
                        .voltage = (tmp - 128) / 100
                    Else
                        .voltage = 0
                    End If
                    bytes1 = Nothing : bytes2 = Nothing : bytes3 = Nothing : bytes4 = Nothing

                    bytes = Nothing
                    tmp = Nothing
                End With
                Return sm
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetStandardBinarySendMsg")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads a photo packet at fixed byte offsets: SIM 1-5, hour, minute and second 6-8, then
        ''' 9, 10 and 11 (used as day, month and year), latitude 12-15, a value in the high nibble
        ''' of 16, longitude 17-21 with the validity bit in 21, direction 22-23, camera number 30,
        ''' image number 31, and image data from byte 32 to the end. The chunk goes to
        ''' photoManager.Add, and only a non-Nothing result is escaped, wrapped as a "tkepho" frame
        ''' and raised as RecPhoto. A short packet or bad digit is logged and dropped.
        ''' </summary>
        Public Sub BatchRecPhoto(ByVal myRecBytes() As Byte)
            Dim t, cameraNo, imgNo As Byte
            Dim gpstj As EnumIsValideGps
            Dim graph1, graph2, graph3, graph4 As Single

            Dim myi As Integer
            Dim hour, min, sen, state, direction As Byte
            Dim year As Short
            Dim photoBytes As Byte()
            Dim photoSim As String
            Dim dirByteTmp As Byte
            Dim photoDate As Date
            Dim photoDirection As Short
            Try
                myi = 1
                ' Each SIM byte is printed as two hex digits, so five bytes give a ten-character
                ' string such as "0125111405".
                photoSim = ModulePublicFunction.ConvertToTwo(Hex(myRecBytes(myi)))
                myi += 1
                photoSim &= ModulePublicFunction.ConvertToTwo(Hex(myRecBytes(myi)))
                myi += 1
                photoSim &= ModulePublicFunction.ConvertToTwo(Hex(myRecBytes(myi)))
                myi += 1
                photoSim &= ModulePublicFunction.ConvertToTwo(Hex(myRecBytes(myi)))
                myi += 1
                photoSim &= ModulePublicFunction.ConvertToTwo(Hex(myRecBytes(myi)))
                myi += 1
                ' Assigning Hex text to a Byte reads it as a decimal number, which decodes BCD:
                ' 0x23 becomes "23" and then 23; a byte such as 0x2A makes the conversion throw,
                ' and the catch drops the packet.
                hour = Hex(myRecBytes(myi))
                myi += 1
                min = Hex(myRecBytes(myi))
                myi += 1
                sen = Hex(myRecBytes(myi))
                myi += 1

                '日期
                direction = Hex(myRecBytes(myi))
                myi += 1
                state = Hex(myRecBytes(myi))
                myi += 1
                ' Byte 0x13 gives "13", so the year is 13 + 2000 = 2013.
                year = Hex(myRecBytes(myi)) + 2000
                myi += 1
                '纬度
                graph1 = Hex(myRecBytes(myi))
                myi += 1
                graph1 += Hex(myRecBytes(myi)) / 60
                myi += 1
                ' Bytes 14 and 15 give four more minute digits: 0x34 and 0x56 give 34 * 100 + 56 =
                ' 3456.
                graph3 = Hex(myRecBytes(myi))
                myi += 1
                graph3 = graph3 * 100 + Hex(myRecBytes(myi))
                ' The fraction always has four digits, so the divisor is 60 × 10^4: 1234 and
                ' 0123 both divide by 600000.
                graph1 += graph3 / (60 * Math.Pow(10, 4))
                myi += 1
                t = myRecBytes(myi)
                ' Only the high nibble of byte 16 is kept in t, which photoManager.Add receives
                ' right after the SIM.
                t = t >> 4

                myi += 1
                '经度整数部分
                graph2 = Hex(myRecBytes(myi))
                '经度为3位整数部分
                myi += 1
                ' The three degree digits span byte 17 and the high nibble of byte 18: 0x12 and
                ' 0x13 give 12 * 10 + 1 = 121.
                graph2 = graph2 * 10 + Hex(myRecBytes(myi) >> 4)

                '经度分秒
                graph3 = Hex(myRecBytes(myi) And &HF)
                myi += 1
                ' Whole minutes are the low nibble of byte 18 and the high nibble of byte 19: 0x13
                ' and 0x45 give 3 * 10 + 4 = 34.
                graph3 = graph3 * 10 + Hex(myRecBytes(myi) >> 4)
                graph4 = Hex(myRecBytes(myi) And &HF)
                myi += 1
                ' Four fraction digits come from the low nibble of byte 19, byte 20 and the high
                ' nibble of byte 21: 5, 0x67 and 0x8A give 5 * 100 + 67 = 567, then 567 * 10 + 8 =
                ' 5678.
                graph4 = graph4 * 100 + Hex(myRecBytes(myi))
                myi += 1
                graph4 = graph4 * 10 + Hex(myRecBytes(myi) >> 4)
                ' With the values above, longitude is 121 + 34 / 60 + 5678 / 600000 = 121.57613.
                graph2 += (graph3 / 60) + (graph4 / (60 * Math.Pow(10, 4)))

                dirByteTmp = myRecBytes(myi)
                ' Validity is bit 1 of byte 21, the byte whose high nibble ended the longitude.
                gpstj = (dirByteTmp >> 1) And &H1
                myi += 1
                photoDirection = Hex(myRecBytes(myi))
                myi += 1
                ' Direction spans byte 22 and the high nibble of byte 23: 0x34 and 0x5? give 34 *
                ' 10 + 5 = 345.
                photoDirection = (photoDirection * 10) + (Hex(myRecBytes(myi) >> 4))

                ' Bytes 24 to 29 are stepped over, which puts the camera number at byte 30 and the
                ' image number at 31.
                myi += 1
                myi += 1
                myi += 5
                cameraNo = myRecBytes(myi)
                myi += 1
                imgNo = myRecBytes(myi)

                '照片实体
                myi += 1
                ' The chunk gets Length - 32 elements, so a packet of exactly 32 bytes yields an
                ' empty chunk.
                ReDim photoBytes(myRecBytes.Length - myi - 1)
                Array.Copy(myRecBytes, myi, photoBytes, 0, photoBytes.Length)

                '拍照时间
                photoDate = Nothing
                ' Only a frame with the validity bit set uses its own time, shifted by 8 hours and
                ' passed through GetDate; otherwise the server clock is used.
                If gpstj = EnumIsValideGps.高精度 Then
                    photoDate = New Date(year, state, direction, hour, min, sen)
                    photoDate = DateAdd(DateInterval.Hour, 8, photoDate)
                    photoDate = ModulePublicFunction.GetDate(photoDate)
                Else
                    photoDate = Now
                End If
                ' photoBytes is replaced by Add's result; when Add returns Nothing, nothing is
                ' raised for this chunk.
                photoBytes = photoManager.Add(photoSim, t, cameraNo, imgNo, photoBytes, EmptyFlag.FF, photoDate, graph2, graph1, photoDirection)
                If photoBytes IsNot Nothing Then
                    ' Escaping happens before GetBinarySendBytes wraps the data under the "tkepho"
                    ' tag, so the wrapper itself is not escaped.
                    photoBytes = commDataManager.GetEscap(photoBytes)
                    photoBytes = ModuleFuctions.GetBinarySendBytes("tkepho", photoBytes)
                    RaiseEvent RecPhoto(photoBytes, photoBytes)

                    photoBytes = Nothing
                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "batchPhoto")
            End Try
        End Sub

        ''' <summary>
        ''' Dispatches one TCP read by its first byte: 36 '$', 88 'X' and 89 'Y' go to the binary
        ''' reassembler, 38 '&amp;' is a mileage and fuel frame, 42 '*' goes to the "*HQ"
        ''' reassembler, and anything else is split as comma text and raised as RecControlMessage.
        ''' Empty input is ignored. The one-byte reply 170 (0xAA) is sent only after 36, 38 and 42
        ''' are handled; an exception skips it and is logged.
        ''' </summary>
        Public Sub BatchTcp(ByVal itcp As TITCP, ByVal myRecBytes() As Byte)
            Dim iResponse() As Byte
            Dim controlByte As Byte
            Try
                ' A zero-length read returns before byte 0 is indexed; a Nothing array throws on
                ' Length and is logged by the catch.
                If myRecBytes.Length = 0 Then
                    Exit Sub
                End If
                controlByte = myRecBytes(0)
                ReDim iResponse(0)
                iResponse(0) = 170
                Select Case controlByte
                    Case Is = 36
                        ' The first byte is passed as the flag on which
                        ' batchEntirePacket_recEntirePacket later selects its branch.
                        batchEntirePacket.BatchEntirePacket(myRecBytes, 36, itcp)
                        itcp.Send(iResponse)
                    ' An '&' frame needs at least 60 bytes: 0-31 are the standard position block,
                    ' 32-36 mileage, 37 temperature, 38-43 date and time, then four 4-byte values
                    ' at 44, 48, 52 and 56. A shorter frame, or a Nothing result from
                    ' GetStandardBinarySendMsg, throws and reaches the outer catch, which skips
                    ' the reply.
                    Case Is = 38
                        '设置协议里程数据
                        Dim buffer() As Byte
                        Dim arrayposition As Integer
                        Dim mile As Double
                        Dim recStrArr() As String
                        Dim index As Integer
                        Dim hour, min, sen, mouth, daot As Byte
                        Dim year As Integer
                        Dim currDate As Date
                        Dim ther, ther1, ther2, ther3 As Double
                        Dim disStr As String
                        ' buffer starts at 32 bytes only so that arrayposition moves past the
                        ' position block to byte 32; these copied bytes are overwritten before
                        ' they are read.
                        ReDim buffer(31)
                        arrayposition = 0
                        System.Array.Copy(myRecBytes, 0, buffer, 0, buffer.Length)
                        arrayposition += buffer.Length
                        ' The whole frame is hex-split so that its first 32 fields line up with
                        ' the fixed indexes GetStandardBinarySendMsg reads.
                        recStrArr = BitConverter.ToString(myRecBytes).Split("-")
                        Using sm = GetStandardBinarySendMsg(recStrArr)
                            ' ReDim Preserve shrinks the buffer to the 5-byte mileage width before
                            ' it is refilled.
                            ReDim Preserve buffer(4)

                            System.Array.Copy(myRecBytes, arrayposition, buffer, 0, buffer.Length)
                            disStr = BitConverter.ToString(buffer)
                            ' Mileage is the hex text read as decimal digits: 00 01 23 45 67 gives
                            ' "0001234567" and 1234567, stored without the 0.51444 factor that
                            ' BatchSendExtendInfo applies.
                            mile = disStr.Replace("-", "")
                            arrayposition += buffer.Length

                            ' The temperature byte is stored as its raw value.
                            sm.temp = myRecBytes(arrayposition)
                            arrayposition += 1
                            ReDim Preserve buffer(5)
                            Array.Copy(myRecBytes, arrayposition, buffer, 0, buffer.Length)
                            Dim dateStr As String = BitConverter.ToString(buffer)
                            ' Each date byte is read as two decimal digits: 13 04 17 08 30 00
                            ' gives 2013-04-17 08:30:00. A byte with a hex letter throws while
                            ' being assigned, which is outside the inner Try below, so it drops
                            ' the whole frame.
                            Dim dateCoustmeStr() As String = dateStr.Split("-")
                            index = 0
                            year = dateCoustmeStr(index) + 2000
                            index += 1
                            mouth = dateCoustmeStr(index)
                            index += 1
                            daot = dateCoustmeStr(index)
                            index += 1
                            hour = dateCoustmeStr(index)
                            index += 1
                            min = dateCoustmeStr(index)
                            index += 1
                            sen = dateCoustmeStr(index)
                            index += 1
                            ' Only impossible combinations such as month 13 or day 31 in April are
                            ' caught here, and those fall back to the server clock.
                            Try
                                currDate = New Date(year, mouth, daot, hour, min, sen)
                            Catch ex As Exception
                                currDate = Now
                            End Try

                            arrayposition += buffer.Length
                            ' Four 4-byte BCD values follow; 00 00 12 34 gives 1234 through
                            ' GetPoil.
                            ReDim Preserve buffer(3)
                            Array.Copy(myRecBytes, arrayposition, buffer, 0, buffer.Length)
                            ther = GetPoil(buffer)
                            arrayposition += buffer.Length
                            Array.Copy(myRecBytes, arrayposition, buffer, 0, buffer.Length)
                            ther1 = GetPoil(buffer)
                            arrayposition += buffer.Length
                            Array.Copy(myRecBytes, arrayposition, buffer, 0, buffer.Length)
                            ther2 = GetPoil(buffer)
                            arrayposition += buffer.Length
                            Array.Copy(myRecBytes, arrayposition, buffer, 0, buffer.Length)
                            ther3 = GetPoil(buffer)
                            arrayposition += buffer.Length
                            ' The four values go, in frame order, into MySendInfoSeq, Oil,
                            ' MyRecBytesTotal and voltage; MyProtocolNo set to ackLiuLiangJi tells
                            ' receivers how to read these fields.
                            With sm
                                .MyProtocolNo = AckInfo.ackLiuLiangJi
                                .Distance = mile
                                .MyRecDate = currDate
                                .MySendInfoSeq = ther
                                .Oil = ther1
                                .MyRecBytesTotal = ther2
                                .voltage = ther3
                            End With
                            RaiseEvent RecLLJOilMsg(sm, sm)
                        End Using
                        ' The reply goes out only after the RecLLJOilMsg handlers have returned
                        ' and sm has been disposed.
                        itcp.Send(iResponse)
                        buffer = Nothing
                    Case Is = 42
                        Try
                            ' An exception from the assembler is logged here, so the outer catch
                            ' is not reached, and the reply on the next line is skipped.
                            batchEntirePacketHQ.BatchEntirePacket(myRecBytes, itcp)
                            itcp.Send(iResponse)
                        Catch ex As Exception
                            My.Application.Log.WriteException(ex, TraceEventType.Critical, ex.Message & "DorecInvoke2")
                        End Try
                    Case Is = 80 '恢复出厂设置
                        Try

                        Catch ex As Exception
                            My.Application.Log.WriteException(ex, TraceEventType.Critical, ex.Message & "DorecInvoke3")
                        End Try
                    Case Is = 88
                        ' Flags 88 and 89 select the RecV58 and RecV59 branches once the packet is
                        ' complete.
                        batchEntirePacket.BatchEntirePacket(myRecBytes, 88, itcp)
                    Case Is = 89
                        batchEntirePacket.BatchEntirePacket(myRecBytes, 89, itcp)
                    Case Else
                        Dim myrecarray() As String = Encoding.Default.GetString(myRecBytes).Split(",")
                        RaiseEvent RecControlMessage(itcp, myrecarray)
                        myrecarray = Nothing
                End Select

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchTcp")
            End Try
        End Sub

        ''' <summary>
        ''' Reads the bytes' hex text as a decimal number (packed BCD): {00, 00, 12, 34} gives
        ''' "00001234" and 1234. A byte with a hex letter makes the implicit String-to-Double
        ''' conversion throw.
        ''' </summary>
        Private Function GetPoil(ByVal tmp() As Byte) As Double
            Return System.BitConverter.ToString(tmp).Replace("-", "")
        End Function

        ''' <summary>
        ''' Receives complete packets from batchEntirePacket, with flag equal to the first byte
        ''' BatchTcp passed. Flag 36 is parsed here by BatchForV1Standard and raised as RecPosition.
        ''' Flags 89 and 88 are only hex-split and raised as RecV59 and RecV58 for a handler to
        ''' parse. One ClassSendMsg is created per packet and disposed when the Using block ends.
        ''' </summary>
        Private Sub batchEntirePacket_recEntirePacket(ByVal sender As Object, ByVal entirePacket() As Byte, ByVal flag As Byte, ByVal itcp As TITCP) Handles batchEntirePacket.recEntirePacket
            Dim isValide As EnumIsValideGps
            Dim recPacketStr As String
            Dim recArr() As String
            Dim recV59Arr() As String
            Try
                Using sm As New ClassSendMsg
                    recPacketStr = String.Empty
                    Select Case flag
                        Case 36
                            Try
                                '08.09.09
                                '   命令代码	 指令类型	       80个字节数据格式：
                                '双字节	     十六进制	     # @ T L,D0,D1,D2,.......
                                '24 24H	    U、V、W、Y	  随机流水号+Version1
                                '附
                                '1.	 Version1的固定长度：13或者75 个字节
                                ' 2.	 包数据内容： 前5个字节为：800M编号：见序列号（时间+累加数）
                                '2013.04.17 接收数据格式改为： 8.1.7    定位数据   T->I1
                                '分区地址（1B）+   LONG（中经度）(4B)+    LAT（纬度）(4B)+    速度(1B)+    高度(2B)

                                recArr = BitConverter.ToString(entirePacket).Split("-")
                                ' The terminal ID is packet bytes 1 to 5 as ten hex characters.
                                recPacketStr = recArr(1) & recArr(2) & recArr(3) & recArr(4) & recArr(5)
                                ' A packet whose ID fails ISValideTerminalID is dropped before any
                                ' event is raised.
                                If Not ModuleFuctions.ISValideTerminalID(recPacketStr, 10, True) Then
                                    Exit Sub
                                End If
                                RaiseEvent NeedUpdateTerminalManager(entirePacket, recPacketStr, itcp, isValide)
                                Dim psm As ClassSendMsg = sm
                                ' psm is passed ByRef, so BatchForV1Standard can set it to Nothing
                                ' for a rejected or failed frame, while sm itself is still
                                ' disposed by the Using block.
                                BatchForV1Standard(recArr, recPacketStr, itcp, entirePacket, psm, isValide)
                                If psm Is Nothing Then
                                Else
                                    RaiseEvent RecPosition(itcp, entirePacket, psm)
                                End If
                                recArr = Nothing

                            Catch ex As Exception
                                My.Application.Log.WriteException(ex, TraceEventType.Critical, ex.Message & "DorecInvoke1" & BitConverter.ToString(entirePacket))
                            End Try
                        Case 89
                            Dim tmp() As Byte
                            ' Only the first 30 bytes are passed on. A packet shorter than 30
                            ' bytes makes Array.Copy throw outside the inner Try, and the outer
                            ' catch ends the call without logging.
                            ReDim tmp(29)
                            Array.Copy(entirePacket, 0, tmp, 0, tmp.Length)
                            Try
                                recPacketStr = BitConverter.ToString(tmp)
                                recV59Arr = recPacketStr.Split("-")
                                If recV59Arr.Length < 3 Then
                                    Exit Sub
                                End If
                                ' The hex fields are raised both as sender and as myRecArr,
                                ' together with the 30 copied bytes.
                                RaiseEvent RecV59(recV59Arr, recV59Arr, itcp, tmp)
                                recV59Arr = Nothing
                                recPacketStr = Nothing
                            Catch ex As Exception

                                My.Application.Log.WriteException(ex, TraceEventType.Critical, ex.Message & "DorecInvoke5" & BitConverter.ToString(entirePacket))
                            End Try
                            tmp = Nothing
                        Case 88
                            Try
                                recPacketStr = BitConverter.ToString(entirePacket)
                                Dim recArrV58 As String() = recPacketStr.Split("-")
                                ' The full packet is raised both as sender and as tmp, so nothing
                                ' is truncated on this branch.
                                RaiseEvent RecV58(entirePacket, recArrV58, itcp, entirePacket)
                                recArrV58 = Nothing
                            Catch ex As Exception
                            End Try
                    End Select

                    recPacketStr = Nothing
                End Using
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Fills sendmsg1 from the hex fields of a binary position frame. With the validity bit
        ''' set, time and date are read from fields 6-11; without it those fields are skipped and
        ''' the server clock is used, so both branches leave i at 12. Latitude, longitude, speed,
        ''' heading and status follow at fixed offsets, and status goes to BatchForAlert.
        ''' Non-numeric longitude or any exception sets sendmsg1 to Nothing, which callers test
        ''' before raising RecPosition. Empty inputs return with sendmsg1 unchanged.
        ''' </summary>
        Private Sub BatchForV1Standard(ByVal myrecArray() As String, ByVal tId As String, _
                                       ByVal ti As TITCP, _
                                       ByVal myrecBytes() As Byte, _
                                       ByRef sendmsg1 As ClassSendMsg, _
                                       ByRef isvalide As EnumIsValideGps)
            Dim recstr As String
            Dim palt As UInt16
            Dim pdistance As Single
            Dim prevspeed As Single
            Dim priti As Integer
            '解析1002端口的定位数据
            Try
                If myrecBytes.Length = 0 Then
                    Exit Sub
                End If
                If myrecArray.Length = 0 Then
                    Exit Sub
                End If
                With (sendmsg1)
                    Dim rectiid As String
                    .MyTerminalID = tId
                    Dim i As Integer = 6
                    Dim tmp As Byte

                    Dim poil As Single
                    Dim ptemp As Single

                    ' Validity is taken from raw byte 21, the same byte that appears as field 21
                    ' of myrecArray.
                    tmp = myrecBytes(21)
                    '第一字节
                    If ((tmp >> 1) And &H1) = 0 Then
                        .IsValideGpsInfo = EnumIsValideGps.无效
                        ' The six time and date fields are skipped so that the latitude is always
                        ' at field 12.
                        i += 6
                        .MyRecDate = Now
                    Else
                        .IsValideGpsInfo = EnumIsValideGps.高精度
                        recstr = myrecArray(i) & myrecArray(i + 1) & myrecArray(i + 2)
                        i += 3
                        rectiid = myrecArray(i) & myrecArray(i + 1) & myrecArray(i + 2)
                        Try
                            ' rectiid is ddmmyy from fields 9-11 and recstr is hhmmss from fields
                            ' 6-8: "170413" and "083000" give 2013-04-17 08:30:00 before the
                            ' 8-hour shift; an invalid date falls back to the server clock.
                            .MyRecDate = New Date(Microsoft.VisualBasic.Mid(rectiid, 5, 2) + 2000, Microsoft.VisualBasic.Mid(rectiid, 3, 2), Microsoft.VisualBasic.Mid(rectiid, 1, 2), Microsoft.VisualBasic.Mid(recstr, 1, 2), Microsoft.VisualBasic.Mid(recstr, 3, 2), Microsoft.VisualBasic.Mid(recstr, 5, 2))
                            '+8
                            .MyRecDate = DateAdd(DateInterval.Hour, 8, .MyRecDate)
                            .MyRecDate = ModulePublicFunction.GetDate(.MyRecDate)
                        Catch ex As Exception
                            .MyRecDate = Now
                        End Try
                        rectiid = Nothing
                        recstr = Nothing
                        i += 3
                    End If
                    tmp = Nothing
                    '纬度
                    .MyRecLatitude = Microsoft.VisualBasic.Left(myrecArray(i) + myrecArray(i + 1) + myrecArray(i + 2) + myrecArray(i + 3), 2) + (myrecArray(i + 1) + "." + myrecArray(i + 2) + myrecArray(i + 3)) / 60
                    ' The latitude above takes two degree digits from field 12 and minutes from
                    ' field 13 "." fields 14 and 15: "31", "12", "34", "56" give 31 + 12.3456 / 60
                    ' = 31.20576. i then steps past field 16 to the longitude at 17.
                    i += 5
                    ' myrecarray degree
                    recstr = myrecArray(i) & myrecArray(i + 1) & myrecArray(i + 2) & myrecArray(i + 3) & myrecArray(i + 4)
                    ' Five fields give ten characters, and only the first nine are used: "12",
                    ' "13", "45", "67", "8A" give "121345678", dropping the character that carries
                    ' the validity bit.
                    recstr = Microsoft.VisualBasic.Left(recstr, 9)
                    ' A hex letter in those nine characters rejects the frame and returns Nothing
                    ' to the caller.
                    If Not Microsoft.VisualBasic.IsNumeric(recstr) Then
                        sendmsg1 = Nothing
                        Exit Sub
                    End If
                    priti = CInt(Microsoft.VisualBasic.Left(recstr, 3))
                    ' Three degree digits, then minutes as two digits "." the last four:
                    ' "121345678" gives 121 + 34.5678 / 60 = 121.57613.
                    prevspeed = CSng(Microsoft.VisualBasic.Mid(recstr, 4, 2) + "." + Microsoft.VisualBasic.Right(recstr, 4))
                    .MyRecLongtitude = priti + prevspeed / 60
                    recstr = Nothing
                    priti = Nothing
                    prevspeed = Nothing
                    i += 5
                    Dim myspeed As String = myrecArray(i) + myrecArray(i + 1) + myrecArray(i + 2)
                    Dim bspeed As Single = 0
                    Try
                        ' Speed text that cannot be converted falls back to 0 instead of rejecting
                        ' the frame.
                        bspeed = Microsoft.VisualBasic.Left(myspeed, 3)
                    Catch ex As Exception
                        bspeed = 0
                    End Try

                    ' Convert.ToByte rounds the product and throws above 255, which reaches the
                    ' catch and sets sendmsg1 to Nothing: "012" gives 22.224, so 22.
                    .MyRecSpeed = Convert.ToByte(bspeed * 1.852)
                    .MyRecAngel = Convert.ToInt16(Microsoft.VisualBasic.Right(myspeed, 3))
                    myspeed = Nothing : bspeed = Nothing
                    i += 3
                    ' Status is fields 25 to 28 as eight hex characters. IsLoadOn and IsPowerOn
                    ' are properties passed ByRef, so VB copies the values BatchForAlert assigns
                    ' back into them after the call.
                    BatchForAlert(myrecArray(i) + myrecArray(i + 1) + myrecArray(i + 2) + myrecArray(i + 3), sendmsg1, tId, ti, .IsLoadOn, .IsPowerOn)
                    i += 3
                    isvalide = .IsValideGpsInfo
                    Dim recSig As String = String.Empty
                    Dim recCell As String = String.Empty
                    If myrecArray.Length > 32 Then
                        BatchSendExtendInfo(myrecArray, sendmsg1, ExtendErrType.BatchForV1Standard, ti, myrecBytes, palt, poil, pdistance, ptemp, recSig, recCell)
                    End If
                    '默认主动上传位置信息
                    .MyRecInterval = 0
                    .MySendInfoSeq = 0
                    .Oil = poil
                    .Distance = pdistance
                    .temp = ptemp
                    .altitude = palt
                    ' ti must not be Nothing on this path: reading RemoteIp would throw, and the
                    ' catch would set sendmsg1 to Nothing.
                    .MyRemoteHostIP = ti.RemoteIp
                    .MyRemotePort = ti.RemotePort
                    ' MySendInfoSeq ends up holding the remote port, which replaces the 0 set two
                    ' lines above.
                    .MySendInfoSeq = ti.RemotePort
                    .MyRecBytesTotal = 0
                    BatchIsValideInfo(sendmsg1, recSig, recCell)
                    '数据解析完毕
                    '推送到clientpush
                    .MyProtocolNo = AckInfo.RecIntervalPosition

                    palt = Nothing : pdistance = Nothing : poil = Nothing : ptemp = Nothing : recSig = Nothing : recCell = Nothing
                End With
            Catch ex As Exception

                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchForV1Standard" & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message))
                sendmsg1 = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Decodes four status bytes given as eight hex characters. Status bits are active-low:
        ''' each cleared bit marks sendMsg with SetAlertType and raises RecAlert, and some also send
        ''' a command to the terminal through ti. "FFFFFFFF" sets 点火 and 停转 and raises nothing.
        ''' "00000000" raises every alert below except Gps开路. IsPowerOn and IsLoadOn are also
        ''' returned through the ByRef parameters.
        ''' </summary>
        Private Sub BatchForAlert(ByVal alertStr As String, ByVal sendMsg As ClassSendMsg, ByVal tid As String, ByVal ti As TITCP, _
                                  ByRef isLoadOn As EnumLoadOnState, ByRef isPowerOn As EnumIsPowerOn)
            '变量定义区
            Dim thrb1, thrb2, thrb3, thrb4 As Byte
            Dim alertb() As Byte
            Dim alert As Byte
            Try
                '变量赋值区
                thrb1 = Convert.ToByte(Microsoft.VisualBasic.Mid(alertStr, 1, 2), 16)
                thrb2 = Convert.ToByte(Microsoft.VisualBasic.Mid(alertStr, 3, 2), 16)
                thrb3 = Convert.ToByte(Microsoft.VisualBasic.Mid(alertStr, 5, 2), 16)
                thrb4 = Convert.ToByte(Microsoft.VisualBasic.Mid(alertStr, 7, 2), 16)
                alertb = New Byte() {thrb1, thrb2, thrb3, thrb4}
                With sendMsg
                    '************************************************************************************
                    alert = alertb(2)  '第三字节
                    '3.熄电报警
                    If ((alert >> 2) And &H1) = 0 Then
                        .IsPowerOn = EnumIsPowerOn.熄火

                    Else
                        .IsPowerOn = EnumIsPowerOn.点火
                    End If
                    isPowerOn = .IsPowerOn
                    '4.长时间停机报警
                    If ((alert >> 3) And &H1) = 0 Then
                        ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.怠速报警)
                        RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.怠速报警)
                        TerminalSendMsg(tid, "速度过慢！如停驶，请熄火！", ti, Now.ToString("hhmmss"))
                    End If
                    If ((alert >> 4) And &H1) = 0 Then
                        ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.停车超时报警)
                        RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.停车超时报警)

                        TerminalSendMsg(tid, "停车超时！", ti, Now.ToString("hhmmss"))
                    End If
                    '************************************************************************************
                    alert = alertb(0) '第一字节
                    '5.温度报警
                    If (alert And &H1) = 0 Then
                        ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.温度报警)
                        RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.温度报警)
                    End If

                    '5.紧急报警信息
                    If ((alert >> 1) And &H1) = 0 Then
                        ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.紧急报警信息)
                        RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.紧急报警信息)
                    End If
                    '6
                    If ((alert >> 3) And &H1) = 0 Then
                        ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.油电断报警)
                        RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.油电断报警)
                    End If
                    '7.震动和卸料报警
                    '正卸
                    If ((alert >> 5) And &H1) = 0 Then
                        .IsLoadOn = EnumLoadOnState.正转
                    End If
                    '反卸
                    If ((alert >> 6) And &H1) = 0 Then
                        .IsLoadOn = EnumLoadOnState.反转
                        ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.卸料报警)
                        RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.卸料报警)
                    End If
                    '停止
                    If ((alert >> 5) And &H1) = 1 And ((alert >> 6) And &H1) = 1 Then
                        .IsLoadOn = EnumLoadOnState.停转
                    End If
                    '停止
                    If ((alert >> 5) And &H1) = 0 And ((alert >> 6) And &H1) = 0 Then
                        .IsLoadOn = EnumLoadOnState.否
                    End If
                    isLoadOn = .IsLoadOn
                    '************************************************************************************
                    alert = alertb(1) '第二字节
                    '1.
                    If ((alert >> 1) And &H1) = 0 Then
                        ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.偷油报警)
                        RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.偷油报警)
                    End If
                    '4
                    If ((alert >> 4) And &H1) = 0 Then
                        ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.断电报警)
                        RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.断电报警)
                    End If
                    '5,6
                    Dim inGps, exGps As Byte
                    ' Bits 5 and 6 of byte 1 together: 0/0 and 1/0 raise Gps短路, 0/1 raises Gps开路,
                    ' and 1/1 raises nothing.
                    inGps = (alert >> 5) And &H1
                    exGps = (alert >> 6) And &H1
                    Select Case inGps
                        Case 0
                            If exGps = 0 Then
                                ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.Gps短路)
                                RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.Gps短路)
                            Else
                                ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.Gps开路)
                                RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.Gps开路)

                            End If
                        Case 1
                            If exGps = 0 Then
                                ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.Gps短路)
                                RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.Gps短路)

                            End If
                    End Select
                    '************************************************************************************
                    alert = alertb(3) '第四字节
                    '1.非法开门报警
                    If (alert And &H1) = 0 Then
                        ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.非法开门)
                        RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.非法开门)
                    End If
                    '2.紧急报警取消
                    If ((alert >> 1) And &H1) = 0 Then
                        ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.紧急报警信息)
                        RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.紧急报警信息)
                        CancelAlert(tid, ti)
                    End If
                    '5超速
                    If ((alert >> 2) And &H1) = 0 Then
                        ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.超速报警)
                        RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.超速报警)
                        CancelAlert(tid, ti)
                        ' An overspeed additionally sends the S16 preset voice prompt selected by
                        ' EnumDefaultTtsContent.您的行驶速度过快.
                        SetDefaultTts(tid, EnumDefaultTtsContent.您的行驶速度过快, ti)
                    End If

                    '6
                    If ((alert >> 3) And &H1) = 0 Then
                        ModuleFuctions.SetAlertType(sendMsg, EnumAlertBit.非法启动报警)
                        RaiseEvent RecAlert(ti, sendMsg, EnumAlertBit.非法启动报警)
                    End If

                    '8
                    If ((alert >> 4) And &H1) = 0 Then

                    End If

                    If ((alert >> 7) And &H1) = 0 Then

                    End If
                End With
                '清除内存
                thrb1 = Nothing : thrb2 = Nothing : thrb3 = Nothing : thrb4 = Nothing : alertb = Nothing
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchForAlert")
            End Try
        End Sub

        ''' <summary>
        ''' Builds an I1 text message with EncodeMsgForSend and sends it through the byte overload,
        ''' which sends only while ti reports Connected; an encoding overflow for long text is
        ''' logged here.
        ''' </summary>
        Private Sub TerminalSendMsg(ByVal tId As String, ByVal sendMsg As String, ByVal ti As TITCP, _
                                            ByVal cmdsn As String)
            Try
                Dim myresArr() As Byte = EncodeMsgForSend(tId, sendMsg, cmdsn)
                SendToTerminalByte(ti, myresArr)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "TerminalSendMsg")
            End Try
        End Sub

        ''' <summary>
        ''' Sends only while ti reports Connected, so a message for a closed connection is dropped
        ''' silently; a Nothing ti throws and is logged.
        ''' </summary>
        Private Sub SendToTerminalByte(ByVal ti As TITCP, ByVal sendByte() As Byte)
            Try
                If ti.Connected Then
                    ti.Send(sendByte)

                End If

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendToTerminalByte")
            End Try

        End Sub

        ''' <summary>
        ''' String form of the same check, used for the "*HQ" command texts built in this class.
        ''' </summary>
        Private Sub SendToTerminalByte(ByVal ti As TITCP, ByVal sendStr As String)
            Try
                If ti.Connected Then
                    ti.Send(sendStr)
                End If

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendToTerminalByte")
            End Try

        End Sub

        ''' <summary>
        ''' Variant for ClassTerminalLoginInfo that also skips a login entry whose ITcp is Nothing.
        ''' </summary>
        Private Sub SendToTerminalByte(ByVal ti As ClassTerminalLoginInfo, ByVal sendByte() As Byte)
            Try
                If ti.ITcp IsNot Nothing Then
                    If ti.ITcp.Connected Then
                        ti.ITcp.Send(sendByte)

                    End If
                End If

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendToTerminalByte")
            End Try

        End Sub

        ''' <summary>
        ''' Frames a text message as ASCII header "*HQ,tid,I1,hms,30,1,&lt;byte count&gt;," followed
        ''' by the text encoded as big-endian UTF-16, with nothing appended after it. A
        ''' four-character message gives 8 bytes, so the header ends ",8,".
        ''' </summary>
        Public Function EncodeMsgForSend(ByVal tid As String, ByVal sendMsg As String, ByVal hms As String) As Byte()
            '编码发送数据
            Dim senstr As String = "*HQ," & tid & ",I1," & hms & ",30,1,"
            Dim sendByte3() As Byte
            Dim ba As Byte
            sendByte3 = System.Text.Encoding.BigEndianUnicode.GetBytes(sendMsg)
            ' ba is a Byte, so text over 127 characters (more than 255 encoded bytes) throws
            ' OverflowException to the caller.
            ba = sendByte3.Length
            '返回长度
            senstr &= CType(ba, String) & ","
            Dim bytes3() As Byte = System.Text.Encoding.ASCII.GetBytes(senstr)
            ' The result is header bytes followed directly by text bytes, sized as the two lengths
            ' combined.
            Dim myresbytes(bytes3.Length + sendByte3.Length - 1) As Byte
            Array.Copy(bytes3, 0, myresbytes, 0, bytes3.Length)
            Array.Copy(sendByte3, 0, myresbytes, bytes3.Length, sendByte3.Length)
            senstr = Nothing
            Return myresbytes
        End Function

        ''' <summary>
        ''' Sends an I9 frame to ti: header text "*HQ,tId,I9,hhmmss,0,0," plus a length number, then
        ''' binary parts: a comma byte, one byte of phone length, the phone characters, a byte 1,
        ''' the area as big-endian UTF-16, and a closing '#'. Area text is cut to 70 characters, and
        ''' an empty phoneNum sends nothing.
        ''' </summary>
        Public Sub TerminalPos(ByVal tId As String, ByVal ti As TITCP, ByVal area As String, ByVal phoneNum As String)
            Dim areaStr As String = String.Empty
            Dim areaInt As Byte
            Dim ch As Char
            Dim bytes1() As Byte
            Dim bytes2() As Byte
            Dim bytes3() As Byte
            Try
                If area.Length > 70 Then
                    area = Left(area, 70)
                End If
                If phoneNum.Length = 0 Then
                    Exit Sub
                End If
                areaStr = "*HQ," & tId & ",I9," & Now.ToString("hhmmss") & ",0,0,"
                bytes2 = System.Text.Encoding.BigEndianUnicode.GetBytes(area)
                ' The length counts the area bytes, the phone characters, and 2 for the
                ' phone-length byte and the byte 1: a 3-character area and an 11-digit number give
                ' 6 + 11 + 2 = 19.
                areaInt = bytes2.Length + phoneNum.Length + 2
                areaStr &= areaInt
                bytes1 = Encoding.Default.GetBytes(areaStr)
                ' Each ReDim Preserve grows bytes1 by one element and the new last element is then
                ' set, appending one byte at a time.
                ReDim Preserve bytes1(bytes1.Length)
                bytes1(bytes1.Length - 1) = 44
                ReDim Preserve bytes1(bytes1.Length)
                bytes1(bytes1.Length - 1) = phoneNum.Length
                For Each ch In phoneNum
                    ReDim Preserve bytes1(bytes1.Length)
                    bytes1(bytes1.Length - 1) = Asc(ch)
                Next
                ReDim Preserve bytes1(bytes1.Length)
                bytes1(bytes1.Length - 1) = 1

                ' New Byte(n) {} has n + 1 elements, which leaves exactly one slot after the area
                ' bytes for the closing 0x23.
                bytes3 = New Byte(bytes1.Length + bytes2.Length) {}
                Array.Copy(bytes1, 0, bytes3, 0, bytes1.Length)
                Array.Copy(bytes2, 0, bytes3, bytes1.Length, bytes2.Length)
                bytes3(bytes3.Length - 1) = &H23
                SendToTerminalByte(ti, bytes3)

                areaStr = Nothing
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "TerPos")
            End Try
        End Sub
        ''关闭外设
        Public Sub CancelAlert(ByVal tId As String, ByVal ti As TITCP)
            Try
                With ti
                    If .Connected Then
                        ' The R7 command text is fixed apart from the terminal ID, and nothing is
                        ' sent while the connection reports not connected.
                        .Send("*HQ," & tId & ",R7,100116#")
                    End If
                End With

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "CancelAlert")
            End Try
        End Sub

        ''' <summary>
        ''' sender is cast to TITCP, so a completed packet must come with its connection as sender;
        ''' any other object throws and is logged.
        ''' </summary>
        Private Sub batchEntirePacketHQ_RecEntirePacket(ByVal sender As Object, ByVal entirePakcet As System.Array) Handles batchEntirePacketHQ.RecEntirePacket
            '转化为文本命令
            Dim itit As TITCP
            Try
                itit = sender
                ' Packs the arguments BatchRecStrForTcp reads by position: 0 the text with "###"
                ' replaced by "@@@", 1 remote IP, 2 remote port, 3 the connection, 4 the byte
                ' length and 5 the raw bytes.
                BatchRecStrForTcp(New Object() {System.Text.Encoding.Default.GetString(entirePakcet).Replace("###", "@@@"), itit.RemoteIp, itit.RemotePort, itit, entirePakcet.Length, entirePakcet})
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "batchEntirePacketHQ_RecEntirePacket")
            End Try
        End Sub

        ''' <summary>
        ''' Parses one "*HQ" text packet packed by batchEntirePacketHQ_RecEntirePacket. It requires
        ''' the first field "*HQ", at least three fields and a valid ten-character terminal ID, then
        ''' raises NeedUpdateTerminalManager and dispatches on the third field. Position frames go
        ''' to BatchForV1 and BatchForV10, command replies to BatchForV4Cmd, and I9 to the phone
        ''' message path. Raw bytes are used wherever text splitting would lose data, as in S90 and
        ''' I9.
        ''' </summary>
        Private Sub BatchRecStrForTcp(ByVal sendObject As Object)
            Dim cmdstr As String
            Dim itcp As TITCP
            Dim recarray() As String
            Dim recBytes() As Byte
            Dim recBytesLength As Integer
            Dim tid As String
            Dim recstr As String
            Dim recBuffer() As Byte
            Dim msgBuffer() As Byte
            Dim index As Integer
            Dim recbufferstr As String
            Try
                ' cmdstr is slot 1, the remote IP; it is later passed on as tip and stored as
                ' MyRemoteHostIP.
                cmdstr = sendObject(1)
                itcp = sendObject(3)
                recBytesLength = sendObject(4)
                recBytes = sendObject(5)
                recstr = sendObject(0)
                recarray = recstr.Split(",")
                If Not recarray(0) = "*HQ" Then
                    Exit Sub
                End If
                If recarray.Length < 3 Then
                    Exit Sub
                End If
                tid = recarray(1)
                If Not ModuleFuctions.ISValideTerminalID(tid, 10, True) Then
                    Exit Sub
                End If
                ' This path always reports 高精度 validity, whatever the frame contains.
                RaiseEvent NeedUpdateTerminalManager(recBytes, tid, itcp, EnumIsValideGps.高精度)
                Dim cmdItem As String
                cmdItem = recarray(2)
                Select Case cmdItem
                    ' V1 needs more than 12 fields because BatchForBasic reads up to field 12.
                    Case "V1" '位置上传 与获取位置保持一致
                        If recarray.Length > 12 Then

                            BatchForV1(recarray, tid, cmdstr, recBytesLength, itcp, recBytes)
                        End If
                    Case "V10" '日志主动上传
                        BatchForV10(recarray, tid, cmdstr, recBytesLength, itcp, recBytes)
                    Case "V4" '报警
                        ' cmdItem ("V4") is passed as the cmdstr parameter and the remote IP as
                        ' tip.
                        BatchForV4Cmd(cmdItem, recarray, recBytesLength, itcp, tid, cmdstr, recstr, recBytes)
                    Case "V6" '疲劳驾驶
                        My.Application.Log.WriteEntry("疲劳驾驶报告" + recstr)
                        Using sm = New ClassSendMsg()
                            ' V6 reuses BatchForV4 with the time field at index 4, then reports
                            ' 疲劳驾驶报警 and sends the S16 prompt and the R7 cancel to the terminal
                            ' after the Using block.
                            BatchForV4(recarray, tid, cmdstr, recBytesLength, itcp, 4, sm, recBytes)
                            SetAlertType(sm, EnumAlertBit.疲劳驾驶报警)
                            RaiseEvent RecAlert(itcp, sm, EnumAlertBit.疲劳驾驶报警)
                        End Using

                        SetDefaultTts(tid, EnumDefaultTtsContent.请注意_您的车在上一站休息时间不足, itcp)
                        CancelAlert(tid, itcp)
                    Case "S90" '设置设备信息
                        Try
                            ' The vehicle number runs from raw byte 22 to the next comma and is
                            ' decoded as GB2312; a missing comma gives -1 and a negative size,
                            ' which throws and is logged.
                            Dim start1 = 22
                            Dim end1 As Integer = GetCharIndex(recBytes, start1, ",")
                            Dim ordBuffer() As Byte
                            ReDim ordBuffer(end1 - start1 - 1)
                            Array.Resize(ordBuffer, end1 - start1)
                            Array.Copy(recBytes, start1, ordBuffer, 0, ordBuffer.Length)
                            Dim ordStr As String = System.Text.Encoding.GetEncoding("GB2312").GetString(ordBuffer)
                            Dim sim As String
                            start1 = end1 + 1
                            ' The SIM runs from just after that comma up to, but not including,
                            ' the last byte of the packet.
                            Array.Resize(ordBuffer, recBytes.Length - start1 - 1)
                            Array.Copy(recBytes, start1, ordBuffer, 0, ordBuffer.Length)
                            sim = System.Text.Encoding.ASCII.GetString(ordBuffer)
                            SendVehicleInfoToComm(tid, ordStr, sim)
                            Exit Sub
                        Catch ex As Exception
                            My.Application.Log.WriteException(ex, TraceEventType.Critical, "S90 V4")
                        End Try
                    Case "I9"
                        Try
                            ' GetMsgBytes returns the payload after the length field; Nothing
                            ' means the stated length exceeds the bytes received.
                            recBuffer = GetMsgBytes(recBytes)
                            If recBuffer Is Nothing Then
                                Exit Sub
                            End If
                            Dim bufferLen As Integer = recBuffer(0)
                            Dim phoneStr As String = String.Empty
                            For index = 1 To bufferLen
                                ' Payload byte 0 is the phone number length and the following
                                ' bytes are its characters.
                                phoneStr &= Chr(recBuffer(index))
                            Next
                            ' After the loop, index is bufferLen + 1, and six more bytes are
                            ' skipped: with an 11-digit number the encoding flag is at 18 and the
                            ' text starts at 19.
                            index += 6
                            Dim baiValue As Integer
                            If recBuffer.Length <= index Then
                                baiValue = 0
                            Else
                                baiValue = recBuffer(index)
                            End If
                            ReDim msgBuffer(recBuffer.Length - index - 2)
                            Array.Copy(recBuffer, index + 1, msgBuffer, 0, recBuffer.Length - index - 1)
                            recbufferstr = Encoding.ASCII.GetString(msgBuffer)
                            ' Flag 1 decodes the text as big-endian UTF-16; 0 and any other value
                            ' keep the ASCII decoding above.
                            Select Case baiValue
                                Case 0
                                    recbufferstr = Encoding.ASCII.GetString(msgBuffer)
                                Case 1
                                    recbufferstr = Encoding.BigEndianUnicode.GetString(msgBuffer)
                            End Select
                            recbufferstr = Trim(recbufferstr)
                            recbufferstr = recbufferstr.Replace(",", "，")
                            recbufferstr = recbufferstr.Replace(";", "；")
                            ' Only the exact text 获取位置 triggers ModulePublicFunction.SetPhoneAddr;
                            ' any other text is raised as a RecMessage, with the text in
                            ' MyRemoteHostIP and the sender's number in MySendInfoSeq.
                            Select Case recbufferstr
                                Case "获取位置"
                                    Using sm = New ClassSendMsg()
                                        ModulePublicFunction.SetPhoneAddr(tid, phoneStr, sm, ModulePublicFunction.SearchAddrType.Local)

                                        RaiseEvent RecPosition(itcp, recBytes, sm)
                                        My.Application.Log.WriteEntry(phoneStr & "对" & tid & "获取位置")

                                    End Using
                                Case "获取位置"
                                    Using smGoogle = New ClassSendMsg
                                        ModulePublicFunction.SetPhoneAddr(tid, phoneStr, smGoogle, ModulePublicFunction.SearchAddrType.Google)
                                        RaiseEvent RecPosition(itcp, recBytes, smGoogle)
                                        My.Application.Log.WriteEntry(phoneStr & "对" & tid & "获取位置")
                                    End Using
                                Case Else
                                    Using sm = New ClassSendMsg
                                        With sm
                                            .MyTerminalID = tid
                                            .MyRemoteHostIP = recbufferstr
                                            .MySendInfoSeq = phoneStr
                                            .MyRecDate = Now
                                            .MyProtocolNo = AckInfo.RecMessage
                                            RaiseEvent RecPosition(itcp, recBytes, sm)
                                        End With
                                    End Using
                            End Select

                        Catch ex As Exception
                            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPos" & BitConverter.ToString(recBytes))

                        End Try
                    Case "I2"

                    Case "I1"
                        ' I1 and I4 packets are raised unparsed, with the raw bytes as both sender
                        ' and payload.
                        RaiseEvent RecI1CMD(recBytes, itcp, recBytes)
                    Case "I4"
                        RaiseEvent RecI4CMD(recBytes, itcp, recBytes)
                    Case "V2"
                        My.Application.Log.WriteEntry("开始上传" & tid)
                    Case "V61", "V62"

                    Case Else
                        My.Application.Log.WriteEntry(recstr & "收到未知命令")
                End Select
                cmdstr = Nothing
                recBytesLength = Nothing
                recBytes = Nothing
                recstr = Nothing
                recarray = Nothing
                cmdItem = Nothing
                tid = Nothing

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecStrForTcp")
            End Try
        End Sub

        ''' <summary>
        ''' Builds a V1 position from BatchForBasic, which also decodes the status field, then adds
        ''' mileage, temperature, fuel and height when there are more than 17 fields. Fields 17 and
        ''' 18 go to NeedBatchForLoc, and the result is raised as RecPosition with the remote IP and
        ''' byte count. A Nothing result from BatchForBasic ends the call without an event.
        ''' </summary>
        Private Sub BatchForV1(ByVal recArray() As String, ByVal tId As String, ByVal tip As String, ByVal recBytesTotal As Integer, _
                               ByVal mitcp As TITCP, ByVal recBytes() As Byte)
            Try
                Using sendmsg1 As ClassSendMsg = BatchForBasic(recArray, tId, tip, recBytesTotal, mitcp, recBytes, ExtendErrType.BatchForV1)
                    If sendmsg1 Is Nothing Then
                        Exit Sub
                    End If
                    With sendmsg1
                        Dim distance As UInt64 = 0
                        Dim temp As Single = 0
                        Dim oil As Single = 0
                        Dim altitude As Single = 0
                        Dim pSendInfoSeq As String = String.Empty
                        Dim pSendInfoDete As String = String.Empty
                        ' Mileage is field 13 times 0.51444, stored in a UInt64 and therefore
                        ' rounded: 1000 gives 514.
                        If recArray.Length > 17 Then '数量没有问题
                            '上传里程累加
                            distance = recArray(13) * 0.51444
                            '2013.04.16改为查询起止位置，解析数据
                            Dim sindex As Integer = -1
                            Dim eindex As Integer = -1
                            ' Temperature is taken from the raw bytes between the 14th and 15th
                            ' commas, which is the field recArray(14) holds after splitting.
                            FindTempIndex(recBytes, sindex, eindex)
                            ' Adjacent commas mean the field is empty, giving 0.
                            If sindex = eindex - 1 Then
                                temp = 0
                            Else
                                Dim bytes(eindex - sindex - 1 - 1) As Byte
                                Array.Copy(recBytes, sindex + 1, bytes, 0, bytes.Length)
                                If bytes.Length = 1 And bytes(0) = 0 Then
                                    temp = 0
                                Else
                                    ' The field text is read as a number, so "25" gives 25; a
                                    ' single zero byte is treated as 0 above, while other
                                    ' non-numeric text throws and the frame is logged.
                                    temp = CSng(System.Text.Encoding.Default.GetString(bytes))
                                End If

                                bytes = Nothing
                            End If
                            sindex = Nothing : eindex = Nothing
                            ' Fuel is field 15 divided by 100: "1234" gives 12.34.
                            oil = Convert.ToSingle(recArray(15)) / 100
                            altitude = CType(recArray(16), Long) \ 1
                            If recArray.Length = 17 Then
                                altitude = CType(recArray(16), Long) \ 1
                            End If
                            .temp = temp
                            .Oil = oil
                            .altitude = altitude


                            '记里程
                            .Distance = distance
                            ' Fields 17 and 18 are passed on as loc and cell to NeedBatchForLoc; a
                            ' frame of exactly 18 fields throws when field 18 is read and is
                            ' logged without a RecPosition.
                            pSendInfoSeq = recArray(17)
                            pSendInfoDete = recArray(18)
                        End If
                        ' When the frame has 17 or fewer fields the If is skipped, and these lines
                        ' store zero values.
                        .MyRecInterval = 0
                        .MySendInfoSeq = 0
                        .Oil = oil
                        .Distance = distance
                        .temp = temp
                        .altitude = altitude
                        .voltage = 0
                        .MyRemoteHostIP = tip
                        .MyRecBytesTotal = recBytesTotal

                        BatchIsValideInfo(sendmsg1, pSendInfoSeq, pSendInfoDete)
                        '数据解析完毕
                        '推送到clientpush
                        .MyProtocolNo = AckInfo.RecIntervalPosition
                        RaiseEvent RecPosition(mitcp, recBytes, sendmsg1)
                        distance = Nothing : temp = Nothing : oil = Nothing : altitude = Nothing : pSendInfoSeq = Nothing : pSendInfoDete = Nothing
                    End With
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchForV1" & recArray.Length & ":" & BitConverter.ToString(recBytes) & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Records the byte position of the 14th comma (commacount 13) in startPos and of the 15th
        ''' in endPos, counting from the start of the packet. For example, if those commas are at 80
        ''' and 84, bytes 81 to 83 hold the field. Both outputs keep their incoming values when the
        ''' packet has fewer commas.
        ''' </summary>
        Public Sub FindTempIndex(ByVal recBytes() As Byte, ByRef startPos As Integer, ByRef endPos As Integer)
            Try
                Dim commacount As Integer = 0
                Dim index As Integer = 0
                For Each rec In recBytes
                    If rec = Asc(",") Then
                        If commacount = 13 Then
                            startPos = index
                        End If
                        If commacount = 14 Then
                            endPos = index
                        End If

                        commacount += 1
                    End If
                    index += 1

                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Handles V4 command replies, where recArray(3) names the command being answered and its
        ''' values start at recArray(4). Each recognised type raises a memo through
        ''' NeedSendMemoInfo, and some also send a follow-up command or call RecACKInfo or
        ''' photoManager. headPos then tells BatchForV4 at which field the time starts. Unknown
        ''' types are logged and get no BatchForV4 call; exitFLag skips that call for types handled
        ''' completely in their case.
        ''' </summary>
        Private Sub BatchForV4Cmd(ByVal cmdstr As String, ByVal recArray() As String, ByVal recBytesTotal As Integer, ByVal ti As TITCP, ByVal tid As String, ByVal tip As String, ByVal recStr As String, ByVal recBytes() As Byte)
            Dim headPos As Integer
            Try
                If recArray.Length = 0 Then
                    Exit Sub
                End If
                headPos = 0
                Using sendMsgOri = New ClassSendMsg
                    Dim recordVersion As String = recArray(3)
                    Dim exitFLag As Boolean = False
                    Select Case recordVersion
                        Case "I4"
                            headPos = 5
                        Case "S17"
                            '"终端设置时间间隔返回 *HQ,0125111405,S12,060607,120307,230307#"
                            Dim memoInfo As ClassSendMsg = ModulePublicFunction.SendMemoInfo("时间间隔设置成功", tid, EnumCommCmd.cmdinterval, "")
                            RaiseEvent NeedSendMemoInfo(memoInfo, ti, memoInfo)
                            ' An S17 reply is answered with an S12 command carrying 60, reusing
                            ' the cmdstr parameter for the outgoing text.
                            cmdstr = "*HQ," & tid & ",S12," & Now.ToString("hhmmss") & ",60#"
                            SendToTerminalByte(ti, cmdstr)
                            headPos = 5
                        Case "S90" '设置标准油耗
                            Dim sfeng As Byte
                            Dim st As String = recArray(4)
                            st = st.Replace("#", "")

                            ' The value with '#' removed is converted to a Byte; 0 reports a
                            ' failed calibration, and text that cannot be converted throws, which
                            ' skips the memo entirely.
                            sfeng = st
                            Dim sedF As New ClassSendMsg
                            If sfeng = 0 Then
                                sedF = ModulePublicFunction.SendMemoInfo("油耗标定失败，数值有错误", tid, EnumCommCmd.cmdcomoilset, "")
                            Else
                                sedF = ModulePublicFunction.SendMemoInfo("油耗标定成功", tid, EnumCommCmd.cmdcomoilset, "")
                            End If
                            RaiseEvent NeedSendMemoInfo(sedF, ti, sedF)
                            headPos = 6
                        Case "S80" '设置广播和电调是返回 1 成功 0 失败
                            Dim sedF As New ClassSendMsg
                            Dim modeFlag As String = recArray(4)
                            ' A mode other than "0" or "1" raises the empty ClassSendMsg created
                            ' above.
                            If modeFlag = "0" Then
                                sedF = ModulePublicFunction.SendMemoInfo("进入标准模式", tid, EnumCommCmd.cmdmodeselect, "")
                            ElseIf modeFlag = "1" Then
                                sedF = ModulePublicFunction.SendMemoInfo("进入扩展模式", tid, EnumCommCmd.cmdmodeselect, "")
                            End If
                            RaiseEvent NeedSendMemoInfo(sedF, ti, sedF)
                            headPos = 6
                        Case "S83"
                            My.Application.Log.WriteEntry(cmdstr & "---" & recStr)
                            ''控制方式 时间 速度
                            Dim mtype, mtime As Integer, mvelocity As Single
                            Dim mreStr As String = String.Empty
                            mtype = recArray(4)
                            mtime = recArray(5)
                            mvelocity = recArray(6)
                            '0 报警 1 取消 2 设置
                            Select Case mtype
                                Case Is = 0
                                    mreStr &= "查询耗油报警，"
                                Case Is = 1
                                    mreStr &= "取消耗油报警，"
                                Case Is = 2
                                    mreStr &= "设置耗油报警，"

                            End Select
                            ' The change value is a fraction printed as a percentage: "0.2" and
                            ' "30" give a 20％ change lasting 30 seconds.
                            mreStr &= "油量变化" & (mvelocity * 100).ToString & "％并且持续" & mtime & "秒报警"
                            Dim sedF As ClassSendMsg = ModulePublicFunction.SendMemoInfo(mreStr, tid, EnumCommCmd.cmdoilalert, "")
                            RaiseEvent NeedSendMemoInfo(sedF, ti, sedF)

                            BatchForV4(recArray, tid, tip, recBytesTotal, ti, 5, sendMsgOri, recBytes)
                        Case "S16"
                            Dim sendf As ClassSendMsg = ModulePublicFunction.SendMemoInfo("终端收到Tts信息", tid, EnumCommCmd.cmdsendmsg, "")

                            RaiseEvent NeedSendMemoInfo(sendf, ti, sendf)

                            headPos = 5
                        Case "S5"
                            Dim type1 As Integer = recArray(5)
                            Dim margin As String = recArray(6)
                            Dim sendfSet As ClassSendMsg = ModulePublicFunction.SendMemoInfo("打入打出设置成功" + CType(type1, String) + "位置存储" + margin, tid, EnumCommCmd.cmdphoneset, "")
                            RaiseEvent NeedSendMemoInfo(sendfSet, ti, sendfSet)
                            headPos = 8
                        Case "S81"
                            Dim sendfPS As ClassSendMsg = ModulePublicFunction.SendMemoInfo("位移告警设置成功", tid, EnumCommCmd.cmdNone, "")

                            RaiseEvent NeedSendMemoInfo(sendfPS, ti, sendfPS)
                            headPos = 5
                        Case "S19"
                            Dim sendAcc As ClassSendMsg = ModulePublicFunction.SendMemoInfo("点熄火报警设置成功", tid, EnumCommCmd.cmdaccalert, "")

                            RaiseEvent NeedSendMemoInfo(sendAcc, ti, sendAcc)

                        Case "I1"
                            Dim sendAck As ClassSendMsg = ModulePublicFunction.SendMemoInfo("终端收到短消息", tid, EnumCommCmd.cmdsendmsg, "")

                            RaiseEvent NeedSendMemoInfo(sendAck, ti, sendAck)

                            headPos = 5
                        Case "S12"
                            Dim sendAck As ClassSendMsg = ModulePublicFunction.SendMemoInfo("打开时间间隔成功", tid, EnumCommCmd.cmdinterval, "")

                            RaiseEvent NeedSendMemoInfo(sendAck, ti, sendAck)

                            headPos = 5
                        Case "S40"
                            headPos = 6
                            '控制时长
                            headPos += 1
                            Dim tpshour As Integer = recArray(headPos)
                            ' Integer /= 60 divides as Double and rounds back to Integer: "14400"
                            ' gives 240 minutes and "90" gives 1.5, rounded to 2.
                            tpshour /= 60
                            headPos += 1
                            Dim tpsrest As Integer = recArray(headPos)
                            tpsrest /= 60
                            Dim sendfS40 As ClassSendMsg = ModulePublicFunction.SendMemoInfo(String.Format("设置疲劳驾驶成功，行驶{0}分钟，休息{1}分钟", tpshour, tpsrest), tid, EnumCommCmd.cmddltalert, "")
                            RaiseEvent NeedSendMemoInfo(sendfS40, ti, sendfS40)
                            exitFLag = True
                            headPos = 5
                        Case "S39"
                            Dim cameraFlag As Byte
                            Dim mapBlock As Integer
                            Dim flagOk As Boolean
                            Dim funFlag As Byte
                            Dim isFile As Byte
                            ' When the six-character field is malformed, the outputs stay 0, so
                            ' funFlag 0 still runs the resend check for camera 0, block 0.
                            flagOk = GetPhotoFlag(recArray(4), cameraFlag, mapBlock, funFlag, isFile)
                            If Not flagOk Then
                                My.Application.Log.WriteEntry("收到错误编号" & recArray(4))
                            End If

                            Dim smNo As New ClassSendMsg
                            ' Function numbers 0, 1, 2, 3 and 6 all run
                            ' photoManager.CheckResendPhoto; only 2 and 6 tag the memo as
                            ' cmdtakephoto, 9 reports a manual photo, and any other value reports
                            ' an automatic one.
                            Select Case funFlag
                                Case 2, 6
                                    '2-4G重发
                                    '6-UDP重发
                                    smNo = ModulePublicFunction.SendMemoInfo(String.Format("摄像头{0}拍照重传包{1}", cameraFlag, mapBlock), tid, EnumCommCmd.cmdtakephoto, "")
                                    photoManager.CheckResendPhoto(tid, cameraFlag, mapBlock)
                                Case 0
                                    smNo = ModulePublicFunction.SendMemoInfo(String.Format("摄像头{0}拍照重传包{1}", cameraFlag, mapBlock), tid, EnumCommCmd.cmdNone, "")


                                    photoManager.CheckResendPhoto(tid, cameraFlag, mapBlock)
                                Case 3
                                    '3扫描报警
                                    smNo = ModulePublicFunction.SendMemoInfo(String.Format("摄像头{0}拍照重传包{1}", cameraFlag, mapBlock), tid, EnumCommCmd.cmdNone, "")


                                    photoManager.CheckResendPhoto(tid, cameraFlag, mapBlock)
                                Case 1
                                    smNo = ModulePublicFunction.SendMemoInfo(String.Format("摄像头{0}拍照重传包{1}", cameraFlag, mapBlock), tid, EnumCommCmd.cmdNone, "")


                                    photoManager.CheckResendPhoto(tid, cameraFlag, mapBlock)
                                Case 9
                                    smNo = ModulePublicFunction.SendMemoInfo(String.Format("摄像头{0}手动拍照成功{1}", cameraFlag, mapBlock), tid, EnumCommCmd.cmdtakephoto, "")
                                Case Else
                                    smNo = ModulePublicFunction.SendMemoInfo(String.Format("摄像头{0}自动拍照成功{1}", cameraFlag, mapBlock), tid, EnumCommCmd.cmdNone, "")
                            End Select

                            RaiseEvent NeedSendMemoInfo(smNo, ti, smNo)

                            headPos = 5
                        Case "S60"
                            Dim smNo As New ClassSendMsg
                            ' For "1" and "2", fields 5 and 6 are HHmm times: "0830" and "1730"
                            ' are printed as 08 and 30 to 17 and 30; other values raise the empty
                            ' ClassSendMsg.
                            Select Case recArray(4)
                                Case "1"
                                    Dim samStr As String = recArray(5)
                                    Dim eamStr As String = recArray(6)
                                    '设置自动拍报警照片
                                    smNo = ModulePublicFunction.SendMemoInfo("自动拍照设置成功，每天拍照时间：" & Microsoft.VisualBasic.Left(samStr, 2) & "点" & Microsoft.VisualBasic.Right(samStr, 2) & "分到" & Microsoft.VisualBasic.Left(eamStr, 2) & "点" & Microsoft.VisualBasic.Right(eamStr, 2) & "分", tid, EnumCommCmd.cmdatpopen, "")
                                Case "2"
                                    Dim samStr As String = recArray(5)
                                    Dim eamStr As String = recArray(6)

                                    smNo = ModulePublicFunction.SendMemoInfo("自动拍照关闭，每天拍照时间：" & Microsoft.VisualBasic.Left(samStr, 2) & "点" & Microsoft.VisualBasic.Right(samStr, 2) & "分到" & Microsoft.VisualBasic.Left(eamStr, 2) & "点" & Microsoft.VisualBasic.Right(eamStr, 2) & "分", tid, EnumCommCmd.cmdatpopen, "")

                                Case "222222"
                                    smNo = ModulePublicFunction.SendMemoInfo("打开自动拍照命令成功", tid, EnumCommCmd.cmdatpopen, "")
                            End Select
                            RaiseEvent NeedSendMemoInfo(smNo, ti, smNo)
                            headPos = 8
                        Case "S14"
                            Dim setttsSM As ClassSendMsg = ModulePublicFunction.SendMemoInfo("超速设置成功", tid, EnumCommCmd.cmdNone, "")
                            RaiseEvent NeedSendMemoInfo(setttsSM, ti, setttsSM)
                            headPos = 9
                            ' An S14 reply is answered with an S33 command that repeats the value
                            ' from field 4.
                            cmdstr = "*HQ," & tid & ",S33," & Now.ToString("hhmmss") & "," & recArray(4) & "#"
                            SendToTerminalByte(ti, cmdstr)
                        Case "S33"
                            '"终端设置超速速度后的返回 *HQ,0125111405,S33,060607,120#
                            Dim setttsSM As ClassSendMsg = ModulePublicFunction.SendMemoInfo("超速提示设置成功", tid, EnumCommCmd.cmdNone, "")
                            RaiseEvent NeedSendMemoInfo(setttsSM, ti, setttsSM)
                            headPos = 5
                        Case "S20"
                            Dim fdSendMsg As New ClassSendMsg

                            Select Case recArray(4)
                                Case "ERROR"
                                    fdSendMsg = ModulePublicFunction.SendMemoInfo("不支持断电或断电失败", tid, EnumCommCmd.cmdNone, "")
                                Case "DONE" '断电指令执行成功
                                    fdSendMsg = ModulePublicFunction.SendMemoInfo("断电成功", tid, EnumCommCmd.cmdNone, "")
                                Case "OK" '通电
                                    fdSendMsg = ModulePublicFunction.SendMemoInfo("通电成功", tid, EnumCommCmd.cmdNone, "")
                            End Select
                            RaiseEvent NeedSendMemoInfo(fdSendMsg, ti, fdSendMsg)
                            headPos = 6
                        Case "S34" '设置工作模式 1 里程及温度 2 油耗 0 普通
                            Dim myModeSt As String = String.Empty
                            ' The string is compared with Integer cases, so "1" matches 1, and
                            ' non-numeric text throws.
                            Select Case recArray(4)
                                Case 1
                                    myModeSt = "里程及温度模式"
                                Case 2
                                    myModeSt = "油耗模式"
                                Case 0
                                    myModeSt = "普通模式"
                            End Select
                            Dim fmode As ClassSendMsg = ModulePublicFunction.SendMemoInfo(("模式设置成功" + myModeSt), tid, EnumCommCmd.cmdNone, "")
                            RaiseEvent NeedSendMemoInfo(fmode, ti, fmode)
                        Case "S21"
                            Dim alerInt, alerDirct As Integer
                            Dim alertDirStr As String = ""
                            alerInt = recArray(4)

                            ' The parity of the last two digits of field 6 chooses the fence
                            ' direction: "03" is odd and gives 出界报警, "04" gives 入界报警.
                            alerDirct = Convert.ToInt32(Microsoft.VisualBasic.Right(recArray(6), 2))
                            Select Case alerDirct Mod 2
                                Case 0
                                    alertDirStr = "入界报警"
                                Case 1
                                    alertDirStr = "出界报警"
                            End Select
                            Dim recFlag As New ClassSendMsg
                            If alerInt <> 0 Then
                                If recArray(5) = 0 Then
                                    recFlag = ModulePublicFunction.SendMemoInfo(" " & alerInt & "号电子围栏" & alertDirStr & "设置失败", tid, EnumCommCmd.cmdNone, "")
                                Else
                                    recFlag = ModulePublicFunction.SendMemoInfo(" " & alerInt & "号电子围栏" & alertDirStr & "设置成功", tid, EnumCommCmd.cmdNone, "")
                                End If
                            Else
                                recFlag = ModulePublicFunction.SendMemoInfo("取消所有电子围栏" + alertDirStr, tid, EnumCommCmd.cmdNone, "")
                            End If
                            RaiseEvent NeedSendMemoInfo(recFlag, ti, recFlag)
                        Case "R8"
                            Dim searStr As String = recArray(4)
                            If searStr = "ERROR" Then
                                Dim sctrmsGPS As ClassSendMsg = ModulePublicFunction.SendMemoInfo("监听失败", tid, EnumCommCmd.cmdNone, "")
                                RaiseEvent NeedSendMemoInfo(sctrmsGPS, ti, sctrmsGPS)
                            End If
                            headPos = 5
                        Case "S28"
                            Dim tel As String = recArray(4)
                            Dim sctrmsGsm As ClassSendMsg = ModulePublicFunction.SendMemoInfo(String.Format("设置监听号码{0}成功", tel), tid, EnumCommCmd.cmdNone, "")
                            RaiseEvent NeedSendMemoInfo(sctrmsGsm, ti, sctrmsGsm)
                        Case "R9"
                            If recArray(4).Contains("/") Then
                                My.Application.Log.WriteEntry("/")
                            Else
                                ' Field 4 is multiplied by 0.51444 into a UInt64 and passed to
                                ' RecACKInfo, together with a flag chosen from field 5: "111110"
                                ' gives 12, "111111" gives 10 and anything else 2.
                                Dim sedis As UInt64 = CULng(recArray(4))

                                Dim distance As UInt64 = sedis * 0.51444
                                Dim tmpValue As String = recArray(5)
                                Dim vvtype As UInt64 = 2
                                Select Case tmpValue
                                    Case "111110"
                                        vvtype = 12
                                    Case "111111"
                                        vvtype = 10
                                End Select

                                RecACKInfo(recArray, distance, vvtype, tid, recBytes)

                                exitFLag = True
                            End If
                        Case "S23"
                            Dim sendfI As ClassSendMsg = ModulePublicFunction.SendMemoInfo("IP设置成功" + recArray(4), tid, EnumCommCmd.cmdNone, "")
                            RaiseEvent NeedSendMemoInfo(sendfI, ti, sendfI)
                        Case "S26"
                            Dim smFS26 As ClassSendMsg
                            Dim zjj As Integer = Convert.ToInt32(recArray(7))
                            Dim zid As Byte = Convert.ToByte(recArray(8))
                            ' Speed limits are multiplied by 1.852 and integer-divided by 1: 100
                            ' gives 185.2, so 185.
                            Dim zcheng As Byte = CType((Convert.ToByte(recArray(9)) * 1.852) \ 1, Byte)
                            Dim zside As Byte = CType((Convert.ToByte(recArray(10)) * 1.852) \ 1, Byte)
                            Dim zled As Integer = Convert.ToInt32(recArray(11))
                            Dim reStrS26 As String = "监控间隔为：" & CType(zjj, String) & "/分组号为：" & CType(zid, String) & "/速度上限：" & CType(zcheng, String) & "/速度下限：" & CType(zside, String) & "/限速报警持续时间：" & CType(zled, String)
                            smFS26 = ModulePublicFunction.SendMemoInfo(reStrS26, tid, EnumCommCmd.cmdNone, "")
                            RaiseEvent NeedSendMemoInfo(smFS26, ti, smFS26)
                            exitFLag = True
                        Case "S18"
                            Dim smFm18 As ClassSendMsg
                            Dim dianzi As String = recArray(6)
                            ' The parity of the last two digits of field 6 chooses the fence
                            ' direction: odd gives 出围栏报警, even 入围栏报警.
                            Dim zid As Integer = Convert.ToInt32(Microsoft.VisualBasic.Right(dianzi, 2))
                            Dim ms18Str As String = " " & CType(zid, String) & "号电子围栏设置成功/超过围栏"
                            Dim zseconds As Byte = Convert.ToByte(recArray(4))
                            ms18Str &= CType(zseconds, String) + "秒报警/"
                            Select Case zid Mod 2
                                Case 1
                                    ms18Str &= "出围栏报警"
                                Case 0
                                    ms18Str &= "入围栏报警"
                            End Select
                            dianzi = recArray(5)
                            smFm18 = ModulePublicFunction.SendMemoInfo(ms18Str, tid, EnumCommCmd.cmdNone, "")
                            RaiseEvent NeedSendMemoInfo(smFm18, ti, smFm18)
                            headPos = 7
                        Case "S4"
                            Dim sendf4 As New ClassSendMsg
                            Select Case recArray(4)
                                Case "9E" '短信传输命令执行成功
                                    If Left(recArray(4), 1) = "9" Then
                                        sendf4 = ModulePublicFunction.SendMemoInfo("短信传输命令执行成功", tid, EnumCommCmd.cmdNone, "")
                                    End If


                                Case "98"
                                    sendf4 = ModulePublicFunction.SendMemoInfo("终端进入/解除休眠", tid, EnumCommCmd.cmdNone, "")
                            End Select
                            RaiseEvent NeedSendMemoInfo(sendf4, ti, sendf4)
                            headPos = 7
                        Case "S48"
                            My.Application.Log.WriteEntry("怠速报警" + recStr)

                            ' Field 5 selects the ModePara member whose name is printed; field 4
                            ' is the duration in minutes.
                            Dim mode As ModePara = CType(recArray(5), ModePara)
                            Dim timelength As Integer = CType(recArray(4), Integer)
                            Dim smodeW As String = System.Enum.GetName(GetType(ModePara), mode)
                            Dim csend As ClassSendMsg = ModulePublicFunction.SendMemoInfo(String.Format("怠速报警{0}成功，{1}分钟", smodeW, timelength), tid, EnumCommCmd.cmdNone, "")
                            RaiseEvent NeedSendMemoInfo(csend, ti, csend)
                            headPos = 7
                        Case "S49"
                            My.Application.Log.WriteEntry("停车超时报警" + recStr)
                            Dim mode As ModePara = CType(recArray(5), ModePara)
                            Dim timelength As Integer = CType(recArray(4), Integer)
                            Dim smodeW As String = System.Enum.GetName(GetType(ModePara), mode)
                            Dim csend As ClassSendMsg = ModulePublicFunction.SendMemoInfo(String.Format("停车超时报警{0}成功，{1}分钟", smodeW, timelength), tid, EnumCommCmd.cmdNone, "")
                            RaiseEvent NeedSendMemoInfo(csend, ti, csend)
                            headPos = 7
                        Case "I9"
                            headPos = 5
                            My.Application.Log.WriteEntry("终端收到请求位置信息")
                        Case "S70"
                            Dim smm As New ClassSendMsg
                            Select Case recArray(4)
                                Case "0"
                                    smm = ModulePublicFunction.SendMemoInfo("透明传输关闭成功", tid, EnumCommCmd.cmdNone, "")
                                Case "1"
                                    smm = ModulePublicFunction.SendMemoInfo("透明传输打开成功", tid, EnumCommCmd.cmdNone, "")
                                Case Else
                                    smm = ModulePublicFunction.SendMemoInfo("透明传输查询成功", tid, EnumCommCmd.cmdNone, "")
                            End Select
                            RaiseEvent NeedSendMemoInfo(smm, ti, smm)
                            headPos = 6
                        Case "S32"
                            Dim recmuile As Single = Convert.ToSingle(recArray(4))
                            headPos = 6
                            BatchForV4(recArray, tid, tip, recBytesTotal, ti, 6, sendMsgOri, recBytes)
                            ' The reported mileage is field 4 times 0.51444, rounded to Integer:
                            ' 1000 gives 514.
                            Dim mile As Integer = recmuile * 0.51444
                            Dim miles As ClassSendMsg = ModulePublicFunction.SendMemoInfo("行驶里程为(KM)：" + CType(mile, String), tid, EnumCommCmd.cmdNone, "")
                            RaiseEvent NeedSendMemoInfo(miles, ti, miles)
                            exitFLag = True

                            recmuile = Nothing
                            mile = Nothing
                        Case "S27"
                            ' Each counter is hex and divided by 1024: "1F400" is 128000, giving
                            ' 125.
                            Dim flow0 As Integer = Convert.ToInt64(recArray(4), 16) \ 1024
                            Dim flow1 As Integer = Convert.ToInt64(recArray(5), 16) \ 1024
                            Dim flow2 As Integer = Convert.ToInt64(recArray(6), 16) \ 1024
                            Dim miles As ClassSendMsg = ModulePublicFunction.SendMemoInfo(String.Format("总流量{0}k,Udp{1}k,总接收{2}k", flow0, flow1, flow2), tid, EnumCommCmd.cmdNone, "")
                            RaiseEvent NeedSendMemoInfo(miles, ti, miles)
                            headPos = 8
                        Case Else
                            My.Application.Log.WriteEntry("收到未知命令" & cmdstr & recStr)
                            Exit Sub
                    End Select
                    ' headPos is still 0 for reply types that do not set it, and BatchForV4 is
                    ' then called with that value.
                    If Not exitFLag Then
                        BatchForV4(recArray, tid, tip, recBytesTotal, ti, headPos, sendMsgOri, recBytes)
                    End If
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchForV4CMD")

            End Try
        End Sub

        ''' <summary>
        ''' Reads a position whose fields are relative to i: time i, validity letter i + 1, latitude
        ''' i + 2, longitude i + 4, speed i + 6, heading i + 7, date i + 8. The result replaces
        ''' sendMsgOri; nothing is raised here. Any conversion error is logged with the raw bytes
        ''' and leaves sendMsgOri as it was.
        ''' </summary>
        Private Sub BatchForV4(ByVal recArray() As String, ByVal tId As String, ByVal tip As String, ByVal recBytesTotal As Integer, _
                       ByVal ti As TITCP, ByVal i As Integer, ByRef sendMsgOri As ClassSendMsg, ByVal recbytes() As Byte)
            Try
                If recArray.Length = 0 Then
                    Exit Sub
                End If
                Dim sendmsg1 As New ClassSendMsg
                With sendmsg1
                    .MyTerminalID = tId
                    Dim mttime As String = recArray(i)
                    Dim mtdate As String = recArray(8 + i)
                    Dim gpsFlag As Char = recArray(1 + i)
                    ' Only "A" and "V" set validity and time; any other letter leaves both at
                    ' their defaults.
                    Select Case gpsFlag
                        Case "A"
                            '精度
                            .IsValideGpsInfo = EnumIsValideGps.高精度
                            ' Date is ddmmyy and time hhmmss: "170413" and "083000" give
                            ' 2013-04-17 08:30:00 before the 8-hour shift.
                            .MyRecDate = New Date(Mid(mtdate, 5, 2) + 2000, Mid(mtdate, 3, 2), Mid(mtdate, 1, 2), Mid(mttime, 1, 2), Mid(mttime, 3, 2), Mid(mttime, 5, 2))
                            '+8
                            .MyRecDate = DateAdd(DateInterval.Hour, 8, .MyRecDate)
                            .MyRecDate = ModulePublicFunction.GetDate(.MyRecDate)
                        Case "V"
                            .IsValideGpsInfo = EnumIsValideGps.无效
                            .MyRecDate = Now
                    End Select
                    mttime = Nothing
                    mtdate = Nothing

                    GetLngLat(recArray(4 + i), recArray(2 + i), .MyRecLongtitude, .MyRecLatitude, "BatchForV4")
                    If recArray(6 + i).Length = 0 Then
                        .MyRecSpeed = 0
                    Else
                        ' An empty speed gives 0; otherwise the value is multiplied by 1.852 and
                        ' rounded to a Byte, so results over 255 throw.
                        .MyRecSpeed = Convert.ToByte(recArray(6 + i) * 1.852)
                    End If
                    If recArray(7 + i).Length = 0 Then
                        .MyRecAngel = 0
                    Else
                        .MyRecAngel = recArray(7 + i)
                    End If
                    BatchIsValideInfo(sendmsg1, String.Empty, String.Empty)
                    .MyRemoteHostIP = tip
                    .MyRecBytesTotal = recBytesTotal
                End With

                sendMsgOri = sendmsg1
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchForV4" & BitConverter.ToString(recbytes))
            End Try
        End Sub

        ''' <summary>
        ''' Builds a daily report on top of BatchForBasic (without the status step) and raises it as
        ''' RecPosition with MyProtocolNo DailyReport. Fields 13 and 14, each multiplied by 0.51444,
        ''' and field 15 as a Single are stored in MyRecBytesTotal, MyRemoteHostIP and
        ''' MySendInfoSeq. Frames of 13 or fewer fields raise nothing.
        ''' </summary>
        Private Sub BatchForV10(ByVal recArray() As String, ByVal tId As String, ByVal tip As String, ByVal recBytesTotal As Integer, _
                                       ByVal mitcp As TITCP, ByVal recBytes() As Byte)
            Try

                Using sendmsg1 As ClassSendMsg = BatchForBasic(recArray, tId, tip, recBytesTotal, mitcp, recBytes, ExtendErrType.I4)
                    ' If BatchForBasic returned Nothing, the With block throws, and the catch logs
                    ' it under the tag "BatchForV1".
                    If recArray.Length > 13 Then '数量没有问题
                        With sendmsg1
                            .MyProtocolNo = AckInfo.DailyReport
                            .MyTerminalID = tId
                            .MyRecDate = Now
                            .MyRecBytesTotal = recArray(13) * 0.51444
                            .MyRemoteHostIP = recArray(14) * 0.51444
                            .MySendInfoSeq = Convert.ToSingle(recArray(15))
                            .MyRemotePort = 0
                        End With
                        RaiseEvent RecPosition(mitcp, recBytes, sendmsg1)
                    End If

                End Using

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchForV1")
            End Try
        End Sub

        ''' <summary>
        ''' Common part of V1 and V10 frames: time, validity, position, speed, heading and, for
        ''' BatchForV1 only, the status field. Returns Nothing on empty input, a non-numeric date or
        ''' time, or any exception, which is logged.
        ''' </summary>
        Private Function BatchForBasic(ByVal recArray() As String, ByVal tId As String, ByVal tip As String, ByVal recBytesTotal As Integer, _
                       ByVal ti As TITCP, ByVal recBytes() As Byte, ByVal t As ExtendErrType) As ClassSendMsg
            Try
                Dim sendmsg1 As New ClassSendMsg
                With sendmsg1
                    .MyTerminalID = tId
                    If recArray.Length = 0 Then
                        Return Nothing
                    End If

                    ' Field 3 is the time as hhmmss and field 11 the date as ddmmyy.
                    Dim udpstr As String = recArray(3)
                    Dim sdate As String = recArray(11)
                    If Not ModuleFuctions.ISValideNumStr(sdate) Or Not ModuleFuctions.ISValideNumStr(udpstr) Then
                        Return Nothing
                    End If
                    ' Month and day are converted before the validity letter is checked, so the
                    ' date must be numeric even for a "V" frame.
                    Dim tYear As Integer = Microsoft.VisualBasic.Mid(sdate, 5, 2) + 2000
                    Dim tmounth As Integer = CType(Microsoft.VisualBasic.Mid(sdate, 3, 2), Integer)
                    Dim tday As Integer = CType(Microsoft.VisualBasic.Mid(sdate, 1, 2), Integer)

                    Dim gpsFlag As Char = recArray(4)
                    Select Case gpsFlag
                        Case "A"
                            '精度
                            .IsValideGpsInfo = EnumIsValideGps.高精度

                            ' A day beyond the month's end is replaced by today's day: "310213"
                            ' (31 February 2013) uses Now.Day; a month outside 1 to 12 makes
                            ' DaysInMonth throw, and the function returns Nothing.
                            If tday > Date.DaysInMonth(tYear, tmounth) Then
                                tday = Now.Day
                            End If

                            .MyRecDate = New Date(tYear, tmounth, tday, CType(Microsoft.VisualBasic.Mid(udpstr, 1, 2), Integer), CType(Microsoft.VisualBasic.Mid(udpstr, 3, 2), Integer), CType(Microsoft.VisualBasic.Mid(udpstr, 5, 2), Integer))
                            '+8
                            .MyRecDate = DateAdd(DateInterval.Hour, 8, .MyRecDate)
                            .MyRecDate = ModulePublicFunction.GetDate(.MyRecDate)
                        Case "V"
                            .IsValideGpsInfo = EnumIsValideGps.无效
                            .MyRecDate = Now
                    End Select
                    udpstr = Nothing
                    sdate = Nothing
                    tYear = Nothing : tmounth = Nothing : tday = Nothing
                    ' Longitude is field 7 and latitude field 5, both in the degrees-and-minutes
                    ' form GetLngLat expects.
                    GetLngLat(recArray(7), recArray(5), .MyRecLongtitude, .MyRecLatitude, "BatchForBasic")

                    Dim addSpeed1 As Integer
                    If recArray(9).Length = 0 Then
                        .MyRecSpeed = 0
                    Else
                        addSpeed1 = (recArray(9) * 1.852)
                        ' Speed is multiplied by 1.852, rounded to Integer and kept below 256: 150
                        ' gives 277.8, so 278, and 278 Mod 256 = 22.
                        .MyRecSpeed = addSpeed1 Mod 256

                        addSpeed1 = Nothing
                    End If
                    If recArray(10).Length = 0 Then
                        .MyRecAngel = 0
                    Else
                        .MyRecAngel = recArray(10)
                    End If

                    ' Only V1 frames carry the status field 12 that BatchForAlert decodes.
                    If t = ExtendErrType.BatchForV1 Then
                        BatchForAlert(recArray(12), sendmsg1, tId, ti, .IsLoadOn, .IsPowerOn)
                    End If
                End With
                Return sendmsg1
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchForBasic")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Converts degrees-and-minutes text to decimal degrees: "3112.3456" gives 31 degrees and
        ''' 12.3456 minutes, so 31 + 12.3456 / 60 = 31.20576; "12134.5678" gives 121 + 34.5678 / 60.
        ''' A conversion error is logged with src and leaves lng and lat unchanged.
        ''' </summary>
        Private Sub GetLngLat(ByVal jdStr As String, ByVal wdStr As String, ByRef lng As Single, ByRef lat As Single, ByVal src As String)
            Dim minnum_jd As Single '东经 jd 即经度
            Dim minnum_wd As Single '北纬 wd 即纬度
            Dim deg_jd, deg_wd As Integer
            Try
                '2013.8.5 如果输入电子围栏，缺省设定
                If jdStr.Length = 0 Then
                    jdStr = 0

                End If
                If wdStr.Length = 0 Then
                    wdStr = 0
                End If

                Dim wdStrF1 As Single = wdStr
                ' The \ operator on a Single converts it to Long before dividing, so 3112.3456
                ' becomes 3112 and then 31.
                deg_wd = wdStrF1 \ 100
                minnum_wd = wdStrF1 - (deg_wd * 100)
                lat = deg_wd + minnum_wd / 60

                Dim jdstr1 As Single = jdStr
                deg_jd = jdstr1 \ 100
                minnum_jd = jdstr1 - (deg_jd * 100)
                lng = deg_jd + minnum_jd / 60

                wdStrF1 = Nothing
                deg_wd = Nothing
                minnum_wd = Nothing
                jdstr1 = Nothing
                deg_jd = Nothing
                minnum_jd = Nothing

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, String.Format("GetLngLat,src{0}, jdStr{1}, wdStr{2}", src, jdStr, wdStr))
            End Try
        End Sub

        ''' <summary>
        ''' Scans from startIndex for the first byte equal to the character's code and returns its
        ''' index, or -1 when none is found, including when startIndex is at or past the end.
        ''' </summary>
        Public Function GetCharIndex(ByVal recBytes() As Byte, ByVal startIndex As Integer, ByVal c As Char) As Integer
            Dim i As Integer = startIndex
            While i < recBytes.Length
                If recBytes(i) = Asc(c) Then
                    Return i
                End If
                i += 1
            End While
            Return -1
        End Function

        ''' <summary>
        ''' Values are converted from single or double digits with Mid: "105100" gives cameraNo 1,
        ''' mapBlock 5, funNo 1 and imgNo 0. A non-digit throws to the caller.
        ''' </summary>
        Public Function GetPhotoFlag(ByVal s As String, ByRef cameraNo As Byte, ByRef mapBlock As Integer, ByRef funNo As Byte, ByRef imgNo As Byte) As Boolean
            '1 0 05 1 00）其中第一和第二位代表摄像头编号，第三位是分区编号码，第四位代表功能编号，第五位代表是否发送照片，第六位为结束字段代表照片的张数。
            If s.Length <> 6 Then
                Return False
            End If
            Dim mindex As Integer = 1
            cameraNo = Mid(s, mindex, 1)
            mindex += 1
            mapBlock = Mid(s, mindex, 2)
            mindex += 2
            funNo = Mid(s, mindex, 1)
            mindex += 1
            imgNo = Mid(s, mindex, 1)
            Return True
        End Function

        ''' <summary>
        ''' Returns the payload of an I9 packet: GetDataLen reads the length digits starting at byte
        ''' 29, and the payload is the len1 bytes after the comma that ends them. Example: "19" at
        ''' bytes 29-30 with the comma at 31 gives bytes 32 to 50. Nothing is returned when the
        ''' packet is shorter than the stated length.
        ''' </summary>
        Public Function GetMsgBytes(ByVal recBytes() As Byte) As System.Array
            Try
                Dim recBytesData() As Byte

                Dim len2 As Integer = 31
                Dim len1 As Integer = GetDataLen(recBytes, len2)
                ' len2 has been overwritten by GetDataLen with the comma position, so this checks
                ' that len1 bytes remain after it.
                If len1 > recBytes.Length - len2 - 1 Then
                    Return Nothing
                End If
                ReDim recBytesData(len1 - 1)
                Array.Copy(recBytes, len2 + 1, recBytesData, 0, len1)
                Return recBytesData
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMsgBytes")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Collects bytes from index 29 up to the first comma (byte 44) and returns them as an
        ''' integer; l receives the comma's index, or the packet length when there is none. Empty or
        ''' non-numeric digits throw inside Int, and the function returns 0.
        ''' </summary>
        Public Function GetDataLen(ByVal recBytes() As Byte, ByRef l As Integer) As Integer
            '2013.2.18
            Dim data As String = String.Empty
            Dim i As Integer = 29
            Try
                While i < recBytes.Length
                    If Not recBytes(i) = 44 Then
                        data &= Chr(recBytes(i))
                    Else
                        Exit While
                    End If
                    i += 1
                End While
                l = i
                Return Int(data)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDataLen")
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' Builds an alert position from an R9 reply and raises it as RecPosition with MyProtocolNo
        ''' RecAlert; dis goes into MyRemoteHostIP and alertFlag into MyRecBytesTotal. The time in
        ''' field 6 is shifted by 8 hours with a carry into the day from field 14.
        ''' </summary>
        Private Sub RecACKInfo(ByVal recarray() As String, ByVal dis As UInt64, ByVal alertFlag As Integer, ByVal tid As String, ByVal recBytes() As Byte)

            Dim tmphour As String
            Dim tmpmin, tmpsec, thour, tmin, tsec As String
            Dim hourint, minint, tsecint, secint, dayint, yearint, monthint As Integer

            Try
                Using sm1 = New ClassSendMsg
                    With sm1
                        .MyTerminalID = tid
                        tmphour = Microsoft.VisualBasic.Mid(recarray(6), 1, 2)
                        tmpmin = Microsoft.VisualBasic.Mid(recarray(6), 3, 2)
                        tmpsec = Microsoft.VisualBasic.Mid(recarray(6), 5, 2)
                        '时区处理
                        hourint = Convert.ToInt32(tmphour) + 8
                        minint = hourint Mod 24
                        tsecint = Convert.ToInt32(tmpmin)
                        secint = Convert.ToInt32(tmpsec)
                        thour = Microsoft.VisualBasic.Mid(recarray(14), 5, 2)
                        tmin = Microsoft.VisualBasic.Mid(recarray(14), 3, 2)
                        ' String plus Integer adds numerically, so the day from field 14 gains one
                        ' when the shifted hour passes 24. Example: "183000" and "150413" give
                        ' hour 26 Mod 24 = 2 and day 16, so 2013-04-16 02:30:00. A carry past the
                        ' month's last day makes New Date throw, and the alert is logged instead
                        ' of raised.
                        tsec = Microsoft.VisualBasic.Mid(recarray(14), 1, 2) + (hourint \ 24)
                        yearint = Convert.ToInt32(thour) + 2000
                        monthint = Convert.ToInt32(tmin)
                        dayint = Convert.ToInt32(tsec)
                        .MyRecDate = New Date(yearint, monthint, dayint, minint, tsecint, secint)
                        ' Latitude is field 8 and longitude field 10, read as Single and turned
                        ' back into text for GetLngLat.
                        Dim tmplat As Single = recarray(8)
                        Dim tmplong As Single = recarray(10)

                        GetLngLat(CType(tmplong, String), CType(tmplat, String), .MyRecLongtitude, .MyRecLatitude, "recAckInfo")
                        .IsValideGpsInfo = EnumIsValideGps.高精度
                        .MyRecSpeed = 0
                        .MyRecAngel = 0
                        .MyRemoteHostIP = dis
                        .MyRecBytesTotal = CType(alertFlag, UInt64)
                        .MyProtocolNo = AckInfo.RecAlert

                        RaiseEvent RecPosition(recBytes, recBytes, sm1)
                    End With
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "RecACKInfo")

            End Try
        End Sub

        ''' <summary>
        ''' The enum value is sent as its Byte number in an S16 command, so a member with value 3
        ''' ends the text with ",3#".
        ''' </summary>
        Private Sub SetDefaultTts(ByVal tId As String, ByVal controlWorld As EnumDefaultTtsContent, ByVal ti As TITCP)
            Try
                Dim CmdText As String = "*HQ," & (tId) & ",S16," & Now.ToString("hhmmss") & "," & CType(controlWorld, Byte) & "#"
                SendToTerminalByte(ti, CmdText)
                CmdText = Nothing
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetDefaultTts")
            End Try

        End Sub

        ''' <summary>
        ''' Raises the S90 vehicle number and SIM as a RecPosition with MyProtocolNo getVehicleInfo,
        ''' the vehicle number in MyRemoteHostIP and the SIM in MySendInfoSeq; the one-byte zero
        ''' array stands in for raw bytes.
        ''' </summary>
        Public Sub SendVehicleInfoToComm(ByVal tid As String, ByVal vno As String, ByVal sim As String)
            Try
                Using sm = New ClassSendMsg
                    sm.MyProtocolNo = AckInfo.getVehicleInfo
                    sm.MyRecDate = Now
                    sm.MyTerminalID = tid
                    sm.MyRemoteHostIP = vno
                    sm.MySendInfoSeq = sim
                    Dim recBytes(0) As Byte
                    RaiseEvent RecPosition(sm, recBytes, sm)

                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendVehicleInfoToComm")
            End Try
        End Sub

        ''' <summary>
        ''' Parses hex fields with BatchForV1Standard, then raises NeedUpdateTerminalManager with
        ''' the validity found, even when parsing failed, and raises RecPosition only when psm is
        ''' not Nothing. A Nothing tid does nothing.
        ''' </summary>
        Public Sub BatchForV59(ByVal tid As String, ByVal myrecArr() As String, ByVal itcp As TITCP, ByVal tmp() As Byte)
            Dim recV As Integer
            Dim isValide As EnumIsValideGps
            Try
                Using sm = New ClassSendMsg
                    If Not tid Is Nothing Then
                        '终端强行连到服务器时，itcp为nothing
                        recV = (Convert.ToByte(myrecArr(1), 16) * 255) + Convert.ToByte(myrecArr(2), 16)
                        Dim psm As ClassSendMsg = sm
                        BatchForV1Standard(myrecArr, tid, itcp, tmp, psm, isValide)
                        RaiseEvent NeedUpdateTerminalManager(myrecArr, tid, itcp, isValide)
                        If psm Is Nothing Then
                            Exit Sub
                        End If
                        RaiseEvent RecPosition(itcp, tmp, psm)

                    End If
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchForV59")
            End Try
        End Sub

        ''' <summary>
        ''' Parses hex fields with BatchForV1Standard and raises RecPosition when psm is not
        ''' Nothing, then raises NeedUpdateTerminalManager in either case. A Nothing tid does
        ''' nothing, and a conversion error in the fields read first is logged before any event is
        ''' raised.
        ''' </summary>
        Public Sub BatchForV58(ByVal tid As String, ByVal myRecArr() As String, ByVal entirePacket() As Byte, ByVal itcp As TITCP)
            Dim recV As Integer
            Dim isValide As EnumIsValideGps
            Dim speed As Single
            Dim direct As Byte
            Try
                Using sm = New ClassSendMsg
                    If Not tid Is Nothing Then
                        recV = CType(myRecArr(1) + myRecArr(2) + myRecArr(3) + myRecArr(4) + myRecArr(5), Integer)
                        recV = recV * 0.51444

                        direct = Convert.ToByte(myRecArr(21), 16)
                        speed = (Convert.ToByte(myRecArr(16), 16) / 2)
                        If (direct And &H1) = 1 Then
                            speed *= -1
                        End If
                        Dim psm As ClassSendMsg = sm
                        BatchForV1Standard(myRecArr, tid, itcp, entirePacket, psm, isValide)
                        If Not psm Is Nothing Then
                            RaiseEvent RecPosition(itcp, entirePacket, psm)
                        End If

                        RaiseEvent NeedUpdateTerminalManager(myRecArr, tid, itcp, isValide)
                        recV = Nothing
                        direct = Nothing
                        speed = Nothing
                    End If
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchForV58")
            End Try

        End Sub

    End Class
End Namespace
