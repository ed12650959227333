' Encodes and decodes byte-level message bodies that set rectangular or circular regions and that
' delete regions by ID. ClassRectangleRegion and ClassCircleRegion hold a one-byte set type and a
' list of sub-items. Their ToBytes writes the set type, a one-byte item count and then each
' sub-item's own bytes. Their FromBytes reads these back by passing one ByRef offset through each
' sub-item's FromBytes until the body runs out. The ByTime and SpeedLimite bits of each item's
' ClassRegionRoadProperty decide whether the optional time and speed blocks exist, so those bits
' are decoded before the blocks they control. ToBytes, FromBytes, ToUshort and FromUShort catch
' exceptions, log them and return Nothing, False or 0 rather than throwing; Add only logs.
Imports ClosedXML
Imports ClosedXML.Excel
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Namespace GBPlatform
#Region "区域和路线"
    ''' <summary>
    ''' 矩形区域
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClassRectangleRegion
        ''' <summary>
        ''' The set type is written as the first byte of the body. FromBytes stores whatever byte it
        ''' finds there, so a value other than 0, 1 or 2 passes through unchecked.
        ''' </summary>
        Enum EnumSetType As Integer '设置属性
            更新区域 = 0
            追加区域 = 1
            修改区域 = 2
        End Enum
        ''' <summary>
        ''' One set type covers the whole message. Add overwrites it on every call, so the last Add
        ''' decides it for all items.
        ''' </summary>
        Private setTypeValue As EnumSetType
        ''' <summary>
        ''' Items are encoded in list order. FromBytes appends to this list without clearing it, so
        ''' decoding into an instance that already holds items keeps the old ones.
        ''' </summary>
        Private regionListValue As New List(Of ClassRectangleSubItem)

        ''' <summary>
        ''' Builds the body as set type, item count, then each item's bytes. The two header bytes
        ''' are preallocated and the array grows by each item's length. Example: two rectangles with
        ''' neither the time bit nor the speed bit set give 2 + 22 + 22 = 46 bytes.
        ''' </summary>
        Public Function ToBytes() As Byte()
            Try
                Dim datas(1) As Byte
                Dim j As Integer = 0
                With Me
                    datas(j) = .SetType
                    j += 1
                    ' The count is a single byte, so the list must hold at most 255 items for it
                    ' to fit.
                    datas(j) = .RegionCount
                    j += 1
                    For Each item As ClassRectangleSubItem In .RegionList
                        With item
                            ' An item whose ToBytes fails returns Nothing and contributes no bytes
                            ' to the body.
                            Dim data As Byte() = item.ToBytes
                            If Not data Is Nothing Then
                                ' Resize keeps the bytes already written and adds room at the end.
                                ' j always points at the first free byte, which is where the next
                                ' item's bytes go.
                                Array.Resize(datas, datas.Length + data.Length)
                                Array.Copy(data, 0, datas, j, data.Length)
                                j += data.Length
                            End If
                        End With
                    Next
                End With
                Return datas
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRectangleRegion_ToBytes")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Reads the layout written by ToBytes. The count byte is skipped rather than used: items
        ''' are parsed one after another until the offset reaches the end of body, so the number
        ''' decoded comes from the data length. A sub-item that fails to parse stops the loop, yet
        ''' the method still returns True with the items read so far. Only an exception at this
        ''' level, such as an empty or Nothing body, gives False.
        ''' </summary>
        Public Function FromBytes(ByVal body() As Byte) As Boolean
            Try
                Dim i As Integer = 0
                With Me
                    .SetType = body(i)
                    i += 1
                    i += 1 '区域计数
                    While (i < body.Length)
                        Dim p As New ClassRectangleSubItem
                        ' p.FromBytes moves i forward by reference past the bytes it consumed, so
                        ' the next item starts where this one ended. A failing item can leave i
                        ' part way through its bytes.
                        Dim flag As Boolean = p.FromBytes(body, i)
                        If flag Then
                            .RegionList.Add(p)
                        Else
                            Exit While
                        End If
                    End While
                End With
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRectangleRegion_FromBytes")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Appends one rectangle. Coordinates pass through ConvertJWDToInteger and times through
        ''' ConvertDateToBcd before storage, so the item holds encoded values ready for ToBytes. The
        ''' ByTime and SpeedLimite bits of rr decide whether the times and the speed are written at
        ''' all. rr is a class instance stored by reference, so items built with the same rr share
        ''' one property set.
        ''' </summary>
        Public Sub Add(ByVal setType As EnumSetType, ByVal regionID As Integer, ByVal leftTopLat As Single, ByVal leftTopLng As Single, ByVal rightDownLat As Single, ByVal rightDownLng As Single, ByVal startTime As Date, ByVal endTime As Date, ByVal maxSpeed As UShort, ByVal overSpeedContinueTime As Byte, ByVal rr As ClassRegionRoadProperty)
            Try
                Dim item As New ClassRectangleSubItem
                With item
                    .RegionID = regionID
                    .RegionProperty = rr
                    .leftTopLat = ConvertJWDToInteger(leftTopLat)
                    .LeftTopLng = ConvertJWDToInteger(leftTopLng)
                    .RightDownLat = ConvertJWDToInteger(rightDownLat)
                    .RightDownLng = ConvertJWDToInteger(rightDownLng)
                    .StartTime = ConvertDateToBcd(startTime)
                    .EndTime = ConvertDateToBcd(endTime)
                    .MaxSpeed = maxSpeed
                    .ContinueTime = overSpeedContinueTime
                End With
                Me.SetType = setType
                Me.RegionList.Add(item)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCircleRegion_Add")
            End Try
        End Sub


        Public Property SetType() As EnumSetType
            Get
                Return setTypeValue
            End Get
            Set(ByVal value As EnumSetType)
                setTypeValue = value
            End Set
        End Property

        ''' <summary>
        ''' Computed from the list on every read, so it always matches RegionList. FromBytes does
        ''' not compare it with the count byte in the body.
        ''' </summary>
        Public ReadOnly Property RegionCount() As Byte
            Get
                Return RegionList.Count
            End Get
        End Property

        ''' <summary>
        ''' Assigning a new list replaces the items that RegionCount and ToBytes use.
        ''' </summary>
        Public Property RegionList() As List(Of ClassRectangleSubItem)
            Get
                Return regionListValue
            End Get
            Set(ByVal value As List(Of ClassRectangleSubItem))
                regionListValue = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' 圆形区域
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClassCircleRegion
        ''' <summary>
        ''' Same three set types as the rectangle message, written as the first body byte.
        ''' </summary>
        Enum EnumSetType As Integer '设置属性
            更新区域 = 0
            追加区域 = 1
            修改区域 = 2
        End Enum
        ''' <summary>
        ''' Holds the set type for the whole message. Each Add overwrites it.
        ''' </summary>
        Private setTypeValue As EnumSetType
        Private regionListValue As New List(Of ClassCircleSubItem)

        ''' <summary>
        ''' Uses the same layout as the rectangle message: set type, one-byte count (at most 255
        ''' items), then each item's bytes. Example: one circle with both ByTime and SpeedLimite set
        ''' takes 18 + 12 + 3 = 33 bytes, giving a 35-byte body.
        ''' </summary>
        Public Function ToBytes() As Byte()
            Try
                Dim datas(1) As Byte
                Dim i As Integer = 0
                With Me
                    datas(i) = .SetType
                    i += 1
                    datas(i) = .RegionCount
                    i += 1
                    For Each item As ClassCircleSubItem In .RegionList
                        Dim data() As Byte = item.ToBytes
                        If data IsNot Nothing Then
                            Array.Resize(datas, datas.Length + data.Length)
                            Array.Copy(data, 0, datas, i, data.Length)
                            i += data.Length
                        End If
                    Next
                End With
                Return datas
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCircleRegion_ToBytes")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Parses the same way as the rectangle message. The count byte is skipped, items are read
        ''' until the body ends, and a failing item stops the loop while the result is still True.
        ''' </summary>
        Public Function FromBytes(ByVal body() As Byte) As Boolean
            Try
                Dim i As Integer = 0
                With Me
                    .SetType = body(i)
                    i += 1
                    i += 1 '区域计数
                    While i < body.Length
                        Dim p As New ClassCircleSubItem
                        ' The shared offset i is advanced by the item parser. Each loop pass
                        ' starts at the byte after the previous item.
                        Dim flag As Boolean = p.FromBytes(body, i)
                        If flag Then
                            .RegionList.Add(p)
                        Else
                            Exit While
                        End If
                    End While
                End With
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCircleRegion_FromBytes")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Appends one circle. The centre coordinates are converted with ConvertJWDToInteger, but
        ''' radius is stored exactly as given. As with rectangles, the set type is overwritten and
        ''' rr is shared by reference.
        ''' </summary>
        Public Sub Add(ByVal setType As EnumSetType, ByVal regionID As Integer, ByVal centerLat As Single, ByVal centerLng As Single, ByVal radius As Integer, ByVal startTime As Date, ByVal endTime As Date, ByVal maxSpeed As UShort, ByVal overSpeedContinueTime As Byte, ByVal rr As ClassRegionRoadProperty)
            Try
                Dim item As New ClassCircleSubItem
                With item
                    .RegionID = regionID
                    .RegionProperty = rr
                    .CenterLat = ConvertJWDToInteger(centerLat)
                    .CenterLng = ConvertJWDToInteger(centerLng)
                    .Radius = radius
                    .StartTime = ConvertDateToBcd(startTime)
                    .EndTime = ConvertDateToBcd(endTime)
                    .MaxSpeed = maxSpeed
                    .ContinueTime = overSpeedContinueTime
                End With
                Me.SetType = setType
                Me.RegionList.Add(item)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCircleRegion_Add")
            End Try
        End Sub
        Public Property SetType() As EnumSetType
            Get
                Return setTypeValue
            End Get
            Set(ByVal value As EnumSetType)
                setTypeValue = value
            End Set
        End Property

        Public ReadOnly Property RegionCount() As Byte
            Get
                Return RegionList.Count
            End Get
        End Property

        Public Property RegionList() As List(Of ClassCircleSubItem)
            Get
                Return regionListValue
            End Get
            Set(ByVal value As List(Of ClassCircleSubItem))
                regionListValue = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' The fixed part is 22 bytes: region ID (4), property word (2), then four 4-byte corner values
    ''' in the order left-top latitude, left-top longitude, right-down latitude, right-down
    ''' longitude. The optional time and speed blocks follow it.
    ''' </summary>
    Public Class ClassRectangleSubItem
        Inherits ClassRegionBasicClass
        Private leftTopLatValue As Integer
        Private leftTopLngValue As Integer
        Private RightDownLatValue As Integer
        Private RightDownLngValue As Integer

        ''' <summary>
        ''' Reads one item starting at i and advances i by reference. The property word must be
        ''' decoded first, because its ByTime and SpeedLimite bits decide whether 12 time bytes and
        ''' 3 speed bytes follow. If the body is too short, a read throws and the method returns
        ''' False, with i left after the last field that was read.
        ''' </summary>
        Public Function FromBytes(ByVal body() As Byte, ByRef i As Integer) As Boolean
            Try
                With Me
                    .RegionID = GetDWordFromByte(body, i)
                    i += 4
                    ' Decodes into the property object this item already owns, updating it in
                    ' place.
                    .RegionProperty.FromUShort(GetWordFromByte(body, i))
                    i += 2
                    .leftTopLat = GetDWordFromByte(body, i)
                    i += 4
                    .LeftTopLng = GetDWordFromByte(body, i)
                    i += 4
                    .RightDownLat = GetDWordFromByte(body, i)
                    i += 4
                    .RightDownLng = GetDWordFromByte(body, i)
                    i += 4
                    If .RegionProperty.ByTime = PropertyEnable.是 Then
                        ' Copies into the 6-byte arrays created by the base constructor. If fewer
                        ' than 6 bytes remain, Array.Copy throws and the result is False.
                        Array.Copy(body, i, .StartTime, 0, 6)
                        i += 6
                        Array.Copy(body, i, .EndTime, 0, 6)
                        i += 6
                    End If
                    ' The speed block is a 2-byte maximum speed followed by a 1-byte continue
                    ' time, 3 bytes in all.
                    If .RegionProperty.SpeedLimite = PropertyEnable.是 Then
                        .MaxSpeed = GetWordFromByte(body, i)
                        i += 2
                        .ContinueTime = body(i)
                        i += 1
                    End If
                End With
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRectangleSubItem_FromBytes")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Starts with the 22 fixed bytes. It grows by 12 when ByTime is set and by 3 when
        ''' SpeedLimite is set, so the length is 22, 25, 34 or 37. The field order must match
        ''' FromBytes exactly.
        ''' </summary>
        Public Function ToBytes() As Byte()
            Dim datas(21) As Byte
            Dim i As Integer = 0
            Try
                With Me
                    Dim data() As Byte = ConvertInt32ToArray(.RegionID)
                    Array.Copy(data, 0, datas, i, data.Length) '区域ID
                    i += data.Length
                    data = ConvertShortToArray(.RegionProperty.ToUshort)
                    Array.Copy(data, 0, datas, i, data.Length) '属性
                    i += data.Length
                    data = ConvertInt32ToArray(.leftTopLat)
                    Array.Copy(data, 0, datas, i, data.Length)  '左上点纬度
                    i += data.Length
                    data = ConvertInt32ToArray(.LeftTopLng)
                    Array.Copy(data, 0, datas, i, data.Length) '左上点经度
                    i += data.Length
                    data = ConvertInt32ToArray(.RightDownLat)
                    Array.Copy(data, 0, datas, i, data.Length) '右下点纬度
                    i += data.Length
                    data = ConvertInt32ToArray(.RightDownLng)
                    Array.Copy(data, 0, datas, i, data.Length) '右下点经度
                    i += data.Length
                    ' The array grows by a fixed 12, so StartTime and EndTime must each be 6
                    ' bytes. A longer array makes Array.Copy throw and ToBytes return Nothing.
                    If .RegionProperty.ByTime = PropertyEnable.是 Then
                        Array.Resize(datas, datas.Length + 12)
                        data = .StartTime
                        Array.Copy(data, 0, datas, i, data.Length) '开始时间
                        i += data.Length
                        data = .EndTime
                        Array.Copy(data, 0, datas, i, data.Length) '结束时间
                        i += data.Length
                    End If
                    If .RegionProperty.SpeedLimite = PropertyEnable.是 Then
                        Array.Resize(datas, datas.Length + 3)
                        data = ConvertShortToArray(.MaxSpeed)
                        Array.Copy(data, 0, datas, i, data.Length) '最高速度
                        i += data.Length
                        ' ContinueTime is written directly as one byte, completing the 3 bytes
                        ' added by the resize above.
                        datas(i) = .ContinueTime '持续时间
                        i += 1
                    End If
                End With
                Return datas
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRectangleSubItem_ToBytes")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Holds the encoded integer produced by ConvertJWDToInteger or read from the body, not a
        ''' value in degrees. The same applies to the other three corners.
        ''' </summary>
        Public Property leftTopLat() As Integer
            Get
                Return leftTopLatValue
            End Get
            Set(ByVal value As Integer)
                leftTopLatValue = value
            End Set
        End Property

        Public Property LeftTopLng() As Integer
            Get
                Return leftTopLngValue
            End Get
            Set(ByVal value As Integer)
                leftTopLngValue = value
            End Set
        End Property

        Public Property RightDownLat() As Integer
            Get
                Return RightDownLatValue
            End Get
            Set(ByVal value As Integer)
                RightDownLatValue = value
            End Set
        End Property

        Public Property RightDownLng() As Integer
            Get
                Return RightDownLngValue
            End Get
            Set(ByVal value As Integer)
                RightDownLngValue = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' The fixed part is 18 bytes: region ID, property word (2 bytes), centre latitude, centre
    ''' longitude and radius, each of the others 4 bytes. The optional time and speed blocks follow
    ''' it, as for rectangles.
    ''' </summary>
    Public Class ClassCircleSubItem
        Inherits ClassRegionBasicClass
        Private centerLatValue As Integer
        Private centerLngValue As Integer
        Private radiusValue As Integer

        ''' <summary>
        ''' Follows the same rule as the rectangle parser. The property word is read before the
        ''' optional blocks it controls, and i advances by reference across calls.
        ''' </summary>
        Public Function FromBytes(ByVal body() As Byte, ByRef i As Integer) As Boolean
            Try
                With Me
                    .RegionID = GetDWordFromByte(body, i)
                    i += 4
                    .RegionProperty.FromUShort(GetWordFromByte(body, i))
                    i += 2
                    .CenterLat = GetDWordFromByte(body, i)
                    i += 4
                    .CenterLng = GetDWordFromByte(body, i)
                    i += 4
                    ' The radius is read as a 4-byte value, like the coordinates.
                    .Radius = GetDWordFromByte(body, i)
                    i += 4
                    If .RegionProperty.ByTime = PropertyEnable.是 Then
                        Array.Copy(body, i, .StartTime, 0, 6)
                        i += 6
                        Array.Copy(body, i, .EndTime, 0, 6)
                        i += 6
                    End If
                    If .RegionProperty.SpeedLimite = PropertyEnable.是 Then
                        .MaxSpeed = GetWordFromByte(body, i)
                        i += 2
                        .ContinueTime = body(i)
                        i += 1
                    End If
                End With
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCircleSubItem_FromBytes")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Gives a length of 18, 21, 30 or 33 depending on the ByTime and SpeedLimite bits.
        ''' StartTime and EndTime must be 6 bytes each to fit the 12-byte growth.
        ''' </summary>
        Public Function ToBytes() As Byte()
            Dim datas(17) As Byte
            Dim i As Integer = 0
            Try
                With Me
                    Dim data() As Byte = ConvertInt32ToArray(.RegionID)
                    Array.Copy(data, 0, datas, i, data.Length) '区域ID
                    i += data.Length
                    data = ConvertShortToArray(.RegionProperty.ToUshort)
                    Array.Copy(data, 0, datas, i, data.Length) '属性
                    i += data.Length
                    data = ConvertInt32ToArray(.CenterLat)
                    Array.Copy(data, 0, datas, i, data.Length)  '中心纬度
                    i += data.Length
                    data = ConvertInt32ToArray(.CenterLng)
                    Array.Copy(data, 0, datas, i, data.Length) '中心经度
                    i += data.Length
                    data = ConvertInt32ToArray(.Radius)
                    Array.Copy(data, 0, datas, i, data.Length) '半径
                    i += data.Length
                    If .RegionProperty.ByTime = PropertyEnable.是 Then
                        ' data refers to StartTime rather than datas, so fetching it before the
                        ' resize does not matter.
                        data = .StartTime
                        Array.Resize(datas, datas.Length + 12)
                        Array.Copy(data, 0, datas, i, data.Length) '开始时间
                        i += data.Length
                        data = .EndTime
                        Array.Copy(data, 0, datas, i, data.Length) '结束时间
                        i += data.Length
                    End If
                    If .RegionProperty.SpeedLimite = PropertyEnable.是 Then
                        Array.Resize(datas, datas.Length + 3)
                        data = ConvertShortToArray(.MaxSpeed)
                        Array.Copy(data, 0, datas, i, data.Length) '最高速度
                        i += data.Length
                        datas(i) = .ContinueTime '持续时间
                        i += 1
                    End If
                End With
                Return datas
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCircleSubItem_ToBytes")
            End Try
            Return Nothing
        End Function
        Public Property CenterLat() As Integer
            Get
                Return centerLatValue
            End Get
            Set(ByVal value As Integer)
                centerLatValue = value
            End Set
        End Property

        Public Property CenterLng() As Integer
            Get
                Return centerLngValue
            End Get
            Set(ByVal value As Integer)
                centerLngValue = value
            End Set
        End Property

        Public Property Radius() As Integer
            Get
                Return radiusValue
            End Get
            Set(ByVal value As Integer)
                radiusValue = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds the fields common to both shapes. MaxSpeed and ContinueTime default to 0, and each
    ''' instance gets its own property object.
    ''' </summary>
    Public Class ClassRegionBasicClass
        Private regionIDValue As Integer
        Private regionPropertyValue As New ClassRegionRoadProperty
        ''' <summary>
        ''' Held by reference: the setter keeps the array it is given, and FromBytes copies into
        ''' that same array, so a caller's array passed in here is overwritten on decode.
        ''' </summary>
        Private startTimeValue() As Byte
        Private endTimeValue() As Byte
        Private maxSpeedValue As UShort
        Private continueTimeValue As Byte
        ''' <summary>
        ''' Allocates the two 6-byte time arrays so FromBytes can copy into them and ToBytes writes
        ''' six zero bytes for any time never set.
        ''' </summary>
        Public Sub New()
            StartTime = New Byte(5) {}
            EndTime = New Byte(5) {}
        End Sub
        Public Property RegionID() As Integer
            Get
                Return regionIDValue
            End Get
            Set(ByVal value As Integer)
                regionIDValue = value
            End Set
        End Property
        Public Property RegionProperty() As ClassRegionRoadProperty
            Get
                Return regionPropertyValue
            End Get
            Set(ByVal value As ClassRegionRoadProperty)
                regionPropertyValue = value
            End Set
        End Property
        Public Property StartTime() As Byte()
            Get
                Return startTimeValue
            End Get
            Set(ByVal value As Byte())
                startTimeValue = value
            End Set
        End Property
        Public Property EndTime() As Byte()
            Get
                Return endTimeValue
            End Get
            Set(ByVal value As Byte())
                endTimeValue = value
            End Set
        End Property

        Public Property MaxSpeed() As UShort
            Get
                Return maxSpeedValue
            End Get
            Set(ByVal value As UShort)
                maxSpeedValue = value
            End Set
        End Property

        Public Property ContinueTime() As Byte
            Get
                Return continueTimeValue
            End Get
            Set(ByVal value As Byte)
                continueTimeValue = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Holds the flags packed into the 16-bit property word. After FromUShort each flag holds the
    ''' raw bit value 0 or 1 as its PropertyEnable value.
    ''' </summary>
    Public Class ClassRegionRoadProperty
        Private navigateValue As PropertyEnable
        Private oneKeyNaviValue As PropertyEnable
        Private outRegionAlertToPlatformValue As PropertyEnable '超出报警给平台
        Private outRegionAlertToDriverValue As PropertyEnable
        Private inZoneAlertToPlatformValue As PropertyEnable
        Private inZoneAlertToDriverValue As PropertyEnable
        Private speedLimiteValue As PropertyEnable
        Private byTimeValue As PropertyEnable

        ''' <summary>
        ''' Bit map: bit 0 ByTime, bit 1 SpeedLimite, bit 2 InZoneAlertToDriver, bit 3 InZoneAlertToPlatform, bit 4
        ''' OutRegionAlertToDriver, bit 5 OutRegionAlertToPlatform, bit 12 OneKeyNavi, bit 13
        ''' navigate. Bits 6 to 11 are not read here. ToUshort must use the same
        ''' positions.
        ''' </summary>
        Public Function FromUShort(ByVal rp As UInt16) As Boolean
            Dim i As Integer = 0
            Try
                With Me
                    ' Each flag is isolated by shifting its bit to position 0 and masking with 1.
                    ' Mod &H10 keeps the shift count within 0 to 15. Example: rp = &H2003 sets
                    ' ByTime, SpeedLimite and navigate to 1 and every other flag to 0.
                    .ByTime = ((rp >> (i Mod &H10)) And &H1)
                    i += 1
                    ' Bit 1 holds SpeedLimite.
                    .SpeedLimite = ((rp >> (i Mod &H10)) And &H1)
                    i += 1
                    .InZoneAlertToDriver = ((rp >> (i Mod &H10)) And &H1)
                    i += 1
                    .InZoneAlertToPlatform = ((rp >> (i Mod &H10)) And &H1)
                    i += 1
                    .OutRegionAlertToDriver = ((rp >> (i Mod &H10)) And &H1)
                    i += 1
                    .OutRegionAlertToPlatform = ((rp >> (i Mod &H10)) And &H1)
                    i += 1
                    i += 1
                    i += 1
                    i += 1
                    i = 12
                    .OneKeyNavi = ((rp >> (i Mod &H10)) And &H1)
                    i = 13
                    .navigate = ((rp >> (i Mod &H10)) And &H1)
                End With
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRegionRoadProperty_FromUshort")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Rebuilds the word by adding each flag times its bit weight. Each flag must hold 0 or 1,
        ''' since a larger value would carry into neighbouring bits. Example: ByTime, SpeedLimite
        ''' and navigate set to 1 give 1 + 2 + 8192 = 8195, which is &amp;H2003, the word decoded in
        ''' FromUShort's example.
        ''' </summary>
        Public Function ToUshort() As UInt16
            Dim i As Integer = 0
            Dim rp As Integer = 0
            Try
                With Me
                    ' 2 ^ i is a Double. The products are exact for these small powers and are
                    ' converted back to Integer when added to rp.
                    rp += .ByTime * 2 ^ i
                    i += 1
                    ' Bit 1 holds SpeedLimite, matching FromUShort.
                    rp += .SpeedLimite * 2 ^ i
                    i += 1
                    rp += .InZoneAlertToDriver * 2 ^ i
                    i += 1
                    rp += .InZoneAlertToPlatform * 2 ^ i
                    i += 1
                    rp += .OutRegionAlertToDriver * 2 ^ i
                    i += 1
                    rp += .OutRegionAlertToPlatform * 2 ^ i
                    i += 1
                    i += 1
                    i += 1
                    i = 12
                    rp += .OneKeyNavi * 2 ^ i
                    i = 13
                    rp += .navigate * 2 ^ i
                End With
                ' rp is an Integer converted to UInt16 on return. With every flag at 0 or 1 it
                ' stays within 0 to 12351.
                Return rp
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRegionRoadProperty_ToUshort")
            End Try
            Return 0
        End Function

        Public Property navigate() As PropertyEnable
            Get
                Return navigateValue
            End Get
            Set(ByVal value As PropertyEnable)
                navigateValue = value
            End Set
        End Property

        Public Property OneKeyNavi() As PropertyEnable
            Get
                Return oneKeyNaviValue
            End Get
            Set(ByVal value As PropertyEnable)
                oneKeyNaviValue = value
            End Set
        End Property

        Public Property OutRegionAlertToPlatform() As PropertyEnable
            Get
                Return outRegionAlertToPlatformValue
            End Get
            Set(ByVal value As PropertyEnable)
                outRegionAlertToPlatformValue = value
            End Set
        End Property

        Public Property OutRegionAlertToDriver() As PropertyEnable
            Get
                Return outRegionAlertToDriverValue
            End Get
            Set(ByVal value As PropertyEnable)
                outRegionAlertToDriverValue = value
            End Set
        End Property

        Public Property InZoneAlertToPlatform() As PropertyEnable
            Get
                Return inZoneAlertToPlatformValue
            End Get
            Set(ByVal value As PropertyEnable)
                inZoneAlertToPlatformValue = value
            End Set
        End Property

        Public Property InZoneAlertToDriver() As PropertyEnable
            Get
                Return inZoneAlertToDriverValue
            End Get
            Set(ByVal value As PropertyEnable)
                inZoneAlertToDriverValue = value
            End Set
        End Property

        Public Property SpeedLimite() As PropertyEnable
            Get
                Return speedLimiteValue
            End Get
            Set(ByVal value As PropertyEnable)
                speedLimiteValue = value
            End Set
        End Property

        Public Property ByTime() As PropertyEnable
            Get
                Return byTimeValue
            End Get
            Set(ByVal value As PropertyEnable)
                byTimeValue = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 区域或路线删除
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClassRegionDelete
        ''' <summary>
        ''' The IDs are written in list order. FromBytes appends to this list without clearing it.
        ''' </summary>
        Private regionIDListValue As New List(Of Integer)

        ''' <summary>
        ''' Builds a body of one count byte followed by 4 bytes per ID. Example: IDs 5 and 9 give 1
        ''' + 4 + 4 = 9 bytes, and an empty list gives the single byte 0. The list must hold at most
        ''' 255 IDs to fit the count.
        ''' </summary>
        Public Function ToBytes() As Byte()
            Try
                Dim datas(0) As Byte
                Dim i As Integer = 0
                datas(i) = RegionCount
                i += 1

                For Each item As Integer In RegionIDList
                    Dim data() As Byte = ConvertInt32ToArray(item)
                    Array.Resize(datas, datas.Length + data.Length)
                    Array.Copy(data, 0, datas, i, data.Length)
                    i += data.Length
                Next
                Return datas
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRegionDelete_ToBytes")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Skips the count byte and reads 4-byte IDs until the end of body, so the number of IDs
        ''' comes from the body length. If a read near the end throws, the IDs already added stay in
        ''' the list and the method returns False.
        ''' </summary>
        Public Function FromBytes(ByVal body() As Byte) As Boolean
            Try
                Dim i As Integer = 0
                With Me
                    i += 1
                    While i < body.Length
                        .RegionIDList.Add(GetDWordFromByte(body, i))
                        i += 4
                    End While
                End With
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRegionDelete_FromBytes")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Computed from the list on every read, so it always matches RegionIDList.
        ''' </summary>
        Public ReadOnly Property RegionCount() As Byte
            Get
                Return RegionIDList.Count
            End Get
        End Property
        Public Property RegionIDList() As List(Of Integer)
            Get
                Return regionIDListValue
            End Get
            Set(ByVal value As List(Of Integer))
                regionIDListValue = value
            End Set
        End Property
    End Class

#End Region
End Namespace
