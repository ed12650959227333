''' <summary>
''' Holds one vehicle's latest monitoring state, adding display properties on top of the position
''' fields inherited from ClassSendMsg. State arrives in two ways: FromSendMsg copies it from
''' another message, and the two GetVehicleFromStr overloads parse a split text record. Those
''' overloads resolve the terminal ID in field 3 to a ClassVehicleInfo, one through a list lookup
''' and one through a Hashtable. ToSendMsg copies the position fields back into a new ClassSendMsg.
''' ToStringForToolTip combines this state with the vehicle's driver details into multi-line tooltip
''' text.
''' </summary>
Public Class ClassMonitor
    Inherits ClassSendMsg

    ''' <summary>
    ''' Always returns True. A null sm throws on its first access, before any field of this object
    ''' changes.
    ''' </summary>
    Public Function FromSendMsg(sm As ClassSendMsg) As Boolean
        With Me

            .FangXiang = GetFangXiang(sm.MyRecAngel)
            ' IsPowerOn and IsValideGpsInfo pass through CByte and are stored as decimal text in
            ' the string properties, which ToSendMsg later parses back.
            .IsPowerOnstr = CByte(sm.IsPowerOn)
            .IsValideStr = CByte(sm.IsValideGpsInfo)
            .MyRecAngel = sm.MyRecAngel
            .MyRecInterval = sm.MyRecInterval
            .IsLoadOn = sm.IsLoadOn
            ' IsOnline becomes True whatever the source holds.
            .IsOnline = True
            .MyRecDate = sm.MyRecDate
            .MyRecSpeed = sm.MyRecSpeed
            .IsValideGpsInfo = sm.IsValideGpsInfo
            .MyRecLongtitude = sm.MyRecLongtitude
            .MyRecLatitude = sm.MyRecLatitude
            .altitude = sm.altitude
            .Vno = sm.Vno
            .MyTerminalID = sm.MyTerminalID
            ' MyRecDate is assigned a second time here, so the stored date is sm.SystemTime and
            ' the earlier copy of sm.MyRecDate is overwritten.
            .MyRecDate = sm.SystemTime
            .MyRemoteHostIP = sm.MyRemoteHostIP
            .MyRemotePort = sm.MyRemotePort
        End With
        Return True
    End Function
    ''' <summary>
    ''' The new message carries neither IsOnline, FangXiang nor the other display properties. Both
    ''' its MyRecDate and its SystemTime take this object's MyRecDate.
    ''' </summary>
    Public Function ToSendMsg() As ClassSendMsg
        Dim sm As New ClassSendMsg
        With Me
            ' IsPowerOnstr must hold text that converts to Byte, such as what FromSendMsg stores,
            ' or CByte throws.
            sm.IsPowerOn = CByte(.IsPowerOnstr)
            sm.MyRecAngel = .MyRecAngel
            sm.MyRecInterval = .MyRecInterval
            sm.IsLoadOn = .IsLoadOn
            sm.MyRecDate = .MyRecDate
            sm.MyRecSpeed = .MyRecSpeed
            sm.IsValideGpsInfo = .IsValideGpsInfo
            sm.MyRecLongtitude = .MyRecLongtitude
            sm.MyRecLatitude = .MyRecLatitude
            sm.altitude = .altitude
            sm.Vno = .Vno
            sm.MyTerminalID = .MyTerminalID
            sm.SystemTime = .MyRecDate
            sm.MyRemoteHostIP = .MyRemoteHostIP
            sm.MyRemotePort = .MyRemotePort
        End With
        Return sm
    End Function

    Public Function GetVehicleFromStr(ByVal myStr() As String, ByVal vehicleList As List(Of ClassVehicleInfo)) As Boolean
        Try
            ' Fields used: 2 host IP, 3 terminal ID, 5 date, 6 longitude, 7 latitude, 8 speed, 9
            ' angle, 10 GPS valid, 11 interval, 12 load state, 13 online, 14 port. Fewer than 15
            ' elements throws, which is caught and returns False.
            Dim vi As ClassVehicleInfo = GetVehicleInfoByTId(myStr(3), vehicleList)
            ' An unknown terminal ID returns False before anything on this object is changed.
            If vi Is Nothing Then
                Return False
            End If
            Dim VNO As String = vi.VehicleNO

            Dim tmpLac As Single, tmpLng As Single
            Dim recDate As Date, tmpSpeed As Byte
            Dim tmpAngel As Short
            Dim tmpValideStr As Boolean
            Dim tmpRecInterVal As Integer
            Dim tmpPowerOn As Boolean, tmpIsOnline As Boolean

            ' A date that fails to parse falls back to the local current time instead of rejecting
            ' the record.
            If IsDate(myStr(5)) Then
                recDate = CDate(myStr(5))
            Else
                recDate = Now
            End If
            ' These are implicit conversions from text. Non-numeric text, or a value out of range
            ' such as a speed of "300" against Byte's 0 to 255, throws and is caught, so the
            ' method returns False.
            tmpLng = myStr(6)
            tmpLac = myStr(7)
            tmpSpeed = myStr(8)
            tmpAngel = myStr(9)
            tmpValideStr = myStr(10)
            tmpRecInterVal = myStr(11)
            tmpPowerOn = myStr(12)
            tmpIsOnline = myStr(13)

            With Me
                .Vno = VNO
                .MyRecSpeed = tmpSpeed
                ' VB's Mod keeps the sign of the dividend: 370 gives 10, 720 gives 0, and -30
                ' stays -30.
                .MyRecAngel = tmpAngel Mod 360
                .MyRecLongtitude = tmpLng
                .MyRecLatitude = tmpLac
                .MyRecDate = recDate
                ' CByte of a Boolean gives 255 for True and 0 for False in VB.
                .IsValideGpsInfo = CByte(tmpValideStr)
                .MyRecInterval = tmpRecInterVal
                .IsLoadOn = CByte(myStr(12))
                .IsOnline = tmpIsOnline
                .MyRemoteHostIP = myStr(2)
                ' The port is converted after the earlier fields are already assigned, so a bad
                ' port string leaves this object partly updated while the method returns False.
                .MyRemotePort = CInt(myStr(14))
            End With
            Return True
        Catch ex As Exception
            ' The exception is logged at Critical level and execution falls through to return
            ' False.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleFromStr")
        End Try
        Return False

    End Function
    ''' <summary>
    ''' Parses the same way as the list overload, but uses field 3 directly as the Hashtable key, so
    ''' it must equal the stored key exactly. A missing key yields Nothing and returns False. A
    ''' stored value that is not a ClassVehicleInfo fails the implicit cast and is caught.
    ''' </summary>
    Public Function GetVehicleFromStr(ByVal myStr() As String, ByVal vehicleList As Hashtable) As Boolean
        Try
            Dim vi As ClassVehicleInfo = vehicleList(myStr(3))
            If vi Is Nothing Then
                Return False
            End If
            Dim VNO As String = vi.VehicleNO

            Dim tmpLac As Single, tmpLng As Single
            Dim recDate As Date, tmpSpeed As Byte
            Dim tmpAngel As Short
            Dim tmpValideStr As Boolean
            Dim tmpRecInterVal As Integer
            Dim tmpPowerOn As Boolean, tmpIsOnline As Boolean

            If IsDate(myStr(5)) Then
                recDate = CDate(myStr(5))
            Else
                recDate = Now
            End If
            tmpLng = myStr(6)
            tmpLac = myStr(7)
            tmpSpeed = myStr(8)
            tmpAngel = myStr(9)
            tmpValideStr = myStr(10)
            tmpRecInterVal = myStr(11)
            tmpPowerOn = myStr(12)
            tmpIsOnline = myStr(13)

            With Me
                .Vno = VNO
                .MyRecSpeed = tmpSpeed
                .MyRecAngel = tmpAngel Mod 360
                .MyRecLongtitude = tmpLng
                .MyRecLatitude = tmpLac
                .MyRecDate = recDate
                .IsValideGpsInfo = CByte(tmpValideStr)
                .MyRecInterval = tmpRecInterVal
                .IsLoadOn = CByte(myStr(12))
                .IsOnline = tmpIsOnline
                .MyRemoteHostIP = myStr(2)
                .MyRemotePort = CInt(myStr(14))
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleFromStr")
        End Try
        Return False

    End Function

    Private recNowValue As Boolean
    Property RecNow() As Boolean
        Get
            Return recNowValue
        End Get
        Set(value As Boolean)
            recNowValue = value
        End Set
    End Property

    Private groupNameValue As String
    ''' <summary>
    ''' GroupName, Addr and ExtendInfo appear in the tooltip, but no method in this class fills
    ''' them, so callers set them.
    ''' </summary>
    Property GroupName() As String
        Get
            Return groupNameValue
        End Get
        Set(value As String)
            groupNameValue = value
        End Set
    End Property
    Private _endSerVerTime As String
    Property endSerVerTime() As String
        Get
            Return (_endSerVerTime)
        End Get
        Set(value As String)
            _endSerVerTime = value
        End Set
    End Property
    Private addrValue As String
    Property Addr() As String
        Get
            Return addrValue
        End Get
        Set(value As String)
            addrValue = value
        End Set
    End Property

    Private isValideStrValue As String
    ''' <summary>
    ''' Holds the Byte text copied by FromSendMsg. GetVehicleFromStr updates IsValideGpsInfo without
    ''' refreshing this text.
    ''' </summary>
    Property IsValideStr() As String
        Get
            Return isValideStrValue
        End Get
        Set(value As String)
            isValideStrValue = value
        End Set
    End Property
    Private isPowerOnStrValue As String
    ''' <summary>
    ''' Read back by ToSendMsg and shown as the ignition value in the tooltip.
    ''' </summary>
    Property IsPowerOnstr() As String
        Get
            Return isPowerOnStrValue
        End Get
        Set(value As String)
            isPowerOnStrValue = value
        End Set
    End Property
    Private extendInfoValue As String
    Property ExtendInfo() As String
        Get
            Return extendInfoValue
        End Get
        Set(value As String)
            extendInfoValue = value
        End Set
    End Property


    Private fangxiangValue As String
    ''' <summary>
    ''' Set from GetFangXiang of the angle in FromSendMsg only. GetVehicleFromStr changes the angle
    ''' without updating this value.
    ''' </summary>
    Property FangXiang() As String
        Get
            Return fangxiangValue
        End Get
        Set(value As String)
            fangxiangValue = value
        End Set
    End Property

    Private isOnlineValue As Boolean
    ''' <summary>
    ''' FromSendMsg forces this to True, while GetVehicleFromStr takes it from field 13.
    ''' </summary>
    Property IsOnline() As Boolean
        Get
            Return isOnlineValue
        End Get
        Set(value As Boolean)
            isOnlineValue = value
        End Set
    End Property
    Private IsAlertValue As Boolean
    Property IsAlert() As Boolean
        Get
            Return (IsAlertValue)
        End Get
        Set(value As Boolean)
            IsAlertValue = value
        End Set
    End Property

    Private AlertBeginTimeValue As DateTime
    Property AlertBeginTime() As DateTime
        Get
            Return (AlertBeginTimeValue)
        End Get
        Set(value As DateTime)
            AlertBeginTimeValue = value
        End Set
    End Property
    ''' <summary>
    ''' vi supplies the driver name and phone. A null vi throws NullReferenceException, which is not
    ''' caught here.
    ''' </summary>
    Public Function ToStringForToolTip(ByVal vi As ClassVehicleInfo) As String
        With Me
            Dim fmt As String = "车牌号:{0},驾驶员:{1}组名:{2},电话:{3}日期:{4}车速:{5}, 点火:{6},加载:{7}扩展信息:{8}地址:{9}"
            ' The ten values fill placeholders {0} to {9} in order. A line break is appended after
            ' the driver name, the phone, the date, the load value and the extended info, so the
            ' tooltip is split into six lines.
            Dim args() As Object = _
                {.Vno, vi.FirstUserName & vbCrLf, .GroupName, vi.FirstUserPhone & vbCrLf, CStr(.MyRecDate) & vbCrLf, _
                 .MyRecSpeed, .IsPowerOnstr, CByte(.IsLoadOn) & vbCrLf, .ExtendInfo & vbCrLf, .Addr}
            Return String.Format(fmt, args)
        End With

    End Function

End Class
