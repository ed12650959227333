' Holds one position report with its extension items and converts it to and from the byte layout
' of a location message body. GetExtPosition reads the fixed 28-byte header into the inherited
' properties: alert, status, latitude, longitude, elevation, speed, angle and a 6-byte BCD time.
' It then hands the rest to BatchPositionExt, which walks the ID/length/body items recursively and
' fills the typed properties below. GetPositionFromClass goes the other way. Its extension part
' comes only from extInfoList, which the Add and AddExtPositionMsg overloads fill and parsing
' never touches, so a parsed instance writes back its header alone unless items are added.
Imports System.Runtime.InteropServices
Namespace GBPlatform
''' <summary>
''' 扩展型消息体定位数据中附加数据
''' </summary>
Public Class ClassGBExtPositionInfo
    Inherits ClassGBBasicPositionInfo
#Region "private field"


    ''' <summary>
    ''' Extension items waiting to be written by GetPositionFromClass, in the order they were added;
    ''' parsed values such as vMile never land here, so they are not re-emitted.
    ''' </summary>
    Private extInfoList As New List(Of ClassExtPositionInfoMsg)

    ''' <summary>
    ''' Only ever set to True, by the SD-card item in BatchPositionExt; nothing in this class clears
    ''' it, so once set it stays set for the life of the instance.
    ''' </summary>
    Private sdCardFullValue As Boolean

    Private sdCardFaultValue As Boolean

    ''' <summary>
    ''' The three acceleration fields receive the shake-sensor readings, but the air-conditioning
    ''' item also writes temperatures into them, so their meaning depends on which item came last.
    ''' </summary>
    Private accZValue As Double

    Private accYValue As Double

    Private accXValue As Double

    ''' <summary>
    ''' Written by both the percentage-weight item and the tonnage item; whichever comes later in
    ''' the body wins.
    ''' </summary>
    Private weightValue As Double

    Private presureValue As Double

    Private voltageValue As Double

    Private pOilValue As Double

    Private oOilValue As Double

    Private hoilValue As Double

    Private vmileValue As Double

    Private voilValue As UInt16

    Private vSpeedValue As UInt16

    ''' <summary>
    ''' Created up front so ToString and callers always get an object when no such item was parsed;
    ''' BatchPositionExt replaces each one only after its parser reports success.
    ''' </summary>
    Private OverSpeedExtendInfoValue As New ClassGBOverSpeedExtInfo
    Private regionRoadAlertValue As New ClassGBRegionRoadAlertExt
    Private roadDriveTimeAlertValue As New ClassGBRoadDriveTimeExt

    ''' <summary>
    ''' Replaced only when a base-station item parses completely; otherwise the previous object
    ''' stays.
    ''' </summary>
    Private locInfoValue As New ClassLocInfo

    ''' <summary>
    ''' Receives the fourth air-conditioning temperature, kept as text.
    ''' </summary>
    Private tempValue As String
#End Region

#Region "public mehtod"
    ''' <summary>
    ''' 获取扩展型消息体定位数据中附加数据
    ''' </summary>
    Public Function GetExtPosition(ByVal body As Byte(), ByVal sC As String, ByVal recBytes As Byte(), ByVal srcCmd As EnumGBMsgDefine, ByVal oriData As Byte()) As Boolean
        Try
            ' Header offsets: alert 0, status 4, latitude 8, longitude 12, elevation 16, speed 18,
            ' angle 20, time 22, extension items from 28; GetPositionFromClass writes the same
            ' layout.
            Dim startIndex As Integer = 0
            With Me
                Dim alert As New ClassGBPositionAlert
                ' An alert word that FromInt rejects aborts the whole parse with False before
                ' anything else is read.
                If (alert.FromInt(GetDWordFromByte(body, startIndex))) Then
                    .AlertFlag = alert
                Else
                    Return False
                End If
                startIndex += 4

                Dim Status As New ClassGBPositionStatus
                ' The status result is not checked, so a status word that fails to parse is still
                ' stored and parsing goes on.
                If (Status.GetPositionStatus(GetDWordFromByte(body, startIndex))) Then
                End If
                .Status = Status

                startIndex += 4
                .Lat = GetDWordFromByte(body, startIndex)
                startIndex += 4
                .Lng = GetDWordFromByte(body, startIndex)
                startIndex += 4
                .Elevation = GetWordFromByte(body, startIndex)
                startIndex += 2
                .Speed = GetWordFromByte(body, startIndex)
                startIndex += 2
                .Angle = GetWordFromByte(body, startIndex)
                startIndex += 2
                .DateBCD = GetDateBCDStr(body, 6, startIndex)
                '日期
                startIndex += 6
                ' Extension failures are swallowed inside BatchPositionExt, so a truncated tail
                ' still lets this method return True with whatever items came before the fault.
                BatchPositionExt(body, startIndex, recBytes, srcCmd, oriData)
                ' The SIM card number is not in the body; it comes from the caller.
                .SimCard = sC
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetExtPosition" & BitConverter.ToString(oriData))
        End Try
        Return False
    End Function

    Public Function GetPositionFromClass() As Array
        Try
            ' 28 bytes, exactly the fixed header; each extension item grows the array afterwards.
            Dim raw(27) As Byte

            Dim startIDx As Integer = 0
            Dim tArray() As Byte

            With Me
                ' Every step shares one Try, so a missing AlertFlag or Status, or any failed
                ' conversion, makes the call log and return Nothing instead of a partial array.
                tArray = ConvertInt32ToArray(.AlertFlag.ToInt)
                Array.Copy(tArray, 0, raw, startIDx, tArray.Length)
                startIDx += 4
                tArray = ConvertInt32ToArray(.Status.GetPositionStatus)
                Array.Copy(tArray, 0, raw, startIDx, tArray.Length)
                startIDx += 4
                ' CType to UInt32 is a checked conversion, so a negative or out-of-range
                ' coordinate throws and the call returns Nothing.
                tArray = ConvertInt32ToArray(CType(.Lat, System.UInt32))
                Array.Copy(tArray, 0, raw, startIDx, tArray.Length)
                startIDx += 4
                tArray = ConvertInt32ToArray(CType(.Lng, System.UInt32))
                Array.Copy(tArray, 0, raw, startIDx, tArray.Length)
                startIDx += 4
                tArray = ConvertShortToArray(.Elevation)
                Array.Copy(tArray, 0, raw, startIDx, tArray.Length)
                startIDx += 2
                tArray = ConvertShortToArray(.Speed)
                Array.Copy(tArray, 0, raw, startIDx, tArray.Length)
                startIDx += 2
                tArray = ConvertShortToArray(.Angle)
                Array.Copy(tArray, 0, raw, startIDx, tArray.Length)
                startIDx += 2
                ' The header leaves room for exactly 6 BCD bytes; a longer array makes Array.Copy
                ' throw and the call returns Nothing.
                tArray = GetBCDArray(.DateBCD)
                Array.Copy(tArray, 0, raw, startIDx, tArray.Length)
                startIDx += tArray.Length
                '扩展数据
                For Each item As ClassExtPositionInfoMsg In extInfoList
                    ' Each item adds 2 bytes (ID and length) plus its body; for example, a 4-byte
                    ' body grows raw from 28 to 34 bytes and moves startIDx from 28 to 34.
                    Array.Resize(raw, raw.Length + 2 + item.ExtInfoBody.Length)
                    raw(startIDx) = CType(item.ExtInfoID, Byte)
                    startIDx += 1
                    ' The stored length byte is written, but the copy uses the body's real size;
                    ' the AddExtPositionMsg overloads derive one from the other so they agree.
                    raw(startIDx) = item.ExtInfoLength
                    startIDx += 1
                    Array.Copy(item.ExtInfoBody, 0, raw, startIDx, item.ExtInfoBody.Length)
                    startIDx += item.ExtInfoBody.Length
                Next

            End With
            Return raw
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPositionFromClass")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 附加信息解析
    ''' </summary>
    Private Sub BatchPositionExt(ByVal body As Byte(), ByVal startIndex As Integer, ByVal recBytes As Byte(), ByVal srcCmd As EnumGBMsgDefine, ByVal oriData As Byte())
        ' Parses one ID/length/body item at startIndex and recurses for the next, stopping once
        ' startIndex reaches body.Length; recBytes, srcCmd and oriData are only passed along. The
        ' outer Catch silently ends the walk at the first unreadable item and keeps the values set
        ' so far.
        Try
            If (startIndex < body.Length) Then
                Dim iInfoID As EnumGBExtInfoIDEnum
                Dim iInfoLen As Byte
                Dim infoBody() As Byte

                iInfoID = CType(body(startIndex), EnumGBExtInfoIDEnum)

                ' A continuation item wraps a sub-package: a length byte, then that many bytes
                ' that are parsed as their own item list. For example, with length 6 the inner
                ' call walks those 6 bytes and the outer walk resumes 8 bytes after the ID.
                If (iInfoID = EnumGBExtInfoIDEnum.后续扩展) Then '0x00
                    '扩展数据子包如下
                    '子包长度
                    startIndex += 1
                    Dim sublen As Byte = body(startIndex)

                    '数据体字节数组
                    startIndex += 1

                    ' A length of 0 gives an empty array, so the inner call returns at once; a
                    ' length running past the end of body makes Array.Copy throw and ends the
                    ' walk.
                    Dim extBody(sublen - 1) As Byte
                    Array.Copy(body, startIndex, extBody, 0, extBody.Length)

                    BatchPositionExt(extBody, 0, recBytes, srcCmd, oriData)

                    startIndex += sublen
                    BatchPositionExt(body, startIndex, recBytes, srcCmd, oriData)
                    Return
                End If

                '扩展ID
                startIndex += 1
                '扩展长度
                iInfoLen = body(startIndex)
                '数据体
                startIndex += 1
                ' A zero length gives an empty body, so a case below that reads it throws and ends
                ' the walk; cases that read nothing just skip the item.
                ReDim infoBody(iInfoLen - 1)
                Array.Copy(body, startIndex, infoBody, 0, infoBody.Length)
                '下一个扩展ID地址
                startIndex += iInfoLen

                With Me
                    ' VB Case blocks do not fall through: each empty Case below consumes its item
                    ' and does nothing, and unknown IDs are skipped the same way by Case Else.
                    Select Case iInfoID
                        Case EnumGBExtInfoIDEnum.车表里程
                            .vMile = GetDWordFromByte(infoBody, 0)
                        Case EnumGBExtInfoIDEnum.车表油量
                            .VOil = GetWordFromByte(infoBody, 0)
                        Case EnumGBExtInfoIDEnum.速度
                            .VSpeed = GetWordFromByte(infoBody, 0)
                        Case EnumGBExtInfoIDEnum.百分比油耗
                            .POil = GetWordFromByte(infoBody, 0)
                        Case EnumGBExtInfoIDEnum.电量
                            ' The raw word is divided by 1000; for example, 12500 becomes 12.5.
                            .Voltage = GetWordFromByte(infoBody, 0) / 1000 '圣陆拉的单位0.01V。锐明单位0.1V
                        Case EnumGBExtInfoIDEnum.需要人工确认的事件
                        Case EnumGBExtInfoIDEnum.GNSS定位卫星数
                        Case EnumGBExtInfoIDEnum.IO状态位
                        Case EnumGBExtInfoIDEnum.扩展车辆信号状态位
                        Case EnumGBExtInfoIDEnum.模拟量
                        Case EnumGBExtInfoIDEnum.无线通信网络信号强度
                        Case EnumGBExtInfoIDEnum.BSJ油量
                            ' The last 4 bytes of the item are read as text; an item shorter than
                            ' 4 bytes gives a negative start. Numeric text becomes OOil, and
                            ' anything else sets OOil to 0.
                            Dim i As Integer = 0
                            '模拟量9-12字节为组合选项,4字节
                            i += 4
                            Dim tempStr As String
                            tempStr = GetStringFromByteArray(infoBody, infoBody.Length - i, i)
                            If (tempStr.Length > 0 And IsNumeric(tempStr)) Then
                                .OOil = CType(tempStr, Double)
                            Else
                                .OOil = 0

                            End If
                        Case EnumGBExtInfoIDEnum.有为油量
                            Dim startBodyP As Integer = 0
                            ' The first byte selects what the following 2-byte value means.
                            ' Selector 1 with 45 gives POil 450, and selector 3 with 456 gives
                            ' POil 45.6. Selector 2 with 125 gives 12.5, which CType rounds to
                            ' even, so VOil becomes 12. Selectors above 3 change nothing.
                            Dim OilIDs As Byte = infoBody(startBodyP)
                            startBodyP += 1
                            Dim OilStartBit As Double = GetWordFromByte(infoBody, startBodyP)
                            Select Case OilIDs
                                Case 0
                                    .OOil = OilStartBit
                                Case 1
                                    .POil = OilStartBit * 10
                                Case 2
                                    .VOil = CType(OilStartBit / 10, UInt16)
                                Case 3
                                    .POil = OilStartBit / 10
                                Case Else


                            End Select
                        Case EnumGBExtInfoIDEnum.震动传感数据
                            Dim startBodyP As Integer = 0
                            ' X, Y and Z are consecutive 2-byte readings at offsets 0, 2 and 4; an
                            ' item shorter than 6 bytes throws and ends the walk.
                            .AccX = GetAccNum(infoBody, startBodyP)
                            startBodyP += 2
                            .AccY = GetAccNum(infoBody, startBodyP)
                            startBodyP += 2
                            .AccZ = GetAccNum(infoBody, startBodyP)
                            startBodyP += 2
                        Case EnumGBExtInfoIDEnum.超速报警附加信息
                            Dim overSpeedExt As New ClassGBOverSpeedExtInfo
                            Dim ret = overSpeedExt.GetOverSpeedExtInfo(infoBody)
                            ' Only a successful parse replaces the property; otherwise the
                            ' previous object, at first the empty default, is kept.
                            If (ret) Then
                                .OverSpeedExtendInfo = overSpeedExt

                            End If
                        Case EnumGBExtInfoIDEnum.进出区域_路线报警附加信息
                            Dim rRA As New ClassGBRegionRoadAlertExt
                            Dim ret = rRA.FromBytes(infoBody)
                            If (ret) Then
                                .RegionRoadAlert = rRA
                            End If
                        Case EnumGBExtInfoIDEnum.路段行驶时间不足或过长附加信息
                            Dim drt As New ClassGBRoadDriveTimeExt
                            Dim ret = drt.GetRoadDriveTime(infoBody)
                            If (ret) Then
                                .RoadDriveTimeAlert = drt
                            End If
                        Case EnumGBExtInfoIDEnum.压力信息
                            ' The 4-byte value is divided by 10000; for example, 25000 becomes
                            ' 2.5.
                            .presure = GetDWordFromByte(infoBody, 0) / 10000
                        Case EnumGBExtInfoIDEnum.百分比重量信息
                            .weight = GetDWordFromByte(infoBody, 0) / 10000
                        Case EnumGBExtInfoIDEnum.重量信息吨
                            ' The tonnage item stores the 2-byte value in weight unscaled.
                            .weight = GetShortFromByteArray(infoBody, 0)
                        Case EnumGBExtInfoIDEnum.有为DVRSD卡检测
                            Dim i As Integer = 0
                            i = 2
                            ' Only the third byte of the item is examined, so the item must be at
                            ' least 3 bytes long.
                            Dim sdfb As Byte = infoBody(i)

                            ' Either 2-bit field equal to binary 10 sets the fault flag; for
                            ' example, 0x12 has low bits 10, so it marks a fault.
                            If (sdfb And &H3) = &H2 Then
                                '位0-1,01:存储器正常;  '10:存储器异常 
                                .sdCardFault = True
                            End If
                            If ((sdfb >> 2) And &H3) = &H2 Then
                                '位2-3,01:存储器正常; 10:存储器异常 
                                .sdCardFault = True
                            End If

                            ' The shift keeps bits 4 to 7, so any of them set marks the card full;
                            ' 0x12 shifted gives 1, so it is full as well. The next test covers
                            ' bits 5 to 7 and cannot add a case this one missed.
                            If (sdfb >> 4) <> &H0 Then
                                '位4-5,00:存储空间正常;  01:存储空间不足 
                                .sdCardFull = True
                            End If
                            If (sdfb >> 5) <> &H0 Then
                                '位4-5,00:存储空间正常;  01:存储空间不足 
                                .sdCardFull = True
                            End If
                        Case EnumGBExtInfoIDEnum.空调信息扩展
                            Dim i As Integer = 0
                            ' The first byte replaces LoadOnStatus on the Status object read from
                            ' the header; the four temperatures then overwrite any shake-sensor
                            ' values in AccX, AccY and AccZ.
                            .Status.LoadOnStatus = CType(infoBody(i), EnumLoadOnState)
                            '空调状态
                            i += 1
                            .AccX = GetTempNum(infoBody(i)) '回风温度
                            i += 1
                            .AccY = GetTempNum(infoBody(i)) '设定温度
                            i += 1
                            .AccZ = GetTempNum(infoBody(i)) '送风温度
                            i += 1
                            .temp = GetTempNum(infoBody(i)) '参考温度
                        Case EnumGBExtInfoIDEnum.锐明油量高度
                            Dim i As Integer = 0
                            ' The 4-byte value is divided by 10000; for example, 1234567 becomes
                            ' 123.4567.
                            .hoil = GetInt32FromByteArray(infoBody, 0)
                            .hoil = .hoil / 10000
                        Case EnumGBExtInfoIDEnum.基站信息

                            ' A malformed base-station item is dropped here without ending the
                            ' walk, and LocInfo keeps its previous object because it is replaced
                            ' only after every field has parsed.
                            Try
                                Dim mLocInfo As New ClassLocInfo
                                With mLocInfo
                                    ' Stamped with the local clock at parse time, not with a time
                                    ' from the message.
                                    .CurrentTime = Now()
                                    Dim startIndexBase As Integer = 0
                                    ' The MCC is read from 2 BCD bytes, then one network byte is
                                    ' cast to EnumChinaTelcom.
                                    .MCC = ConvertBcdToUInt(infoBody, startIndexBase, 2)
                                    startIndexBase += 2
                                    .mnc = CType(infoBody(startIndexBase), EnumChinaTelcom)
                                    startIndexBase += 1
                                    Dim llen As Integer = infoBody(startIndexBase)
                                    startIndexBase += 1
                                    ' Each of the two cell identifiers is a length byte followed
                                    ' by that many ASCII hex digits; length 4 with the text 1A2B
                                    ' gives 6699. Non-hex text or a value beyond Int32 throws, and
                                    ' the item is dropped.
                                    .ILocSub = Convert.ToInt32(System.Text.Encoding.ASCII.GetString(infoBody, startIndexBase, llen), 16)
                                    startIndexBase += llen
                                    llen = infoBody(startIndexBase)
                                    startIndexBase += 1
                                    .ILocCell = Convert.ToInt32(System.Text.Encoding.ASCII.GetString(infoBody, startIndexBase, llen), 16)

                                End With
                                .LocInfo = mLocInfo
                            Catch ex As Exception

                            End Try

                        Case Else


                    End Select
                End With
                ' One recursion level per item, so stack depth grows with the number of items in
                ' the body.
                BatchPositionExt(body, startIndex, recBytes, srcCmd, oriData)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' 获取时代锐明小数加速度计
    ''' </summary>
    Private Function GetAccNum(ByVal extBody() As Byte, ByVal i As Integer) As Double

        ' Decodes a 12-bit two's-complement reading from the low bits of a 2-byte value and scales
        ' it so that 2048 counts equal 8, which gives a range from -8 to just under 8 in steps of
        ' 1/256.
        Dim baseNum As Integer
        baseNum = GetShortFromByteArray(extBody, i) And &HFFF
        Dim tempBase As Byte = (baseNum >> 11) And &H1
        ' Bit 11 is the sign, and 4096 minus the value gives the magnitude. 0x800 gives -2048,
        ' that is -8.0, and 0xFFF gives -1, that is -0.00390625. A positive 0x400 gives 1024, that
        ' is 4.0.
        If (IIf(tempBase = 0, 1, -1) < 0) Then
            Dim base As Int16 = CType(&HFFF - baseNum + 1, Int16)

            baseNum = -base

        End If

        Return (baseNum / 2048.0) * 8
    End Function
    ''' <summary>
    ''' 添加扩展定位数据 扩展信息中的数值型
    ''' </summary>
    Public Sub Add(ByVal msgId As EnumGBExtInfoIDEnum, ByVal len As Integer, ByVal msg As Integer)
        ' A len of 4 writes msg as 4 bytes, and any other len writes 2 bytes. The CType
        ' conversions are checked, so a negative msg, a msg above 65535 in the 2-byte form, or a
        ' len above 255 throws; the error is logged and the item is not added.
        Try
            Dim pi As New ClassExtPositionInfoMsg
            With pi
                .ExtInfoID = msgId
                .ExtInfoLength = CType(len, Byte)
                Dim body(len - 1) As Byte
                If (len = 4) Then
                    body = ConvertInt32ToArray(CType(msg, UInt32))
                Else
                    body = ConvertShortToArray(CType(msg, UInt16))
                End If
                .ExtInfoBody = body
            End With
            extInfoList.Add(pi)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "add1")
        End Try
    End Sub

    ''' <summary>
    ''' The item is stored as given; GetPositionFromClass writes its stored length but copies its
    ''' body by actual size.
    ''' </summary>
    Public Sub Add(ByVal ei As ClassExtPositionInfoMsg)
        Try
            extInfoList.Add(ei)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "add2")
        End Try
    End Sub

    ''' <summary>
    ''' 添加超速报警附加信息
    ''' </summary>
    Public Sub AddExtPositionMsg(ByVal overSpeedAlert As ClassGBOverSpeedExtInfo)
        ' The body comes from the alert's own serializer and the length from that body. A Nothing
        ' body or one over 255 bytes throws; the error is logged and the item is left out.
        Try
            Dim pi As New ClassExtPositionInfoMsg
            With pi
                .ExtInfoID = EnumGBExtInfoIDEnum.超速报警附加信息
                .ExtInfoBody = overSpeedAlert.GetOverSpeedExtInfo()
                .ExtInfoLength = CType(.ExtInfoBody.Length, Byte)
            End With
            Me.Add(pi)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddExtPositionMsg")
        End Try
    End Sub

    ''' <summary>
    ''' 添加进出区域/路线报警附加信息
    ''' </summary>
    Public Sub AddExtPositionMsg(ByVal rRA As ClassGBRegionRoadAlertExt)
        Try
            ' Same pattern: the body comes from ToBytes, and a failure is logged without adding
            ' the item.
            Dim pi As New ClassExtPositionInfoMsg
            With pi
                .ExtInfoID = EnumGBExtInfoIDEnum.进出区域_路线报警附加信息
                .ExtInfoBody = rRA.ToBytes()
                .ExtInfoLength = CType(.ExtInfoBody.Length, Byte)
            End With
            Me.Add(pi)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddExtPositionMsg1")
        End Try
    End Sub

    ''' <summary>
    ''' 添加路段行驶时间不足或过长附加信息
    ''' </summary>
    Public Sub AddExtPositionMsg(ByVal driverTime As ClassGBRoadDriveTimeExt)
        Try
            ' Same pattern: the body comes from GetRoadDriveTime, and a failure is logged without
            ' adding the item.
            Dim pi As New ClassExtPositionInfoMsg
            With pi
                .ExtInfoID = EnumGBExtInfoIDEnum.路段行驶时间不足或过长附加信息
                .ExtInfoBody = driverTime.GetRoadDriveTime()
                .ExtInfoLength = CType(.ExtInfoBody.Length, Byte)
            End With
            Me.Add(pi)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddExtPositionMsg2")
        End Try
    End Sub

#End Region

#Region "Public Property"
    Public Property sdCardFull() As Boolean
        Get
            Return sdCardFullValue
        End Get
        Set(ByVal value As Boolean)
            sdCardFullValue = value
        End Set
    End Property

    Public Property sdCardFault() As Boolean
        Get
            Return sdCardFaultValue
        End Get
        Set(ByVal value As Boolean)
            sdCardFaultValue = value
        End Set
    End Property

    ''' <summary>
    ''' Besides Z acceleration, this receives the third air-conditioning temperature.
    ''' </summary>
    Public Property AccZ() As Double
        Get
            Return accZValue
        End Get
        Set(ByVal value As Double)
            accZValue = value
        End Set
    End Property

    Public Property AccY() As Double
        Get
            Return accYValue
        End Get
        Set(ByVal value As Double)
            accYValue = value
        End Set
    End Property

    Public Property AccX() As Double
        Get
            Return accXValue
        End Get
        Set(ByVal value As Double)
            accXValue = value
        End Set
    End Property

    Public Property weight() As Double
        Get
            Return weightValue
        End Get
        Set(ByVal value As Double)
            weightValue = value
        End Set
    End Property

    Public Property presure() As Double
        Get
            Return presureValue
        End Get
        Set(ByVal value As Double)
            presureValue = value
        End Set
    End Property

    ''' <summary>
    ''' 电量(有为)/存储器温度(锐明)
    ''' </summary>
    Public Property Voltage() As Double
        Get
            Return voltageValue
        End Get
        Set(ByVal value As Double)
            voltageValue = value
        End Set
    End Property

    ''' <summary>
    ''' Set raw by the percentage-fuel item and scaled by the selector-based fuel item, so its units
    ''' depend on the source.
    ''' </summary>
    Public Property POil() As Double
        Get
            Return pOilValue
        End Get
        Set(ByVal value As Double)
            pOilValue = value
        End Set
    End Property

    ''' <summary>
    ''' 油量
    ''' </summary>
    Public Property OOil() As Double
        Get
            ' Set from the text-based fuel item or from selector 0 of the selector-based fuel
            ' item.
            Return oOilValue
        End Get
        Set(ByVal value As Double)
            oOilValue = value
        End Set
    End Property

    ''' <summary>
    ''' 锐明油量高度
    ''' </summary>
    Public Property hoil() As Double
        Get
            Return hoilValue
        End Get
        Set(ByVal value As Double)
            hoilValue = value
        End Set
    End Property

    Public Property vMile() As Double
        Get
            Return vmileValue
        End Get
        Set(ByVal value As Double)
            vmileValue = value
        End Set
    End Property

    Public Property VOil() As UInt16
        Get
            Return voilValue
        End Get
        Set(ByVal value As UInt16)
            voilValue = value
        End Set
    End Property

    Public Property VSpeed() As UInt16
        Get
            Return vSpeedValue
        End Get
        Set(ByVal value As UInt16)
            vSpeedValue = value
        End Set
    End Property

    ''' <summary>
    ''' ToString calls ToString on this property and on the two alert properties below, so setting
    ''' any of them to Nothing makes ToString throw.
    ''' </summary>
    Public Property OverSpeedExtendInfo() As ClassGBOverSpeedExtInfo
        Get
            Return OverSpeedExtendInfoValue
        End Get
        Set(ByVal value As ClassGBOverSpeedExtInfo)
            OverSpeedExtendInfoValue = value
        End Set
    End Property

    ''' <summary>
    ''' 进出区域/路线报警
    ''' </summary>
    Public Property RegionRoadAlert() As ClassGBRegionRoadAlertExt
        Get
            Return regionRoadAlertValue
        End Get
        Set(ByVal value As ClassGBRegionRoadAlertExt)
            regionRoadAlertValue = value
        End Set
    End Property

    ''' <summary>
    ''' 路段行驶时间过长/不足报警
    ''' </summary>
    Public Property RoadDriveTimeAlert() As ClassGBRoadDriveTimeExt
        Get
            Return roadDriveTimeAlertValue
        End Get
        Set(ByVal value As ClassGBRoadDriveTimeExt)
            roadDriveTimeAlertValue = value
        End Set
    End Property


    ''' <summary>
    ''' 基站定位信息
    ''' </summary>
    Public Property LocInfo() As ClassLocInfo
        Get
            Return locInfoValue
        End Get
        Set(ByVal value As ClassLocInfo)
            locInfoValue = value
        End Set
    End Property

    Public Property temp() As String
        Get
            Return tempValue
        End Get
        Set(ByVal value As String)
            tempValue = value
        End Set
    End Property

    ''' <summary>
    ''' Joins the header values and then the extension values with commas in a fixed order; DateBCD
    ''' appears as stored text, and Angle, Elevation, Speed, VOil and VSpeed are printed as unsigned
    ''' integers.
    ''' </summary>
    Overrides Function ToString() As String
        With Me
            Return .AlertFlag.ToString & "," & CUInt(.Angle) & "," & .DateBCD & "," & CUInt(.Elevation) & "," & .Lat & "," & .Lng & "," & .SimCard & "," & CUInt(.Speed) & "," & .Status.ToString & "," & .OverSpeedExtendInfo.ToString & "," & .RegionRoadAlert.ToString & "," & .RoadDriveTimeAlert.ToString & "," & .RoadDriveTimeAlert.ToString & "," & .vMile & "," & CUInt(.VOil) & "," & CUInt(.VSpeed) & "," & .POil & "," & .Voltage & "," & .presure & "," & .weight & "," & .AccX & "," & .AccY & "," & .AccZ & "," & .OOil & "," & .hoil
        End With
    End Function
#End Region

End Class

End Namespace
