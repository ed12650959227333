' Builds and parses the binary form of a route. The route is a 20-byte header (4-byte ID, 2-byte
' property, 6-byte start and end times, 2-byte point count) followed by one fixed 25-byte record
' per route point. ClassRoad owns the header and the point list, and ClassRoadPointSubItem encodes
' each point. ClassSubRoadProperty packs four flags into the point's property byte, which decides
' which optional fields the point record holds. Add fills the header and AddSubItem appends
' points; ToBytes then writes everything, and FromBytes reads it back into an instance whose
' RoadProperty is already set.
Namespace GBPlatform
''' <summary>
''' 道路信息集合
''' </summary>
''' <remarks></remarks>
Public Class ClassRoad

    ''' <summary>
    ''' The 6-byte time arrays let FromBytes copy straight into them; Add replaces them with the
    ''' arrays from ModulePacket.ConvertDateToBcd.
    ''' </summary>
    Public Sub New()
        StartTime = New Byte(5) {}
        EndTime = New Byte(5) {}
    End Sub

    ''' <summary>
    ''' 所有的路径点坐标
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RoadPointList() As New List(Of ClassRoadPointSubItem)


    ''' <summary>
    ''' 路径点坐标个数
    ''' </summary>
    ''' <value></value>
    ''' <returns>2个字节</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property RoadPointsCount() As UInt16
        Get
            ' Derived from the list, so it always matches the number of points held; the count
            ' must stay within UInt16, 0 to 65535.
            Return RoadPointList.Count
        End Get
    End Property

    ''' <summary>
    ''' 结束时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EndTime() As Byte()

    ''' <summary>
    ''' 开始时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StartTime() As Byte()

    ''' <summary>
    ''' 道路属性
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RoadProperty() As ClassRegionRoadProperty

    ''' <summary>
    ''' 路径ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RoadID() As Int32


    ''' <summary>
    ''' 将路径信息转换为字节
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToBytes() As Byte()
        Try
            Dim i As Integer = 0
            ' The 20-byte header is sized for 4 + 2 + 6 + 6 + 2 bytes, which assumes both time
            ' arrays hold exactly 6 bytes.
            Dim r As Byte() = New Byte(19) {}
            With Me
                'region id
                Dim b As Byte() = ModulePacket.ConvertInt32ToArray(.RoadID)
                Array.Copy(b, 0, r, i, b.Length)
                i = i + b.Length

                'region property
                b = ModulePacket.ConvertShortToArray(.RoadProperty.ToUshort)
                Array.Copy(b, 0, r, i, b.Length)
                i = i + b.Length

                'start time
                b = .StartTime
                Array.Copy(b, 0, r, i, b.Length)
                i = i + b.Length
                'end time
                b = .EndTime
                Array.Copy(b, 0, r, i, b.Length)
                i = i + b.Length


                'point count
                b = ModulePacket.ConvertShortToArray(.RoadPointsCount)
                Array.Copy(b, 0, r, i, b.Length)
                i = i + b.Length
                'point list
                For Each rp As ClassRoadPointSubItem In .RoadPointList
                    b = rp.ToBytes
                    If (b Is Nothing) = False Then
                        ' The buffer grows by one record per point, and each point adds 25 bytes
                        ' because its ToBytes returns a fixed 25-byte array.
                        Array.Resize(r, r.Length + b.Length)
                        Array.Copy(b, 0, r, i, b.Length)
                        i = i + b.Length
                    End If
                Next

            End With
            Return r

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoad_ToBytes")
            ' Any failure, such as a Nothing RoadProperty, yields Nothing instead of a partial
            ' buffer.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 从其他格式转换为本格式
    ''' </summary>
    ''' <param name="body"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FromBytes(ByVal body As Byte()) As Boolean
        Try
            Dim i As Integer = 0
            With Me
                ' Fields are read in the order ToBytes writes them; the property is decoded into
                ' the existing RoadProperty, which must not be Nothing.
                .RoadID = ModulePacket.GetDWordFromByte(body, i)
                i = i + 4

                .RoadProperty.FromUShort(ModulePacket.GetWordFromByte(body, i))
                i = i + 2

                Array.Copy(body, i, .StartTime, 0, 6)
                i = i + 6

                Array.Copy(body, i, .EndTime, 0, 6)
                i = i + 6

                ' The stored count is skipped; points are read until the body ends, so the number
                ' parsed follows the body length, not the count.
                i = i + 2
                While i < body.Length
                    Dim cp As New ClassRoadPointSubItem
                    ' cp.FromBytes advances i by 25 for each good record; a failed record stops
                    ' the loop and keeps the points already read.
                    Dim s As Boolean = cp.FromBytes(body, i)
                    If s Then
                        ' Points are appended to the existing list, so calling FromBytes on an
                        ' instance that already holds points keeps the old ones.
                        .RoadPointList.Add(cp)
                    Else
                        Exit While
                    End If
                End While
            End With
            ' True means the header was read; it does not say how many points were parsed.
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoad_FromBytes")
            Return False
        End Try
    End Function

    Public Sub AddSubItem(ByVal PointID As Integer, ByVal subRoadID As Integer, _
                          ByVal lat As Single, ByVal lng As Single, ByVal RoadWidth As Byte, _
                            ByVal MaxDriveTime As UInt16, ByVal MinDriveTime As UInt16, ByVal MaxSpeed As UInt16, _
                            ByVal OverSpeedContinueTime As Byte, ByVal srp As ClassSubRoadProperty)
        Try
            Dim obj As New ClassRoadPointSubItem
            With obj
                .PointID = PointID
                .RoadID = subRoadID
                ' Latitude and longitude are converted from Single to the Int32 form the record
                ' stores, through ModulePacket.ConvertJWDToInteger.
                .PointLat = ModulePacket.ConvertJWDToInteger(lat)
                .PointLng = ModulePacket.ConvertJWDToInteger(lng)
                .RoadWidth = RoadWidth
                .MaxDriveTime = MaxDriveTime
                .MinDriveTime = MinDriveTime
                .MaxSpeed = MaxSpeed
                .OverSpeedContinueTime = OverSpeedContinueTime
                ' srp is kept by reference; ToBytes reads its flags to decide which optional
                ' fields to write, so it must not be Nothing.
                .SubRoadProperty = srp
            End With
            RoadPointList.Add(obj)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddSubItem")
        End Try
    End Sub

    Public Sub Add(ByVal RegionID As Integer, ByVal StartTime As Date, ByVal EndTime As Date, ByVal rp As ClassRegionRoadProperty)
        Try
            With Me
                ' RegionID becomes RoadID; the times are stored as BCD byte arrays and the
                ' property object is kept by reference.
                .RoadID = RegionID
                .StartTime = ModulePacket.ConvertDateToBcd(StartTime)
                .EndTime = ModulePacket.ConvertDateToBcd(EndTime)
                .RoadProperty = rp

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPolyGon_Add")
        End Try
    End Sub

End Class

''' <summary>
''' 一个道路点
''' </summary>
''' <remarks></remarks>
Public Class ClassRoadPointSubItem
    ''' <summary>
    ''' 超速持续时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OverSpeedContinueTime() As Byte
    ''' <summary>
    ''' 最高速度 km/h
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MaxSpeed() As UInt16

    ''' <summary>
    ''' 路段行驶时间不足下限
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MinDriveTime() As UInt16
    ''' <summary>
    ''' 路段行驶时间超过上限
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MaxDriveTime() As UInt16

    ''' <summary>
    ''' The flags in this object select which optional groups FromBytes and ToBytes handle;
    ''' FromBytes creates the object when it is Nothing.
    ''' </summary>
    Public Property SubRoadProperty() As ClassSubRoadProperty

    ''' <summary>
    ''' 路段宽度 公里
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RoadWidth() As Byte
    ''' <summary>
    ''' 拐点经度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PointLng() As Int32

    ''' <summary>
    ''' 拐点纬度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PointLat() As Int32

    ''' <summary>
    ''' 路段ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RoadID() As Int32
    ''' <summary>
    ''' 拐点ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _pointID As Integer
    Public Property PointID() As Integer
        Get
            Return _pointID
        End Get
        Set(value As Integer)
            _pointID = value
        End Set
    End Property


    ''' <summary>
    ''' Reads one 25-byte record: IDs and coordinates at 0-15, width at 16, property byte at 17,
    ''' then the groups enabled by the property bits, packed from 18 in the order ToBytes writes
    ''' them. i is ByRef and ends after the record; after a failure it may stop partway.
    ''' </summary>
    Public Function FromBytes(ByVal body As Byte(), ByRef i As Integer) As Boolean
        Dim start As Integer = i
        Try
            With Me
                '拐点ID
                .PointID = ModulePacket.GetDWordFromByte(body, i)
                i = i + 4

                .RoadID = ModulePacket.GetDWordFromByte(body, i)
                i = i + 4

                .PointLat = ModulePacket.GetDWordFromByte(body, i)
                i = i + 4

                .PointLng = ModulePacket.GetDWordFromByte(body, i)
                i = i + 4
                '拐点宽度
                .RoadWidth = body(i)
                i = i + 1

                If .SubRoadProperty Is Nothing Then .SubRoadProperty = New ClassSubRoadProperty
                .SubRoadProperty.FromByte(body(i))
                i = i + 1

                If .SubRoadProperty.DriveTime = PropertyEnable.是 Then
                    .MaxDriveTime = ModulePacket.GetWordFromByte(body, i)
                    i = i + 2
                    .MinDriveTime = ModulePacket.GetWordFromByte(body, i)
                    i = i + 2
                End If

                If .SubRoadProperty.SpeedLimite = PropertyEnable.是 Then
                    .MaxSpeed = ModulePacket.GetWordFromByte(body, i)
                    i = i + 2

                    .OverSpeedContinueTime = body(i)
                    i = i + 1
                End If

                ' A record always spans 25 bytes: 18 fixed bytes, plus 4 for drive times and 3 for
                ' speed when those are enabled. With both flags off, the 7 unused bytes are
                ' skipped and the next record starts at start + 25.
                i = start + 25


            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadPointSubItem_FromBytes")
            Return False
        End Try
    End Function

    Public Function ToBytes() As Byte()

        ' A zeroed 25-byte buffer fits the largest record (18 + 4 + 3). Fields whose flags are off
        ' leave their bytes zero, and speed data moves up to byte 18 when drive times are off.
        Dim o As Byte() = New Byte(24) {}
        Try
            With Me
                Dim i As Integer = 0
                Dim b As Byte() = ModulePacket.ConvertInt32ToArray(.PointID)
                Array.Copy(b, 0, o, i, b.Length)
                i = i + b.Length

                b = ModulePacket.ConvertInt32ToArray(.RoadID)
                Array.Copy(b, 0, o, i, b.Length)
                i = i + b.Length

                b = ModulePacket.ConvertInt32ToArray(.PointLat)
                Array.Copy(b, 0, o, i, b.Length)
                i = i + b.Length

                b = ModulePacket.ConvertInt32ToArray(.PointLng)
                Array.Copy(b, 0, o, i, b.Length)
                i = i + b.Length

                o(i) = .RoadWidth
                i = i + 1

                o(i) = .SubRoadProperty.ToByte
                i = i + 1

                ' Drive times are written before speed data, the same order FromBytes reads them
                ' in.
                If .SubRoadProperty.DriveTime = PropertyEnable.是 Then
                    b = ModulePacket.ConvertShortToArray(.MaxDriveTime)
                    Array.Copy(b, 0, o, i, b.Length)
                    i = i + b.Length

                    b = ModulePacket.ConvertShortToArray(.MinDriveTime)
                    Array.Copy(b, 0, o, i, b.Length)
                    i = i + b.Length
                End If

                If .SubRoadProperty.SpeedLimite = PropertyEnable.是 Then
                    b = ModulePacket.ConvertShortToArray(.MaxSpeed)
                    Array.Copy(b, 0, o, i, b.Length)
                    i = i + b.Length

                    o(i) = .OverSpeedContinueTime
                    i = i + 1

                End If

            End With
            Return o
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadPointSubItem_ToBytes")
            Return Nothing
        End Try
    End Function

End Class

''' <summary>
''' Four flags that make up a point's property byte; FromByte and ToByte map them to bits 0 to 3.
''' </summary>
Public Class ClassSubRoadProperty
    ''' <summary>
    ''' 拐点进/出 状态
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property JDStatus() As EnumGBJingDuStatus
    ''' <summary>
    ''' 拐点出/进 状态
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WdStatus() As EnumGBWeiduStatus
    ''' <summary>
    ''' 是否设置路段限速
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SpeedLimite() As PropertyEnable
    ''' <summary>
    ''' 是否设置路段行驶时间阀值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DriveTime() As PropertyEnable

    ''' <summary>
    ''' Bit 0 is DriveTime, bit 1 SpeedLimite, bit 2 WdStatus and bit 3 JDStatus, and bits 4 to 7
    ''' are ignored; for example, 0x05 gives DriveTime 1, SpeedLimite 0, WdStatus 1 and JDStatus 0.
    ''' </summary>
    Public Function FromByte(ByVal rp As Byte) As Boolean
        Dim i As Integer = 0
        Try
            With Me
                ' i And 7 keeps the shift count within 0 to 7.
                .DriveTime = (rp >> (i And 7)) And 1
                i = i + 1
                .SpeedLimite = (rp >> (i And 7)) And 1
                i = i + 1
                .WdStatus = (rp >> (i And 7)) And 1
                i = i + 1
                .JDStatus = (rp >> (i And 7)) And 1
                i = i + 1
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassSubRoadProperty_FromByte")
            Return False
        End Try

    End Function
    Public Function ToByte() As Byte
        Dim i As Integer = 0
        Dim rt As Integer = 0
        Try
            With Me
                ' Each flag value is weighted by 2^i, the reverse of FromByte. 2 ^ i is a Double,
                ' so the sum passes through Double before being stored in Integer; for example,
                ' DriveTime 1 and SpeedLimite 1 give 1 + 2 = 3.
                rt = rt + .DriveTime * 2 ^ i
                i = i + 1
                rt = rt + .SpeedLimite * 2 ^ i
                i = i + 1
                rt = rt + .WdStatus * 2 ^ i
                i = i + 1
                rt = rt + .JDStatus * 2 ^ i
                i = i + 1
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassSubRoadProperty_ToByte")
        End Try
        ' rt is narrowed to Byte on return; after an exception it holds only the flags added so
        ' far.
        Return rt

    End Function
End Class

End Namespace
