' Holds one position and status record (terminal ID, time, coordinates, speed, heading, GPS
' validity, load and power states, sensor values) and converts it between text and binary forms.
' FromStr parses the comma-separated ToString output back by position, and FromArrayForExtend does
' the same for ToStringForExtend, so each writer and its reader must keep the same field order.
' The other To methods build one-way strings or packets, and four of them shift MyRecDate back 8
' hours first. Binary packets are built by copying helper output into fixed-size arrays at an
' advancing offset. VehicleSN has no storage of its own and shares MyRecBytesTotal, which matters
' wherever both are assigned, and ISerializable support writes and reads the same key names.
Imports System.Runtime.Serialization
<Serializable()> _
Public Class ClassSendMsg
    Implements IDisposable, ISerializable

    ''' <summary>
    ''' Both timestamps start at the current local time, so a fresh record never carries
    ''' Date.MinValue. Voltage starts at zero.
    ''' </summary>
    Public Sub New()

        SystemTime = Now
        MyRecDate = Now

        voltage = 0

    End Sub
#Region ".toAndroidUdp"
    ''' <summary>
    ''' Packs the record into a 25-byte packet in this order: date, longitude and latitude as
    ''' integers of 1/100000 degree, speed and altitude in tenths, the GPS validity byte, heading,
    ''' load byte and voltage in hundredths. Example: longitude 116.03612 is sent as 11603612 and a
    ''' voltage of 12.5 as 1250.
    ''' </summary>
    Public Function ToAndroidUdp() As Byte()

        ' The buffer is 25 bytes. index advances by each piece's own length, so pieces are packed
        ' back to back and must total at most 25 bytes; any bytes left unfilled stay zero.
        Dim ms(24) As Byte
        Dim index = 0

        Dim myBytes() As Byte = {}


        myBytes = ConvertDateToBcdFullYear(MyRecDate)
        Array.Copy(myBytes, 0, ms, index, myBytes.Length)
        index += myBytes.Length

        myBytes = ConvertInt32ToArray(MyRecLongtitude * 100000.0)
        Array.Copy(myBytes, 0, ms, index, myBytes.Length)
        index += myBytes.Length

        myBytes = ConvertInt32ToArray(MyRecLatitude * 100000.0)
        Array.Copy(myBytes, 0, ms, index, myBytes.Length)
        index += myBytes.Length

        myBytes = ConvertShortToArray(MyRecSpeed * 10)
        Array.Copy(myBytes, 0, ms, index, myBytes.Length)
        index += myBytes.Length

        myBytes = ConvertShortToArray(altitude * 10)
        Array.Copy(myBytes, 0, ms, index, myBytes.Length)
        index += myBytes.Length

        ' The validity and load states each take a single byte holding the enum's numeric value.
        ms(index) = IsValideGpsInfo
        index += 1

        myBytes = ConvertShortToArray(MyRecAngel)
        Array.Copy(myBytes, 0, ms, index, myBytes.Length)
        index += myBytes.Length

        ms(index) = IsLoadOn
        index += 1


        myBytes = ConvertShortToArray(voltage * 100)
        Array.Copy(myBytes, 0, ms, index, myBytes.Length)

        index += myBytes.Length

        Return ms

    End Function
#End Region
    ''' <summary>
    ''' One-line summary for logs: terminal ID, longitude and latitude to 5 decimals, and the record
    ''' date in the current culture's default format.
    ''' </summary>
    Public Function ToShortStr() As String

        Return String.Format("tid:{0},lng:{1},lat:{2},date:{3}", MyTerminalID, MyRecLongtitude.ToString("f5"), MyRecLatitude.ToString("f5"), MyRecDate)

    End Function

    ''' <summary>
    ''' Rebuilds a record from the pairs GetObjectData writes. Every key read here must be present
    ''' or SerializationInfo throws, so a field added on one side must be added on the other.
    ''' AccPowerOnCount and AccPowerOffCount are not among the keys and come back as zero.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)

        If info Is Nothing Then
            Throw New System.ArgumentNullException("info")
        End If

        With Me
            .altitude = info.GetValue("altitude", GetType(UInt16))
            .CurAccStateTime = info.GetValue("CurAccStateTime", GetType(Double))
            .CurLoadOnTime = info.GetValue("CurLoadOnTime", GetType(Double))
            .DataUsage = info.GetValue("DataUsage", GetType(Double))
            .Distance = info.GetValue("Distance", GetType(Double))
            .IsLoadOn = info.GetValue("IsLoadOn", GetType(Byte))
            .IsPowerOn = info.GetValue("IsPowerOn", GetType(Byte))
            .IsValideGpsInfo = info.GetValue("IsValideGpsInfo", GetType(Byte))
            .LastAccStateTime = info.GetValue("LastAccStateTime", GetType(Double))
            .LastLoadOnState = info.GetValue("LastLoadOnState", GetType(Byte))
            .LastLoadOnTime = info.GetValue("LastLoadOnTime", GetType(Double))
            .MyProtocolNo = info.GetValue("MyProtocolNo", GetType(Int32))
            .MyRecAngel = info.GetValue("MyRecAngel", GetType(Int16))
            .MyRecBytesTotal = info.GetValue("MyRecBytesTotal", GetType(UInt64))
            ' The date is read with GetString, which turns a stored DateTime into text through the
            ' formatter's converter. Text that DateTime.TryParse rejects goes to
            ' ConvertJsonDateToDateStr instead.
            Dim tmps = info.GetString("MyRecDate")
            If DateTime.TryParse(tmps, .MyRecDate) = False Then
                .MyRecDate = ConvertJsonDateToDateStr(tmps)
            End If
            .MyRecInterval = info.GetValue("MyRecInterval", GetType(Int32))
            .MyRecLatitude = info.GetValue("MyRecLatitude", GetType(Single))
            .MyRecLongtitude = info.GetValue("MyRecLongtitude", GetType(Single))
            .MyRecSpeed = info.GetValue("MyRecSpeed", GetType(Byte))
            .MyRemoteHostIP = info.GetValue("MyRemoteHostIP", GetType(String))
            .MyRemotePort = info.GetValue("MyRemotePort", GetType(Int32))
            .MySendInfoSeq = info.GetValue("MySendInfoSeq", GetType(String))
            .MyTerminalID = info.GetValue("MyTerminalID", GetType(String))
            .Oil = info.GetValue("Oil", GetType(Single))
            tmps = info.GetString("SystemTime")
            If DateTime.TryParse(tmps, .SystemTime) = False Then
                .SystemTime = ConvertJsonDateToDateStr(tmps)
            End If
            .Tag = info.GetValue("Tag", GetType(Object))
            .temp = info.GetValue("temp", GetType(Single))
            ' VehicleSN's setter writes MyRecBytesTotal, so this line runs after MyRecBytesTotal
            ' is read and its value is the one that stays. A stored -1 leaves MyRecBytesTotal at
            ' 4294967295.
            .VehicleSN = info.GetValue("VehicleSN", GetType(Int32))
            .Vno = info.GetValue("Vno", GetType(String))
            .voltage = info.GetValue("voltage", GetType(Decimal))
            .presure = info.GetValue("presure", GetType(Double))
            .weight = info.GetValue("weight", GetType(Double))
            .AccX = info.GetValue("AccX", GetType(Double))
            .AccY = info.GetValue("AccY", GetType(Double))
            .AccZ = info.GetValue("AccZ", GetType(Double))
            .ps1 = info.GetValue("ps1", GetType(Byte))
            .ps2 = info.GetValue("ps2", GetType(Byte))
            .ps3 = info.GetValue("ps3", GetType(Byte))
            .ps4 = info.GetValue("ps4", GetType(Byte))
            .pd1 = info.GetValue("pd1", GetType(Double))
            .pd2 = info.GetValue("pd2", GetType(Double))
            .pd3 = info.GetValue("pd3", GetType(Double))
            .pd4 = info.GetValue("pd4", GetType(Double))

            .driverWorkInfo = info.GetValue("driverWorkInfo", GetType(String))

        End With

    End Sub

    ''' <summary>
    ''' Writes each serialized field under the key name the protected constructor reads. The
    ''' LinkDemand limits direct callers to code holding the serialization-formatter permission.
    ''' MyRecDate and SystemTime go in as DateTime values and are read back as strings.
    ''' </summary>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
    Public Overridable Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        If info Is Nothing Then
            Throw New System.ArgumentNullException("info")
        End If

        With Me
            info.AddValue("altitude", .altitude)
            info.AddValue("CurAccStateTime", .CurAccStateTime)
            info.AddValue("CurLoadOnTime", .CurLoadOnTime)
            info.AddValue("DataUsage", .DataUsage)
            info.AddValue("Distance", .Distance)
            info.AddValue("IsLoadOn", .IsLoadOn)
            info.AddValue("IsPowerOn", .IsPowerOn)
            info.AddValue("IsValideGpsInfo", .IsValideGpsInfo)
            info.AddValue("LastAccStateTime", .LastAccStateTime)
            info.AddValue("LastLoadOnState", .LastLoadOnState)
            info.AddValue("LastLoadOnTime", .LastLoadOnTime)
            info.AddValue("MyProtocolNo", .MyProtocolNo)
            info.AddValue("MyRecAngel", .MyRecAngel)
            info.AddValue("MyRecBytesTotal", .MyRecBytesTotal)
            info.AddValue("MyRecDate", .MyRecDate)
            info.AddValue("MyRecInterval", .MyRecInterval)
            info.AddValue("MyRecLatitude", .MyRecLatitude)
            info.AddValue("MyRecLongtitude", .MyRecLongtitude)
            info.AddValue("MyRecSpeed", .MyRecSpeed)
            info.AddValue("MyRemoteHostIP", .MyRemoteHostIP)
            info.AddValue("MyRemotePort", .MyRemotePort)
            info.AddValue("MySendInfoSeq", .MySendInfoSeq)
            info.AddValue("MyTerminalID", .MyTerminalID)
            info.AddValue("Oil", .Oil)
            info.AddValue("SystemTime", .SystemTime)
            info.AddValue("Tag", .Tag)
            info.AddValue("temp", .temp)
            info.AddValue("VehicleSN", .VehicleSN)
            info.AddValue("Vno", .Vno)
            info.AddValue("voltage", .voltage)
            info.AddValue("presure", .presure)

            info.AddValue("weight", .weight)
            info.AddValue("AccX", .AccX)
            info.AddValue("AccY", .AccY)
            info.AddValue("AccZ", .AccZ)
            info.AddValue("ps1", .ps1)
            info.AddValue("ps2", .ps2)
            info.AddValue("ps3", .ps3)
            info.AddValue("ps4", .ps4)
            info.AddValue("pd1", .pd1)
            info.AddValue("pd2", .pd2)
            info.AddValue("pd3", .pd3)
            info.AddValue("pd4", .pd4)
            info.AddValue("driverWorkInfo", .driverWorkInfo)

        End With

    End Sub

    ''' <summary>
    ''' Shallow copy: value fields are duplicated, but Tag refers to the same object as in the
    ''' source.
    ''' </summary>
    Public Function MC() As ClassSendMsg

        Return MemberwiseClone()

    End Function
    ''' <summary>
    ''' Returns the same shallow copy as MC.
    ''' </summary>
    Public Function Clone() As ClassSendMsg

        Return MemberwiseClone()
    End Function

    ''' <summary>
    ''' driverWorkInfo travels as one comma-separated field just before Vno. A comma inside it would
    ''' push its tail into Vno when FromStr reads it back, and FromStr(String) removes any
    ''' semicolons.
    ''' </summary>
    Private driverWorkInfoValue As String
    Public Property driverWorkInfo() As String
        Get
            Return driverWorkInfoValue
        End Get
        Set(value As String)
            driverWorkInfoValue = value
        End Set
    End Property

    ''' <summary>
    ''' pd1 to pd4 travel with ps1 to ps4. FromStr reads the eight only when at least eight fields
    ''' remain, and FromArrayForExtend reads them as one group.
    ''' </summary>
    Private pd2Value As Double
    Public Property pd2() As Double
        Get
            Return pd2Value
        End Get
        Set(value As Double)
            pd2Value = value
        End Set
    End Property
    Private pd1Value As Double
    Public Property pd1() As Double
        Get
            Return pd1Value
        End Get
        Set(value As Double)
            pd1Value = value
        End Set
    End Property
    Private pd3Value As Double
    Public Property pd3() As Double
        Get
            Return pd3Value
        End Get
        Set(value As Double)
            pd3Value = value
        End Set
    End Property
    Private pd4Value As Double
    Public Property pd4() As Double
        Get
            Return pd4Value
        End Get
        Set(value As Double)
            pd4Value = value
        End Set
    End Property
    ''' <summary>
    ''' ps1 to ps4 are bytes. In FromStr, a text value outside 0 to 255 throws inside the
    ''' optional-field block, which stops the remaining optional fields but still returns True.
    ''' </summary>
    Private ps1Value As Byte
    Public Property ps1() As Byte
        Get
            Return ps1Value
        End Get
        Set(value As Byte)
            ps1Value = value
        End Set
    End Property

    Private ps2Value As Byte
    Public Property ps2() As Byte
        Get
            Return ps2Value
        End Get
        Set(value As Byte)
            ps2Value = value
        End Set
    End Property
    Private ps3Value As Byte
    Public Property ps3() As Byte
        Get
            Return ps3Value
        End Get
        Set(value As Byte)
            ps3Value = value
        End Set
    End Property
    Private ps4Value As Byte
    Public Property ps4() As Byte
        Get
            Return ps4Value
        End Get
        Set(value As Byte)
            ps4Value = value
        End Set
    End Property
    ''' <summary>
    ''' AccX, AccY and AccZ are read by FromStr only as part of the six-field group that starts with
    ''' Tag.
    ''' </summary>
    Private accZValue As Double
    Public Property AccZ() As Double
        Get
            Return accZValue
        End Get
        Set(value As Double)
            accZValue = value
        End Set
    End Property
    Private accYValue As Double
    Public Property AccY() As Double
        Get
            Return accYValue
        End Get
        Set(value As Double)
            accYValue = value
        End Set
    End Property

    Private accXValue As Double
    Public Property AccX() As Double
        Get
            Return accXValue
        End Get
        Set(value As Double)
            accXValue = value
        End Set
    End Property
    Private weightValue As Double
    Public Property weight() As Double
        Get
            Return weightValue
        End Get
        Set(value As Double)
            weightValue = value
        End Set
    End Property

    Public Property presure As Double
    ''' <summary>
    ''' The Nothing initializer is Date.MinValue, but both constructors replace it.
    ''' ToStringForExtend sends it and FromArrayForExtend reads it back by position.
    ''' </summary>
    Public Property SystemTime As Date = Nothing
    ''' <summary>
    ''' The text formats write this as a number (ToString narrows it to a Byte first), and FromStr
    ''' assigns it from the first field. GetFromClassDriverWorkLog puts a driver ID here.
    ''' </summary>
    Public Property MyProtocolNo As AckInfo
    ''' <summary>
    ''' An empty Vno makes ToStringForExtend return an empty string and stops FromArrayForExtend
    ''' before voltage.
    ''' </summary>
    Public Property Vno As String
    ''' <summary>
    ''' Distance divided by 1000 to two decimals: 1500 gives 1.50, with the current culture's
    ''' decimal separator.
    ''' </summary>
    Public ReadOnly Property CurrentDistanceStr As String
        Get
            Return (Distance / 1000).ToString("f2")
        End Get
    End Property
    ''' <summary>
    ''' Two decimals here, while the wire strings use four.
    ''' </summary>
    Public ReadOnly Property CurrentOilStr As String
        Get
            Return Oil.ToString("f2")
        End Get
    End Property
    ''' <summary>
    ''' VehicleSN has no storage of its own and reads and writes MyRecBytesTotal. The two always
    ''' hold the same value, a negative VehicleSN being kept as its unsigned 32-bit form, so
    ''' anything that sets one (FromStr, FromArrayForExtend, GetFromClassDriverWorkLog) changes
    ''' the other.
    ''' </summary>
    Public Property VehicleSN As Integer
        Get
            ' Values from 2^31 to 2^32-1 map back to negatives: 4294967295 gives 4294967295 -
            ' 4294967296 = -1, and 2147483648 gives -2147483648.
            If MyRecBytesTotal > Integer.MaxValue AndAlso MyRecBytesTotal <= UInteger.MaxValue Then
                Return CInt(CLng(MyRecBytesTotal) - 4294967296L)
            End If
            Return MyRecBytesTotal
        End Get
        Set(value As Integer)
            ' Keeps the low 32 bits as an unsigned number: -1 becomes 4294967295 and 100 stays
            ' 100.
            MyRecBytesTotal = CULng(CLng(value) And &HFFFFFFFFL)
        End Set
    End Property
    ''' <summary>
    ''' Second field of the ToString family. GetFromClassDriverWorkLog stores a work state in it,
    ''' and GetOilLiuLiangJi divides it by 1000 into POilC.
    ''' </summary>
    Public Property MyRecBytesTotal As ULong
    ''' <summary>
    ''' GetFromClassDriverWorkLog puts the driver name here, so this does not always hold an
    ''' address.
    ''' </summary>
    Public Property MyRemoteHostIP As String
    ''' <summary>
    ''' FromStr replaces anything shorter than 7 characters with "0000000" and rejects more than 20.
    ''' ToAndroidUdpCLient rewrites it to 15 characters, and several text exporters take only its
    ''' last 10 or 16 characters.
    ''' </summary>
    Public Property MyTerminalID As String
    Public Property MySendInfoSeq As String
    ''' <summary>
    ''' Local record time. ToTZTFString, ToSOLNETROString, ToQG and ToTELVILIN subtract 8 hours from
    ''' it before formatting.
    ''' </summary>
    Public Property MyRecDate As Date
    ''' <summary>
    ''' Degrees. FromStr cuts it to 5 decimals, and the binary forms either scale it by 100000 or
    ''' widen it to an 8-byte double.
    ''' </summary>
    Public Property MyRecLongtitude As Single
    Public Property MyRecLatitude As Single
    ''' <summary>
    ''' A Byte, so text above 255 fails conversion. In FromStr that makes the whole parse return
    ''' False.
    ''' </summary>
    Public Property MyRecSpeed As Byte
    ''' <summary>
    ''' Heading. ToPGIS halves it to fit one byte, and ToAndroidUdpCLient multiplies it by 100.
    ''' </summary>
    Public Property MyRecAngel As Int16
    ''' <summary>
    ''' ToString, ToStringFix6, ToStringUtc and ToStringForExtend write this state as its numeric
    ''' byte value, while ToNormalFormat formats the enum itself and so prints its name.
    ''' </summary>
    Public Property IsValideGpsInfo As EnumIsValideGps
    Public Property MyRecInterval As Int32
    Public Property IsLoadOn As EnumLoadOnState

    Public Property IsPowerOn As EnumIsPowerOn
    Public Property MyRemotePort As Integer
    Public Property temp As Single

    ''' <summary>
    ''' Unsigned 16-bit, so 0 to 65535. ToStringForExtend and FromArrayForExtend use the backing
    ''' field directly.
    ''' </summary>
    Private altitudeValue As UShort
    Public Property altitude() As UShort
        Get
            Return altitudeValue
        End Get
        Set(value As UShort)
            altitudeValue = value
        End Set
    End Property

    ''' <summary>
    ''' Text forms write two decimals. Binary forms send it times 100, so 12.5 becomes 1250.
    ''' </summary>
    Public Property voltage As Decimal

    Public Property Oil As Single

    ''' <summary>
    ''' CurrentDistanceStr divides this by 1000. ToAndroidUdpCLient sends it unscaled through
    ''' GetBCDArray with 8 digits.
    ''' </summary>
    Public Property Distance As Double
    Public Property LastAccStateTime As Double
    Public Property CurAccStateTime As Double

    ''' <summary>
    ''' The two counters are written by the ToString family and read by FromStr only as a pair. They
    ''' are not part of the serialized keys.
    ''' </summary>
    Public Property AccPowerOffCount As Int32
    Public Property AccPowerOnCount As Int32

    Public Property LastLoadOnState As EnumLoadOnState
    Public Property LastLoadOnTime As Double
    Public Property CurLoadOnTime As Double

    Public Property DataUsage As Double
    ''' <summary>
    ''' Written as its ToString text and read back as a string by FromStr and FromArrayForExtend, so
    ''' a round trip turns any other type into text.
    ''' </summary>
    Public Property Tag As Object


#Region ".ToBytes"

    ''' <summary>
    ''' Encodes ToString's output with Encoding.Default, so the bytes depend on the platform's
    ''' default code page.
    ''' </summary>
    Public Function ToBytes() As Byte()

        Return System.Text.Encoding.Default.GetBytes(Me.ToString())


    End Function
#End Region

#Region ".ToString"

    ''' <summary>
    ''' Main comma-separated form that FromStr reads back: 44 fields in groups of 7, 7, 7, 8, 13 and
    ''' 2, ending in a semicolon, in exactly the order FromStr consumes them. Enum states are
    ''' narrowed to Byte first so they print as numbers FromStr can assign back. The date uses the
    ''' current culture, which FromStr's IsDate must accept.
    ''' </summary>
    Public Overrides Function ToString() As String

        With Me

            Dim rec As Byte = Me.IsValideGpsInfo
            Dim load As Byte = Me.IsLoadOn
            Dim power As Byte = Me.IsPowerOn
            Dim load2 As Byte = Me.LastLoadOnState
            Dim acktmp As Byte = Me.MyProtocolNo
            Dim sb As New System.Text.StringBuilder

            sb.AppendFormat("{0},{1},{2},{3},{4},{5},{6},", _
                    acktmp, _
                    .MyRecBytesTotal, _
                    .MyRemoteHostIP, _
                    .MyTerminalID, _
                    .MySendInfoSeq, _
                    .MyRecDate, _
                    .MyRecLongtitude.ToString("f5"))

            sb.AppendFormat("{0},{1},{2},{3},{4},{5},{6},", _
                    .MyRecLatitude.ToString("f5"), _
                    .MyRecSpeed, _
                    .MyRecAngel, _
                    rec, _
                    .MyRecInterval, _
                    load, _
                    power)
            sb.AppendFormat("{0},{1},{2},{3},{4},{5},{6},", _
                     .MyRemotePort, _
                     .temp.ToString("f2"), _
                     .altitude, _
                     .voltage.ToString("f2"), _
                     .Oil.ToString("f4"), _
                     .Distance, _
                     .LastAccStateTime)
            ' Tag is inserted as text. If it contains a comma, every following field shifts by one
            ' when parsed.
            sb.AppendFormat("{0},{1},{2},{3},{4},{5},{6},{7},", _
                    .CurAccStateTime, _
                    load2, _
                    .LastLoadOnTime, _
                    .CurLoadOnTime, _
                    .DataUsage, _
                    .Tag, _
                    .presure, .weight)


            sb.AppendFormat("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},{12},", _
                    .AccX, _
                    .AccY, _
                    .AccZ, _
                    .ps1, _
                    .ps2, _
                    .ps3, _
                    .ps4, _
                    .pd1, _
                    .pd2, _
                    .pd3, _
                    .pd4, _
                    .AccPowerOnCount, _
                    .AccPowerOffCount)
            sb.AppendFormat("{0},{1};", .driverWorkInfo, .Vno)

            rec = 0
            load = 0
            power = 0
            load2 = 0
            acktmp = 0

            Return sb.ToString()

        End With

    End Function
    ''' <summary>
    ''' Same fields and order as ToString but with 6-decimal coordinates. FromStr still cuts them to
    ''' 5 decimals, so the extra digit does not survive a round trip.
    ''' </summary>
    Public Function ToStringFix6() As String

        With Me
            Dim rec As Byte = Me.IsValideGpsInfo
            Dim load As Byte = Me.IsLoadOn
            Dim power As Byte = Me.IsPowerOn

            Dim sb As New System.Text.StringBuilder

            sb.Append(.MyProtocolNo)
            sb.Append(",")
            sb.Append(.MyRecBytesTotal)
            sb.Append(",")
            sb.Append(.MyRemoteHostIP)
            sb.Append(",")
            sb.Append(.MyTerminalID)
            sb.Append(",")
            sb.Append(.MySendInfoSeq)
            sb.Append(",")
            sb.Append(.MyRecDate)
            sb.Append(",")
            sb.Append(.MyRecLongtitude.ToString("f6"))
            sb.Append(",")
            sb.Append(.MyRecLatitude.ToString("f6"))
            sb.Append(",")
            sb.Append(.MyRecSpeed)
            sb.Append(",")
            sb.Append(.MyRecAngel)
            sb.Append(",")
            sb.Append(rec)
            sb.Append(",")
            sb.Append(.MyRecInterval)
            sb.Append(",")
            sb.Append(load)
            sb.Append(",")
            sb.Append(power)
            sb.Append(",")
            sb.Append(.MyRemotePort)
            sb.Append(",")
            sb.Append(.temp.ToString("f2"))
            sb.Append(",")
            sb.Append(.altitude)
            sb.Append(",")
            sb.Append(.voltage.ToString("f2"))
            sb.Append(",")
            sb.Append(.Oil.ToString("f4"))
            sb.Append(",")
            sb.Append(.Distance)
            sb.Append(",")
            sb.Append(.LastAccStateTime)
            sb.Append(",")
            sb.Append(.CurAccStateTime)
            sb.Append(",")
            Dim load22 As Byte = .LastLoadOnState
            sb.Append(load22)
            sb.Append(",")
            sb.Append(.LastLoadOnTime)
            sb.Append(",")
            sb.Append(.CurLoadOnTime)
            sb.Append(",")
            sb.Append(.DataUsage)
            sb.Append(",")

            sb.Append(.Tag)
            sb.Append(",")
            sb.Append(.presure)
            sb.Append(",")
            sb.Append(.weight)
            sb.Append(",")
            sb.Append(.AccX)
            sb.Append(",")
            sb.Append(.AccY)
            sb.Append(",")
            sb.Append(.AccZ)
            sb.Append(",")
            sb.Append(.ps1)
            sb.Append(",")
            sb.Append(.ps2)
            sb.Append(",")
            sb.Append(.ps3)
            sb.Append(",")
            sb.Append(.ps4)
            sb.Append(",")
            sb.Append(.pd1)
            sb.Append(",")
            sb.Append(.pd2)
            sb.Append(",")
            sb.Append(.pd3)
            sb.Append(",")
            sb.Append(.pd4)
            sb.Append(",")
            sb.Append(.AccPowerOnCount)
            sb.Append(",")
            sb.Append(.AccPowerOffCount)
            sb.Append(",")
            sb.Append(.driverWorkInfo)
            sb.Append(",")
            sb.Append(.Vno)
            sb.Append(";")


            rec = 0
            load = 0
            power = 0

            Return sb.ToString()

        End With

    End Function
#End Region
#Region ".tostringUtc"

    ''' <summary>
    ''' Same field order as ToString, except that the date is ConvertDateToUtc's result times 1000
    ''' rather than a date string.
    ''' </summary>
    Public Function ToStringUtc() As String

        With Me

            Dim rec As Byte = Me.IsValideGpsInfo
            Dim load As Byte = Me.IsLoadOn
            Dim power As Byte = Me.IsPowerOn
            Dim load2 As Byte = Me.LastLoadOnState

            Return .MyProtocolNo & "," _
                    & .MyRecBytesTotal _
                    & "," & .MyRemoteHostIP _
                    & "," & .MyTerminalID _
                    & "," & .MySendInfoSeq _
                    & "," & ConvertDateToUtc(.MyRecDate) * 1000 _
                    & "," & .MyRecLongtitude.ToString("f5") _
                    & "," & .MyRecLatitude.ToString("f5") _
                    & "," & .MyRecSpeed _
                    & "," & .MyRecAngel _
                    & "," & rec _
                    & "," & .MyRecInterval _
                    & "," & load _
                    & "," & power _
                    & "," & .MyRemotePort _
                    & "," & .temp.ToString("f2") _
                    & "," & .altitude _
                    & "," & .voltage.ToString("f2") _
                    & "," & .Oil.ToString("f4") _
                    & "," & .Distance _
                    & "," & .LastAccStateTime _
                    & "," & .CurAccStateTime _
                    & "," & load2 _
                    & "," & .LastLoadOnTime _
                    & "," & .CurLoadOnTime _
                    & "," & .DataUsage _
                    & "," & .Tag _
                    & "," & .presure _
                    & "," & .weight _
                    & "," & .AccX _
                    & "," & .AccY _
                    & "," & .AccZ _
                    & "," & .ps1 _
                    & "," & .ps2 _
                    & "," & .ps3 _
                    & "," & .ps4 _
                    & "," & .pd1 _
                    & "," & .pd2 _
                    & "," & .pd3 _
                    & "," & .pd4 _
                    & "," & .AccPowerOnCount _
                    & "," & .AccPowerOffCount _
                    & "," & .driverWorkInfo _
                    & "," & .Vno _
                    & ";"

        End With

    End Function
#End Region


#Region ".TostringForNormalUser"

    ''' <summary>
    ''' A shorter form without MyRecBytesTotal, host, sequence, port, Tag or anything after AccZ, so
    ''' its fields do not line up with what FromStr expects.
    ''' </summary>
    Public Function ToStringForNormalUser() As String

        With Me
            Dim rec As Byte = Me.IsValideGpsInfo
            Dim load As Byte = Me.IsLoadOn
            Dim power As Byte = Me.IsPowerOn
            Dim load2 As Byte = Me.LastLoadOnState

            Return .MyProtocolNo & "," _
                        & .MyTerminalID _
                        & "," & ConvertDateToUtc(.MyRecDate) * 1000 _
                        & "," & .MyRecLongtitude.ToString("f5") _
                        & "," & .MyRecLatitude.ToString("f5") _
                        & "," & .MyRecSpeed _
                        & "," & .MyRecAngel _
                        & "," & rec _
                        & "," & .MyRecInterval _
                        & "," & load _
                        & "," & power _
                        & "," & .temp.ToString("f2") _
                        & "," & .altitude _
                        & "," & .voltage.ToString("f2") _
                        & "," & .Oil.ToString("f4") _
                        & "," & .Distance _
                        & "," & .LastAccStateTime _
                        & "," & .CurAccStateTime _
                        & "," & load2 _
                        & "," & .LastLoadOnTime _
                        & "," & .CurLoadOnTime _
                        & "," & .DataUsage _
                        & "," & .presure _
                        & "," & .weight _
                        & "," & .AccX _
                        & "," & .AccY _
                        & "," & .AccZ _
                        & ";"

        End With

    End Function
#End Region
    ''' <summary>
    ''' Bracketed summary in the order id, date, angle, speed, longitude, latitude, voltage,
    ''' validity, altitude, with a fixed year-month-day date pattern.
    ''' </summary>
    Public Function ToStringStandard() As String

        With Me

            Dim sb As New System.Text.StringBuilder()

            sb.Append("[")
            sb.Append(.MyTerminalID)
            sb.Append(",")
            sb.Append(.MyRecDate.ToString("yyyy-MM-dd HH:mm:ss"))
            sb.Append(",")
            sb.Append(.MyRecAngel)
            sb.Append(",")
            sb.Append(.MyRecSpeed)
            sb.Append(",")
            sb.Append(.MyRecLongtitude.ToString("f5"))
            sb.Append(",")
            sb.Append(.MyRecLatitude.ToString("f5"))

            sb.Append(",")
            sb.Append(.voltage.ToString("f2"))
            sb.Append(",")
            sb.Append(.IsValideGpsInfo)
            sb.Append(",")
            sb.Append(.altitude)
            sb.Append("]")

            Return sb.ToString()

        End With


    End Function

#Region ".FromStr(ByVal tmp As String) As Boolean"
    ''' <summary>
    ''' Entry point for a whole record string: every semicolon is removed, not just the last, and
    ''' the text is split on commas. tmp must not be Nothing, since nothing here catches that
    ''' exception.
    ''' </summary>
    Public Function FromStr(ByVal tmp As String) As Boolean

        tmp = tmp.Replace(";", "")
        Return FromStr(tmp.Split(","))

    End Function
#End Region

#Region ".FromStr(ByVal myrecstr() As String, ByVal startIndex As Integer) As Boolean"
    ''' <summary>
    ''' Parses from startIndex on by copying the tail into a new array. The MinLenth check here
    ''' counts the whole array, so the overload it calls checks the tail again. Example: 20 elements
    ''' with startIndex 3 copy elements 3 to 19 into a 17-element array.
    ''' </summary>
    Public Function FromStr(ByVal myrecstr() As String, ByVal startIndex As Integer) As Boolean

        If myrecstr.Length < MinLenth Then Return False
        Dim tmprecstr(myrecstr.Length - startIndex - 1) As String
        Array.Copy(myrecstr, startIndex, tmprecstr, 0, tmprecstr.Length)
        Dim Rslt = FromStr(tmprecstr)
        Array.Resize(tmprecstr, 0)
        tmprecstr = Nothing
        Return Rslt
    End Function
#End Region

    ''' <summary>
    ''' 15 fields cover MyProtocolNo through MyRemotePort (positions 0 to 14), the part every record
    ''' must have.
    ''' </summary>
    Const MinLenth = 15

    ''' <summary>
    ''' Fills the record from fields in ToString's order, converting each text value implicitly.
    ''' With exactly the 15 required fields it returns True after MyRemotePort. Beyond that, temp
    ''' through Distance are read unconditionally and the six ACC and load fields as one block, so
    ''' 16 to 19 or 21 to 25 fields throw, are logged and return False. Fields assigned before a
    ''' failure keep their new values.
    ''' </summary>
    Public Function FromStr(ByVal myrecstr() As String) As Boolean
        Try

            If myrecstr.Length < MinLenth Then Return False

            With Me
                Dim i = 0

                .MyProtocolNo = myrecstr(i) : i += 1

                .MyRecBytesTotal = myrecstr(i) : i += 1

                .MyRemoteHostIP = myrecstr(i) : i += 1

                .MyTerminalID = myrecstr(i) : i += 1
                ' Short IDs are replaced, not padded: "12345" becomes "0000000". An ID over 20
                ' characters returns False with the first four fields already set.
                If .MyTerminalID.Length < 7 Then .MyTerminalID = "0000000"
                If .MyTerminalID.Length > 20 Then Return False

                .MySendInfoSeq = myrecstr(i) : i += 1

                If IsDate(myrecstr(i)) Then
                    .MyRecDate = myrecstr(i)
                Else
                    Return False
                End If

                i += 1

                Dim floatTmp As Single
                floatTmp = Convert.ToSingle(myrecstr(i))
                ' Longitude and latitude are cut to 5 decimals. Int floors, so negatives
                ' move away from zero: 116.036127 gives 116.03612, 39.873826 gives 39.87382, and
                ' -73.123456 gives -73.12346 (before Single rounding).
                .MyRecLongtitude = Int(floatTmp * 100000.0) / 100000.0 : i += 1

                floatTmp = Convert.ToSingle(myrecstr(i))
                .MyRecLatitude = Int(floatTmp * 100000.0) / 100000.0 : i += 1

                .MyRecSpeed = myrecstr(i) : i += 1

                .MyRecAngel = myrecstr(i) : i += 1

                .IsValideGpsInfo = myrecstr(i) : i += 1

                .MyRecInterval = myrecstr(i) : i += 1

                .IsLoadOn = myrecstr(i) : i += 1

                .IsPowerOn = myrecstr(i) : i += 1

                .MyRemotePort = myrecstr(i) : i += 1

                ' A record of exactly 15 fields ends here successfully.
                If myrecstr.Length <= i Then Return True

                .temp = myrecstr(i) : i += 1

                .altitude = myrecstr(i) : i += 1

                .voltage = myrecstr(i) : i += 1


                .Oil = myrecstr(i) : i += 1
                .Distance = myrecstr(i) : i += 1
                If myrecstr.Length > i Then

                    .LastAccStateTime = myrecstr(i) : i += 1
                    .CurAccStateTime = myrecstr(i) : i += 1
                    .LastLoadOnState = myrecstr(i) : i += 1
                    .LastLoadOnTime = myrecstr(i) : i += 1
                    .CurLoadOnTime = myrecstr(i) : i += 1
                    .DataUsage = myrecstr(i) : i += 1

                End If
                ' The optional tail has its own Try: a conversion failure here is swallowed, later
                ' optional fields stay unchanged, and FromStr still returns True. Each group is
                ' read only if all its fields are present. With ToString's 44 fields, i is 26
                ' here, then 32, 40 and 42, which leaves driverWorkInfo at 42 and Vno at 43.
                Try
                    If myrecstr.Length >= i + 6 Then
                        .Tag = myrecstr(i) : i += 1
                        .presure = myrecstr(i) : i += 1
                        .weight = myrecstr(i) : i += 1

                        .AccX = myrecstr(i) : i += 1
                        .AccY = myrecstr(i) : i += 1
                        .AccZ = myrecstr(i) : i += 1
                    End If

                    If myrecstr.Length >= i + 8 Then
                        .ps1 = myrecstr(i) : i += 1
                        .ps2 = myrecstr(i) : i += 1
                        .ps3 = myrecstr(i) : i += 1
                        .ps4 = myrecstr(i) : i += 1
                        .pd1 = myrecstr(i) : i += 1
                        .pd2 = myrecstr(i) : i += 1
                        .pd3 = myrecstr(i) : i += 1
                        .pd4 = myrecstr(i) : i += 1

                    End If
                    If myrecstr.Length >= i + 2 Then

                        .AccPowerOnCount = myrecstr(i) : i += 1
                        .AccPowerOffCount = myrecstr(i) : i += 1
                    End If


                    If myrecstr.Length > i Then
                        .driverWorkInfo = myrecstr(i) : i += 1

                    End If

                    If myrecstr.Length > i Then
                        .Vno = myrecstr(i)
                    End If


                Catch ex As Exception

                End Try


            End With

            myrecstr = Nothing

            Return True


        Catch ex As Exception
            ' Any failure in the required part lands here, is logged at Critical level and yields
            ' False.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "sm_FromStr")
        End Try

        Return False


    End Function


#Region ".GetTag"

    ''' <summary>
    ''' Comma list of the state and sensor fields from LastAccStateTime through Vno, in ToString's
    ''' tail order but without Tag and with a trailing comma, so splitting it yields an empty last
    ''' element.
    ''' </summary>
    Public Function GetTag() As String

        Dim rec As New System.Text.StringBuilder()

        rec.Append(LastAccStateTime)
        rec.Append(",")
        rec.Append(CurAccStateTime)
        rec.Append(",")
        rec.Append(LastLoadOnState)
        rec.Append(",")
        rec.Append(LastLoadOnTime)
        rec.Append(",")
        rec.Append(CurLoadOnTime)
        rec.Append(",")
        rec.Append(DataUsage)
        rec.Append(",")
        rec.Append(presure)
        rec.Append(",")
        rec.Append(weight)
        rec.Append(",")
        rec.Append(AccX)
        rec.Append(",")
        rec.Append(AccY)
        rec.Append(",")
        rec.Append(AccZ)
        rec.Append(",")
        rec.Append(ps1)
        rec.Append(",")
        rec.Append(ps2)
        rec.Append(",")
        rec.Append(ps3)
        rec.Append(",")
        rec.Append(ps4)
        rec.Append(",")
        rec.Append(pd1)
        rec.Append(",")
        rec.Append(pd2)
        rec.Append(",")
        rec.Append(pd3)
        rec.Append(",")
        rec.Append(pd4)
        rec.Append(",")
        rec.Append(AccPowerOnCount)
        rec.Append(",")
        rec.Append(AccPowerOffCount)
        rec.Append(",")
        rec.Append(driverWorkInfo)
        rec.Append(",")
        rec.Append(Vno)



        rec.Append(",")

        Return rec.ToString()

    End Function
#End Region

    ''' <summary>
    ''' Copies four fields into a ClassLiuLiangJi, each divided by 1000: Oil 2500 gives POilB 2.5.
    ''' MySendInfoSeq is text, so it must hold a number or the division throws, and nothing here
    ''' catches that.
    ''' </summary>
    Public Function GetOilLiuLiangJi() As ClassLiuLiangJi

        Dim tmp As New ClassLiuLiangJi
        With tmp

            .POilA = Me.MySendInfoSeq / 1000
            .POilB = Me.Oil / 1000
            .POilC = Me.MyRecBytesTotal / 1000
            .POilD = Me.voltage / 1000

        End With
        Return tmp

    End Function

#Region ".ToTZTFString"

    ''' <summary>
    ''' Builds a GDAT line with these fields: "2" plus the last 10 ID characters, time, A or V
    ''' validity, latitude then longitude with fixed N and E, speed divided by 1.852, heading, date
    ''' and ignition flag. Three empty fields and "*T" follow. Failures are logged and Nothing is
    ''' returned.
    ''' </summary>
    Public Function ToTZTFString() As String

        Try

            Dim sb As New System.Text.StringBuilder
            sb.Append("GDAT,DSX00133,")
            sb.Append("2" & Right(Me.MyTerminalID, 10))
            sb.Append(",")
            ' Time and date both come from the shifted value, so a record at 05:30 comes out as
            ' 21:30 of the previous day in both HHmmss and ddMMyy.
            Dim datetmp As Date = DateAdd(DateInterval.Hour, -8, Me.MyRecDate)
            sb.Append(datetmp.ToString("HHmmss"))
            sb.Append(",")
            ' Only 高精度 counts as valid here; every other state writes V.
            If Me.IsValideGpsInfo = EnumIsValideGps.高精度 Then
                sb.Append("A,")
            Else
                sb.Append("V,")
            End If

            sb.Append(ModulePublicFunction.ConvertLngLatToString(Me.MyRecLatitude) & ",N,")
            sb.Append(ModulePublicFunction.ConvertLngLatToString(Me.MyRecLongtitude) & ",E,")

            ' The quotient is appended unformatted, so 60 gives 32.397... with many digits, unlike
            ' the two decimals in ToSOLNETROString.
            sb.Append(Me.MyRecSpeed / 1.852) '速度需要换成节
            sb.Append(",")
            sb.Append(Me.MyRecAngel)
            sb.Append(",")
            sb.Append(datetmp.ToString("ddMMyy"))
            sb.Append(",")
            ' Writes 1 only for 点火 and 0 for any other power state.
            If Me.IsPowerOn = EnumIsPowerOn.点火 Then
                sb.Append("1,")
            Else
                sb.Append("0,")

            End If

            ' With the comma after the flag, these give three empty fields before the *T
            ' terminator.
            sb.Append(",")

            sb.Append(",")
            sb.Append(",")
            sb.Append("*T")
            Return sb.ToString

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToTZTFString")
        End Try

        Return Nothing
    End Function
#End Region
#Region ".ToSOLNETROString"

    ' *HQ,489687273,V1,055359,A,3953.86435,N,11602.14615,E,0.0,327,070414,FFFFFFFF#
    Public Function ToSOLNETROString() As String

        ' Uses the same shifted time, validity rule and latitude-then-longitude order as
        ' ToTZTFString, but with the full terminal ID, speed to two decimals (60 gives 32.40) and
        ' a fixed FFFFFFFF# trailer.
        Try

            Dim sb As New System.Text.StringBuilder
            sb.Append("*HQ,")
            sb.Append(Me.MyTerminalID & ",V1,")
            Dim datetmp As Date = DateAdd(DateInterval.Hour, -8, Me.MyRecDate)
            sb.Append(datetmp.ToString("HHmmss"))
            sb.Append(",")
            If Me.IsValideGpsInfo = EnumIsValideGps.高精度 Then
                sb.Append("A,")
            Else
                sb.Append("V,")
            End If

            sb.Append(ModulePublicFunction.ConvertLngLatToString(Me.MyRecLatitude) & ",N,")
            sb.Append(ModulePublicFunction.ConvertLngLatToString(Me.MyRecLongtitude) & ",E,")

            sb.Append((Me.MyRecSpeed / 1.852).ToString("f2")) '速度需要换成节
            sb.Append(",")
            sb.Append(Me.MyRecAngel)
            sb.Append(",")
            sb.Append(datetmp.ToString("ddMMyy"))
            sb.Append(",FFFFFFFF#")

            Return sb.ToString

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertToSOLNETRO")
        End Try

        Return Nothing
    End Function
#End Region

#Region ".ToPGIS"
    ''' <summary>
    ''' Builds a 44-byte record with BitConverter in the machine's byte order. It holds 16-bit
    ''' constants 170 and 204, the ID bytes from GetStrArrayPreFix0, longitude and latitude as
    ''' 8-byte doubles, a speed byte and an angle byte. A 32-bit 4, a 16-bit 1, altitude and the OLE
    ''' Automation date follow. The fixed fields take 38 bytes, so the ID bytes must be at most 6 or
    ''' Array.Copy throws, which is logged and returns Nothing.
    ''' </summary>
    Public Function ToPGIS() As Byte()

        Try



            Dim totallength As UInt16 = 170
            Dim ret As UInt16 = 204


            Dim bScrip(43) As Byte
            Dim k = 0

            Dim myByte() As Byte
            myByte = BitConverter.GetBytes(totallength)
            Array.Copy(myByte, 0, bScrip, k, myByte.Length)
            k += myByte.Length

            myByte = BitConverter.GetBytes(ret)
            Array.Copy(myByte, 0, bScrip, k, myByte.Length)
            k += myByte.Length


            myByte = GetStrArrayPreFix0(Me.MyTerminalID)
            Array.Copy(myByte, 0, bScrip, k, myByte.Length)
            k += myByte.Length

            '经度
            Dim amp As Double
            amp = Me.MyRecLongtitude
            myByte = BitConverter.GetBytes(amp)
            Array.Copy(myByte, 0, bScrip, k, myByte.Length)
            k += myByte.Length

            Dim Amp2 As Double
            Amp2 = Me.MyRecLatitude
            myByte = BitConverter.GetBytes(Amp2)
            Array.Copy(myByte, 0, bScrip, k, myByte.Length)
            k += myByte.Length

            bScrip(k) = (Me.MyRecSpeed And 255)
            k += 1

            ' The angle byte holds half the heading, so 0 to 359 degrees fit: 270 gives 135.
            bScrip(k) = Me.MyRecAngel \ 2

            k += 1


            Dim uitmp As UInt32

            uitmp = 4
            myByte = BitConverter.GetBytes(uitmp)
            Array.Copy(myByte, 0, bScrip, k, myByte.Length)
            k += myByte.Length


            uitmp = 0

            Dim Us As UInt16


            Us = 1
            myByte = BitConverter.GetBytes(Us)
            Array.Copy(myByte, 0, bScrip, k, myByte.Length)
            k += myByte.Length


            Us = 0
            myByte = BitConverter.GetBytes(Me.altitude)
            Array.Copy(myByte, 0, bScrip, k, myByte.Length)
            k += myByte.Length


            ' ToOADate gives whole days plus the time of day as a fraction, stored as an 8-byte
            ' double.
            myByte = BitConverter.GetBytes(Me.MyRecDate.ToOADate)
            Array.Copy(myByte, 0, bScrip, k, myByte.Length)
            k += myByte.Length

            totallength = 0
            ret = 0
            myByte = Nothing
            amp = 0
            Amp2 = 0

            Return bScrip
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapePacket")
        End Try

        Return Nothing
    End Function
#End Region

#Region ".ToQG"

    '*QG,500217858,V1,065339.00,A,3952.38260,N,11603.61211,E,000.0,000,101113,FFFFFFFF#
    Public Function ToQG() As String

        With Me

            ' Same 8-hour shift as the other text exporters. The ID is its last 10 characters,
            ' without the "2" prefix ToTZTFString adds.
            Dim datetmp As Date = DateAdd(DateInterval.Hour, -8, .MyRecDate)
            Dim validtmp As String = "A"
            ' Here only 无效 writes "V", and every other state writes "A", not just 高精度. Latitude
            ' comes first, then longitude, both in degree-minute form followed by N and E, and speed is
            ' the raw value.
            If .IsValideGpsInfo = EnumIsValideGps.无效 Then validtmp = "V"
            Return "*QG," & Right(.MyTerminalID, 10) _
                               & ",V1," _
                               & datetmp.ToString("HHmmss") _
                               & "," & validtmp _
                               & "," & ModulePublicFunction.ConvertLngLatToString(.MyRecLatitude) & ",N" _
                               & "," & ModulePublicFunction.ConvertLngLatToString(.MyRecLongtitude) & ",E" _
                               & "," & .MyRecSpeed _
                               & "," & .MyRecAngel _
                               & "," & datetmp.ToString("ddMMyy") _
                               & ",FFFFFFFF#"

        End With

    End Function
#End Region

#Region ".ToNormalFormat"

    ''' <summary>
    ''' Plain comma form with the caller's vno first and longitude before latitude. IsValideGpsInfo
    ''' goes through String.Format as an enum, so it prints its name rather than its number.
    ''' </summary>
    Public Function ToNormalFormat(ByVal vno As String) As String


        Return String.Format("{0},{1},{2},{3},{4},{5},{6},{7}", vno, MyTerminalID, MyRecLongtitude.ToString("f5"), MyRecLatitude.ToString("f5"), MyRecDate.ToString("yyyy-MM-dd HH:mm:ss"), MyRecAngel, IsValideGpsInfo, MyRecSpeed)

    End Function
#End Region


#Region ".ToTELVILIN(ByVal vno As String) As String"

    ''' <summary>
    ''' Builds one CRLF-terminated line. The ID is the last 16 terminal-ID characters plus the last
    ''' 4 of vno, and Right returns the whole string when it is shorter. Hex fields for time,
    ''' latitude, longitude, heading and speed follow, with altitude in decimal and Base64 of the
    ''' GBK bytes of the load, power and validity enum names. Failures are logged and Nothing is
    ''' returned.
    ''' </summary>
    Public Function ToTELVILIN(ByVal vno As String) As String

        Try
            Dim sb As New Text.StringBuilder

            sb.Append("A P ")

            Dim terminalid = Right(Me.MyTerminalID, 16) & Right(vno, 4)
            sb.Append(terminalid)

            '3 A已发送确认
            sb.Append(" FFFFFFFF ")

            '4
            Dim ts = ConvertDateToUtc(DateAdd(DateInterval.Hour, -8, Me.MyRecDate))
            ' The shifted date passes through ConvertDateToUtc and is written in hex without
            ' padding.
            sb.Append(Hex(ts))

            sb.Append("|")

            '5
            sb.Append("1")

            sb.Append("|")

            '6
            Dim latitude = CInt(Me.MyRecLatitude * 100000.0)
            ' Latitude times 100000, rounded by CInt: 39.87382 gives 3987382, hex 3CD7B6. A
            ' negative value prints as eight hex digits of its two's complement.
            sb.Append(Hex(latitude))

            sb.Append("|")

            '7
            Dim lngitude = CInt(Me.MyRecLongtitude * 100000.0)
            sb.Append(Hex(lngitude))

            sb.Append("|")

            '8
            Dim altitude = Me.altitude * 100
            ' Altitude times 100 in decimal, not hex: 50 gives 5000.
            sb.Append(altitude)

            sb.Append("|")


            '9
            Dim angle = CInt(Me.MyRecAngel / 1)
            sb.Append(Hex(angle))

            sb.Append("|")

            '10
            Dim speed = CInt(Me.MyRecSpeed / 1)
            ' Speed goes out in hex, so 60 gives 3C.
            sb.Append(Hex(speed))

            sb.Append("|10000000|0|0;")

            '将有效位和系统信息进行基64编码。
            Dim st As String
            With Me

                ' Enum.GetName returns Nothing for a value with no named member. GBK GetBytes then
                ' throws, and the catch below returns Nothing.
                st = System.Enum.GetName(GetType(EnumLoadOnState), .IsLoadOn)
                sb.Append(ConvertToBase64(st))
                sb.Append(",")
                st = System.Enum.GetName(GetType(EnumIsPowerOn), .IsPowerOn)
                sb.Append(ConvertToBase64(st))
                sb.Append(",")
                st = System.Enum.GetName(GetType(EnumIsValideGps), .IsValideGpsInfo)
                sb.Append(ConvertToBase64(st))

            End With

            st = vbNullString

            sb.Append(vbCrLf)
            speed = 0

            Return sb.ToString

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToTELVILIN")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Turns a status name into GBK bytes and then Base64, so the GBK code page must be available
    ''' to the runtime.
    ''' </summary>
    Private Function ConvertToBase64(ByVal status As String) As String

        Return Convert.ToBase64String(System.Text.Encoding.GetEncoding("GBK").GetBytes(status))

    End Function
#End Region

#Region ".ToStringForExtend"

    ''' <summary>
    ''' Star-separated 29-field form that FromArrayForExtend reads back in the same order. It yields
    ''' an empty string when Vno is empty or VehicleSN is -1 (MyRecBytesTotal 4294967295), and also
    ''' when Vno is Nothing because that exception is caught. Coordinates have 4 decimals with
    ''' latitude first, so 39.87382 comes back as 39.8738.
    ''' </summary>
    Public Function ToStringForExtend() As String

        Try


            With Me

                If .Vno.Length = 0 Then
                    Return String.Empty
                End If

                If .VehicleSN = -1 Then
                    Return String.Empty
                End If

                Dim power As Byte = Me.IsPowerOn
                Dim load As Byte = Me.IsLoadOn
                Dim rec As Byte = Me.IsValideGpsInfo


                Return String.Format("{0}*{1}*{2}*{3}*{4}*{5}*{6}*{7}*{8}*{9}*{10}*{11}*{12}*{13}*{14}*{15}*{16}*{17}*{18}*{19}*{20}*{21}*{22}*{23}*{24}*{25}*{26}*{27}*{28}", _
                       .MyRecAngel, .altitudeValue, .Distance.ToString("f2"), _
                       .Oil.ToString("f4"), .temp.ToString("f4"), .SystemTime.ToString(), _
                        power, .MyRecLatitude.ToString("f4"), .MyRecLongtitude.ToString("f4"), _
                        .MyRecSpeed.ToString(), .VehicleSN, .Vno, .voltage.ToString("f2"), _
                       load, rec, .Tag, .presure, .weight, .AccX, .AccY, .AccZ, .ps1, .ps2, .ps3, .ps4, _
                         .pd1, .pd2, .pd3, .pd4)


            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassExtendInfo_TosTRING")
        End Try

        Return String.Empty

    End Function
#End Region

#Region ".FromArrayForExtend"

    ''' <summary>
    ''' Reads fields in ToStringForExtend's order. The 12-element check does not cover the
    ''' unconditional reads up to Tag at position 15, so 12 to 15 elements throw after partial
    ''' assignment and are only logged. An optional group is entered when one element remains but
    ''' needs all of its own; with 29 fields, index reaches 16, 18, 21 and finally 29.
    ''' </summary>
    Public Sub FromArrayForExtend(ByVal recStr() As String)

        Try

            If recStr.Length < 12 Then
                Return
            End If
            Dim index As Integer = 0
            With Me
                .MyRecAngel = recStr(index)
                index += 1
                .altitudeValue = recStr(index)
                index += 1
                .Distance = recStr(index)
                index += 1
                .Oil = recStr(index)
                index += 1
                .temp = recStr(index)
                index += 1
                .SystemTime = recStr(index)
                index += 1

                .IsPowerOn = recStr(index)
                index += 1
                .MyRecLatitude = recStr(index)
                index += 1
                .MyRecLongtitude = recStr(index)
                index += 1
                .MyRecSpeed = recStr(index)
                index += 1

                ' Assigning VehicleSN also overwrites MyRecBytesTotal. A value of -1 stops here
                ' and leaves every later field unchanged.
                .VehicleSN = recStr(index)
                If .VehicleSN = -1 Then
                    Return
                End If

                index += 1
                .Vno = recStr(index)
                If .Vno.Length = 0 Then
                    Return
                End If
                index += 1

                .voltage = recStr(index)
                index += 1
                .IsLoadOn = recStr(index)
                index += 1
                .IsValideGpsInfo = recStr(index)
                index += 1
                .Tag = recStr(index)
                index += 1

                If recStr.Length > index Then
                    .presure = recStr(index)
                    index += 1
                    .weight = recStr(index)
                    index += 1
                End If
                If recStr.Length > index Then
                    .AccX = recStr(index)
                    index += 1
                    .AccY = recStr(index)
                    index += 1
                    .AccZ = recStr(index)
                    index += 1
                End If
                If recStr.Length > index Then
                    .ps1 = recStr(index)
                    index += 1
                    .ps2 = recStr(index)
                    index += 1
                    .ps3 = recStr(index)
                    index += 1
                    .ps4 = recStr(index)
                    index += 1
                    .pd1 = recStr(index)
                    index += 1
                    .pd2 = recStr(index)
                    index += 1
                    .pd3 = recStr(index)
                    index += 1
                    .pd4 = recStr(index)
                    index += 1
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassExtendInfo_FromsTRING1")
        End Try

    End Sub
#End Region

#Region ".FromStrForExtend"

    ''' <summary>
    ''' Splits on asterisks and hands the parts to FromArrayForExtend. A Nothing input throws here
    ''' and is logged.
    ''' </summary>
    Public Sub FromStrForExtend(ByVal recEntireStr As String)

        Try
            FromArrayForExtend(recEntireStr.Split("*"))

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassExtendInfo_FromsTRING")
        End Try

    End Sub
#End Region

#Region ".ToJiuJiu"

    ''' <summary>
    ''' UTF-8 text of the form
    ''' ~ManuCode&amp;GPSDU&amp;2|id|yyyyMMddHHmmss|longitude|latitude|speed|angle|{acc:n,gps:n}#,
    ''' with 6-decimal coordinates and no 8-hour shift. acc is 1 only for 点火, and gps is 1 only for
    ''' 高精度.
    ''' </summary>
    Public Function ToJiuJiuWl(ByVal ManuCode As String) As Byte()

        Try


            Dim mystr As String


            Dim sb As New System.Text.StringBuilder
            sb.Append("~")
            sb.Append(ManuCode)
            sb.Append("&")
            sb.Append("GPSDU&")
            sb.Append("2")
            sb.Append("|")
            sb.Append(Me.MyTerminalID)
            sb.Append("|")
            sb.Append(Me.MyRecDate.ToString("yyyyMMddHHmmss"))
            sb.Append("|")
            sb.Append(Me.MyRecLongtitude.ToString("f6"))
            sb.Append("|")
            sb.Append(Me.MyRecLatitude.ToString("f6"))
            sb.Append("|")
            sb.Append(Me.MyRecSpeed)
            sb.Append("|")
            sb.Append(Me.MyRecAngel)
            sb.Append("|{")
            mystr = String.Format("acc:{0},gps:{1}", IIf(Me.IsPowerOn = EnumIsPowerOn.点火, 1, 0), IIf(Me.IsValideGpsInfo = EnumIsValideGps.高精度, 1, 0))
            sb.Append(mystr)
            sb.Append("}#")

            Return System.Text.Encoding.UTF8.GetBytes(sb.ToString)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertToJiuJiu")
        End Try

        Return Nothing
    End Function
#End Region

#Region ".ToShiQiang"

    ''' <summary>
    ''' Builds a 63-byte packet. A 10-byte header holds 170,170,204,204,3,0 and the 32-bit payload
    ''' length 53, then the 53-byte payload follows. The payload holds the ID at 0-19, longitude at
    ''' 20-27 and latitude at 28-35 as doubles, then speed, angle and altitude. A constant 1, the
    ''' year, and the month, day, hour, minute and second at 46-50 follow. Bytes 51 and 52 stay
    ''' zero.
    ''' </summary>
    Public Function ToDis() As Byte()

        Const scriptLength = 53

        Dim myScrip(scriptLength - 1) As Byte


        Dim tmp As Double
        Dim tmpUint16 As UInt16

        Dim k = 0
        Dim myByte As Byte()

        ' k moves a fixed 20 whatever the ID's length, so the ID bytes must not exceed 20; a
        ' shorter ID leaves zeros.
        myByte = ConvertStringToArray(Me.MyTerminalID)
        Array.Copy(myByte, 0, myScrip, k, myByte.Length)
        k += 20

        '经度
        tmp = Me.MyRecLongtitude
        myByte = BitConverter.GetBytes(tmp)
        Array.Copy(myByte, 0, myScrip, k, myByte.Length)
        k += 8


        '维度
        tmp = Me.MyRecLatitude
        myByte = BitConverter.GetBytes(tmp)
        Array.Copy(myByte, 0, myScrip, k, myByte.Length)
        k += 8


        '速度
        tmpUint16 = Me.MyRecSpeed
        myByte = BitConverter.GetBytes(tmpUint16)
        Array.Copy(myByte, 0, myScrip, k, myByte.Length)
        k += 2

        '方向
        tmpUint16 = Me.MyRecAngel
        ' Converting a negative Int16 heading to UInt16 throws OverflowException, which nothing
        ' here catches, so the angle must be 0 or more.
        myByte = BitConverter.GetBytes(tmpUint16)
        Array.Copy(myByte, 0, myScrip, k, myByte.Length)
        k += 2


        tmpUint16 = Me.altitude
        myByte = BitConverter.GetBytes(tmpUint16)
        Array.Copy(myByte, 0, myScrip, k, myByte.Length)
        k += 2


        tmpUint16 = 1
        myByte = BitConverter.GetBytes(tmpUint16)
        Array.Copy(myByte, 0, myScrip, k, myByte.Length)
        k += 2


        '年
        tmpUint16 = Me.MyRecDate.Year
        myByte = BitConverter.GetBytes(tmpUint16)
        Array.Copy(myByte, 0, myScrip, k, myByte.Length)
        k += 2

        '月
        myScrip(k) = Me.MyRecDate.Month
        k += 1

        '日
        myScrip(k) = Me.MyRecDate.Day
        k += 1

        '时
        myScrip(k) = Me.MyRecDate.Hour
        k += 1

        '分
        myScrip(k) = Me.MyRecDate.Minute
        k += 1

        '秒
        myScrip(k) = Me.MyRecDate.Second
        k += 1


        '------------------------------------------------------
        k = 0
        ' 10 header bytes plus 53 payload bytes: an upper bound of 62 gives a 63-element array.
        Dim newscripLength = 10 + myScrip.Length - 1
        Dim newscript(newscripLength) As Byte


        'add header


        newscript(k) = 170
        k += 1

        newscript(k) = 170

        k += 1

        newscript(k) = 204
        k += 1

        newscript(k) = 204
        k += 1

        newscript(k) = 3
        k += 1

        newscript(k) = 0
        k += 1





        ' myScrip.Length is an Integer, so the length field is 4 bytes holding 53 in the machine's
        ' byte order.
        myByte = BitConverter.GetBytes(myScrip.Length)
        Array.Copy(myByte, 0, newscript, k, myByte.Length)

        k += 4


        Array.Copy(myScrip, 0, newscript, k, myScrip.Length)


        Return newscript


    End Function
#End Region


    ''' <summary>
    ''' Unlike ToAndroidUdp, this sends coordinates, temp, voltage, oil and distance through
    ''' GetBCDArray, and the heading times 100.
    ''' </summary>
    Public Function ToAndroidUdpCLient() As Byte()

        ' The packet is 48 bytes with fixed offsets: ID 0-14, date 15-21, longitude 22-25,
        ' latitude 26-29, speed 30-31, altitude 32-33, validity 34, temp 35-36, angle 37-38,
        ' voltage 39-40, oil 41-43, distance 44-47. index advances by these fixed widths rather than
        ' by what each helper returns, so every helper must return exactly that many bytes.
        Dim ms(47) As Byte
        Dim index = 0

        Dim myBytes() As Byte
        With Me

            ReDim myBytes(0)
            Array.Resize(myBytes, 0)
            ' The result is assigned back into MyTerminalID, so after this call any ID not exactly
            ' 15 characters is replaced on the record itself.
            .MyTerminalID =
                IIf(.MyTerminalID.Length = 15, .MyTerminalID, _
                    ModulePacket.StrDup(.MyTerminalID, 15))
            myBytes = ConvertStringToArray(.MyTerminalID, 15)
            Array.Copy(myBytes, 0, ms, index, myBytes.Length)
            index += 15


            myBytes = ConvertDateToBcdFullYear(.MyRecDate)
            Array.Copy(myBytes, 0, ms, index, myBytes.Length)
            index += 7

            ' Convert.ToInt64 rounds half to even before the BCD helper: 116.03612 gives 11603612
            ' (eight digits) and 39.87382 gives 3987382.
            myBytes = GetBCDArray(Convert.ToInt64(.MyRecLongtitude * 100000.0) / 1, 8, "")
            Array.Copy(myBytes, 0, ms, index, myBytes.Length)
            index += 4

            myBytes = GetBCDArray(Convert.ToInt64(.MyRecLatitude * 100000.0) / 1, 8, "")
            Array.Copy(myBytes, 0, ms, index, myBytes.Length)
            index += 4

            myBytes = ConvertShortToArray(.MyRecSpeed)
            Array.Copy(myBytes, 0, ms, index, myBytes.Length)
            index += 2

            myBytes = ConvertShortToArray(.altitude)
            Array.Copy(myBytes, 0, ms, index, myBytes.Length)
            index += 2

            ms(index) = .IsValideGpsInfo
            index += 1

            ' temp times 100 in four digits: 25.5 gives 2550.
            myBytes = GetBCDArray(Convert.ToInt64(.temp * 100) / 1, 4, "")

            Array.Copy(myBytes, 0, ms, index, myBytes.Length)
            index += 2

            ' The heading times 100: 270 gives 27000.
            myBytes = ConvertShortToArray(.MyRecAngel * 100)

            Array.Copy(myBytes, 0, ms, index, myBytes.Length)
            index += 2


            myBytes = GetBCDArray(Convert.ToInt64(.voltage * 100) / 1, 4, "")
            Array.Copy(myBytes, 0, ms, index, myBytes.Length)

            index += 2

            ' Oil times 100 in six digits: 1234.56 gives 123456.
            myBytes = GetBCDArray(Convert.ToInt64(.Oil * 100) / 1, 6, "")
            Array.Copy(myBytes, 0, ms, index, myBytes.Length)
            index += 3

            myBytes = GetBCDArray(Convert.ToInt64(.Distance) / 1, 8, "")
            Array.Copy(myBytes, 0, ms, index, myBytes.Length)

        End With

        Return ms

    End Function

    Private disposedValue As Boolean

    ''' <summary>
    ''' Resets the main fields to their defaults (zero, Date.MinValue or Nothing) once;
    ''' disposedValue makes later calls do nothing. The sensor, ps, pd and counter fields keep their
    ''' values, and no other member checks disposedValue.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                With Me
                    .altitude = Nothing
                    .CurLoadOnTime = Nothing
                    .CurAccStateTime = Nothing

                    .DataUsage = Nothing
                    .Distance = Nothing
                    .IsLoadOn = Nothing
                    .IsPowerOn = Nothing
                    .IsValideGpsInfo = Nothing
                    .LastLoadOnState = Nothing
                    .LastLoadOnTime = Nothing
                    .LastAccStateTime = Nothing
                    .MyProtocolNo = Nothing
                    .MyRecAngel = Nothing
                    .MyRecBytesTotal = Nothing
                    .MyRecDate = Nothing
                    .MyRecInterval = Nothing
                    .MyRecLatitude = Nothing
                    .MyRecLongtitude = Nothing
                    .MyRecSpeed = Nothing
                    .MyRemoteHostIP = Nothing
                    .MyRemotePort = Nothing
                    .MySendInfoSeq = Nothing
                    .MyTerminalID = Nothing
                    .Oil = Nothing
                    .SystemTime = Nothing
                    .temp = Nothing
                    .voltage = Nothing
                    .Tag = Nothing
                    ' Setting VehicleSN to Nothing (0) also sets MyRecBytesTotal back to 0.
                    .VehicleSN = Nothing
                    .Vno = Nothing

                End With
            End If

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#Region ".GetFromClassDriverWorkLog"

    ''' <summary>
    ''' Copies a driver work log into this record and reuses fields for other data. The driver name
    ''' goes into MyRemoteHostIP, the driver ID into MyProtocolNo, and the work state into
    ''' MyRecBytesTotal, which also changes VehicleSN. Both timestamps take the log's creation date,
    ''' and dwl must not be Nothing.
    ''' </summary>
    Public Sub GetFromClassDriverWorkLog(ByVal dwl As ClassDriverWorkLog)

        With Me

            .MyRecDate = dwl.createDate
            .SystemTime = dwl.createDate
            .Vno = dwl.VehicleNo
            .MyTerminalID = dwl.terminalid
            .MyRemoteHostIP = dwl.DriverName

            .MyRecLongtitude = dwl.lng
            .MyRecLatitude = dwl.lat
            .Tag = dwl.tag
            .Distance = dwl.mile
            .Oil = dwl.oil
            .weight = dwl.weight
            .MyRecSpeed = dwl.speed
            .temp = dwl.temp

            .MyProtocolNo = dwl.driverID
            .MyRecBytesTotal = dwl.workState
        End With

    End Sub
#End Region

End Class
