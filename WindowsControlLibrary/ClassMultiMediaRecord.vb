
''' <summary>
''' Holds one multimedia record together with the GPS position, load state and voltage it was taken
''' with, and turns it into a byte frame. FromSendmsg copies the position fields from a
''' ClassSendMsg. ToBytes then calls SmToAndroidUdp for the fixed 24-byte position frame and appends
''' the media type, the directory string and the two object IDs after it. Fields that FromSendmsg
''' does not touch must be set directly before ToBytes is called.
''' </summary>
Public Class ClassMultiMediaRecord
    Public Property sn As Integer
    ''' <summary>
    ''' Defaults to the construction time; FromSendmsg overwrites it with the message's record date.
    ''' </summary>
    Public Property recDate As DateTime = Now
    Public Property deviceType As EnumAccessDeviceType = EnumAccessDeviceType.未知
    Public Property userType As EnumClientUserType = EnumClientUserType.无
    Public Property dstObjectType As EnumDstObjectType = EnumDstObjectType.无
    Public Property dstObjectID As String
    Public Property srcObjectType As EnumDstObjectType
    Public Property srcObjectID As String
    Public Property multiMediaDir As String = ""
    Public Property multiMediaType As EnumMultiMediaType = EnumMultiMediaType.文字
    Public Property voltage As Decimal

    Public Property loadOn As EnumLoadOnState = EnumLoadOnState.未知
    Public Property angle As UShort
    Public Property isvalid As EnumIsValideGps = EnumIsValideGps.无效
    Public Property altitude As UShort
    Public Property speed As UShort
    Public Property lat As Decimal
    Public Property lng As Decimal

    ''' <summary>
    ''' Set to the construction time and never written into the frame that ToBytes builds.
    ''' </summary>
    Public Property createDate As DateTime = Now
    Public Property terminalid As String = ""
    Sub New()

    End Sub

    ''' <summary>
    ''' Copies only the position, speed, load, voltage, date and terminal fields; the IDs, object
    ''' types and media fields keep their current values.
    ''' </summary>
    Public Sub FromSendmsg(sm As ClassSendMsg)
        With sm
            Me.altitude = .altitude
            Me.angle = .MyRecAngel
            Me.isvalid = .IsValideGpsInfo
            Me.lat = .MyRecLatitude
            Me.lng = .MyRecLongtitude
            Me.loadOn = .IsLoadOn
            Me.recDate = .MyRecDate
            Me.speed = .MyRecSpeed
            Me.terminalid = .MyTerminalID
            Me.voltage = .voltage
        End With
    End Sub

    Public Function ToBytes() As Byte()
        Dim ResultBytes() As Byte = {}
        Dim Index As Integer
        Dim TempBytes() As Byte = {}

        ' The fixed position frame comes first, and Index starts at its end so the appended fields
        ' follow it.
        ResultBytes = SmToAndroidUdp()

        TempBytes = ConvertStringToArray(Me.multiMediaDir)
        Index = ResultBytes.Length

        ' Grows the array by two bytes plus the directory length. For a 24-byte frame and a 5-byte
        ' directory, the upper bound becomes 30: the type goes to index 24, the length to 25, and
        ' the directory to 26 through 30.
        ReDim Preserve ResultBytes(2 + TempBytes.Length + ResultBytes.Length - 1)

        ResultBytes(Index) = Me.multiMediaType
        Index = Index + 1
        ' The length prefix is a single byte, so it can hold lengths only up to 255.
        ResultBytes(Index) = TempBytes.Length
        Index = Index + 1
        Array.Copy(TempBytes, 0, ResultBytes, Index, TempBytes.Length)
        Index = Index + TempBytes.Length


        ' Each ID is written as a length byte followed by its bytes, but only when it converts to
        ' at least one byte; an absent ID adds nothing to the frame.
        TempBytes = ConvertStringToArray(Me.dstObjectID)
        If TempBytes.Length > 0 Then
            ReDim Preserve ResultBytes(ResultBytes.Length + 1 + TempBytes.Length - 1)
            ResultBytes(Index) = TempBytes.Length
            Index = Index + 1
            Array.Copy(TempBytes, 0, ResultBytes, Index, TempBytes.Length)
            Index = Index + TempBytes.Length
        End If

        TempBytes = ConvertStringToArray(Me.srcObjectID)
        If TempBytes.Length > 0 Then
            ReDim Preserve ResultBytes(ResultBytes.Length + 1 + TempBytes.Length - 1)
            ResultBytes(Index) = TempBytes.Length
            Index = Index + 1
            Array.Copy(TempBytes, 0, ResultBytes, Index, TempBytes.Length)
            Index = Index + TempBytes.Length
        End If

        Return ResultBytes
    End Function

    Public Function SmToAndroidUdp() As Byte()
        ' Upper bound 23 gives a fixed 24-byte frame, which the fields below fill in order.
        Dim ResultBytes(23) As Byte '数据帧
        Dim Index As Integer = 0
        Dim TempBytes() As Byte = {}
        TempBytes = ConvertDateToBcdFullYear(recDate)
        Array.Copy(TempBytes, 0, ResultBytes, Index, TempBytes.Length)
        Index = Index + TempBytes.Length
        ' Coordinates are sent as whole numbers of hundred-thousandths of a degree, so a longitude
        ' of 116.39712 becomes 11639712.
        TempBytes = ConvertInt32ToArray(Me.lng * 100000.0)
        Array.Copy(TempBytes, 0, ResultBytes, Index, TempBytes.Length)
        Index = Index + TempBytes.Length
        TempBytes = ConvertInt32ToArray(Me.lat * 100000.0)
        Array.Copy(TempBytes, 0, ResultBytes, Index, TempBytes.Length)
        Index = Index + TempBytes.Length
        ' Speed and altitude are scaled by ten, so a speed of 60 is sent as 600.
        TempBytes = ConvertShortToArray(Me.speed * 10)
        Array.Copy(TempBytes, 0, ResultBytes, Index, TempBytes.Length)
        Index = Index + TempBytes.Length
        TempBytes = ConvertShortToArray(Me.altitude * 10)
        Array.Copy(TempBytes, 0, ResultBytes, Index, TempBytes.Length)
        Index = Index + TempBytes.Length
        ' The GPS-valid flag, and below it the load state, are each written as one byte taken from
        ' their enum values.
        ResultBytes(Index) = Me.isvalid
        Index = Index + 1
        TempBytes = ConvertShortToArray(Me.angle)
        Array.Copy(TempBytes, 0, ResultBytes, Index, TempBytes.Length)
        Index = Index + TempBytes.Length
        ResultBytes(Index) = Me.loadOn
        Index = Index + 1
        ' Voltage goes in one byte of hundredths of a volt, as BatchPosition reads it back, so
        ' anything from 2.55 V up is sent as 255.
        ResultBytes(Index) = Math.Min(Me.voltage * 100, 255)
        Index = Index + TempBytes.Length
        Return ResultBytes
    End Function

End Class
