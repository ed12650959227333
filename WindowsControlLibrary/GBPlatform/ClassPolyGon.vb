' Serialises a polygon region to and from bytes. The layout is a 4-byte region ID, a 2-byte
' property word, an optional 12-byte time window, an optional 3-byte speed limit, a 2-byte vertex
' count, then 8 bytes per vertex. The region header fields are inherited from the base class. The
' property word's ByTime and SpeedLimite flags decide which optional blocks are present in both
' directions, so they must be set before ToBytes, and FromBytes reads them before anything that
' depends on them. Each vertex is a ClassPolyGonSubItem that writes and reads its own 8 bytes.
Imports System
Imports WindowsControlLibrary.GBPlatform
Namespace GBPlatform
Public Class ClassPolyGon
    Inherits ClassRegionBasicClass
#Region "构造函数"
    ''' <summary>
    ''' Creates an empty vertex list so that AddSubItem and FromBytes can append to it straight
    ''' away.
    ''' </summary>
    Public Sub New()
        regionPointsListValue = New List(Of ClassPolyGonSubItem)
    End Sub
#End Region

#Region "公用属性"
    ''' <summary>
    ''' Refreshed only by ToBytes from the list's count, so after FromBytes or direct list edits it
    ''' may lag until the next serialisation.
    ''' </summary>
    Private regionPointsCountValue As UInt16

    Public ReadOnly Property RegionPointsCount As UInt16
        Get
            Return regionPointsCountValue
        End Get
    End Property

    Private regionPointsListValue As List(Of ClassPolyGonSubItem)

    Public Property RegionPointsList As List(Of ClassPolyGonSubItem)
        Get
            Return regionPointsListValue
        End Get
        Set(ByVal value As List(Of ClassPolyGonSubItem))
            regionPointsListValue = value
        End Set
    End Property
#End Region

#Region "公用方法"
    ''' <summary>
    ''' Starts with 8 bytes for the ID, the property word and the count, and enlarges the buffer
    ''' with Array.Resize before each optional block and each vertex. For example, with the time
    ''' window and speed limit both enabled and 3 vertices, the result is 8 + 12 + 3 + 3*8 = 47
    ''' bytes. Returns Nothing after logging any exception.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim c As Integer = 0
            Dim datas As Byte() = New Byte(7) {}
            With Me
                Dim byteTemp As Byte() = ConvertInt32ToArray(.RegionID)   '四字节 区域ID
                Array.Copy(byteTemp, 0, datas, c, byteTemp.Length)
                c += byteTemp.Length
                byteTemp = ConvertShortToArray(.RegionProperty.ToUshort) '2 自定义属性
                Array.Copy(byteTemp, 0, datas, c, byteTemp.Length)
                c += byteTemp.Length
                If .RegionProperty.ByTime = PropertyEnable.是 Then
                    ' The 12 bytes reserved here assume StartTime and EndTime are 6 bytes each,
                    ' which matches the 6 bytes per field that FromBytes reads.
                    Array.Resize(datas, datas.Length + 12)
                    byteTemp = .StartTime
                    Array.Copy(byteTemp, 0, datas, c, byteTemp.Length)
                    c += byteTemp.Length
                    byteTemp = .EndTime
                    Array.Copy(byteTemp, 0, datas, c, byteTemp.Length)
                    c += byteTemp.Length
                End If
                If .RegionProperty.SpeedLimite = PropertyEnable.是 Then
                    Array.Resize(datas, datas.Length + 3)
                    byteTemp = ConvertShortToArray(.MaxSpeed)
                    Array.Copy(byteTemp, 0, datas, c, byteTemp.Length)
                    c += byteTemp.Length
                    datas(c) = .ContinueTime
                    c += 1
                End If
                .regionPointsCountValue = CUShort(.RegionPointsList.Count)
                ' These 2 bytes take the last slots of the initial 8-byte buffer, at offset 6 when
                ' neither optional block is present.
                byteTemp = ConvertShortToArray(.RegionPointsCount)
                Array.Copy(byteTemp, 0, datas, c, byteTemp.Length)
                c += byteTemp.Length
                For Each vertex In .RegionPointsList
                    byteTemp = vertex.ToBytes
                    ' A vertex whose ToBytes returns Nothing contributes no bytes.
                    If byteTemp IsNot Nothing Then
                        Array.Resize(datas, datas.Length + byteTemp.Length)
                        Array.Copy(byteTemp, 0, datas, c, byteTemp.Length)
                        c += byteTemp.Length
                    End If
                Next
            End With
            Return datas
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPolyGon_ToBytes")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the fields in the same order ToBytes writes them. The stored vertex count is skipped,
    ''' and vertices are taken 8 bytes at a time until the body ends, appended to whatever
    ''' RegionPointsList already holds. Returns False after logging an exception, and fields set
    ''' before the failure keep their values.
    ''' </summary>
    Public Function FromBytes(ByVal body As Byte()) As Boolean
        Try
            Dim c As Integer = 0
            With Me
                .RegionID = GetDWordFromByte(body, c)   '四字节 区域ID
                c += 4
                .RegionProperty.FromUShort(GetWordFromByte(body, c)) '2 自定义属性
                c += 2
                If .RegionProperty.ByTime = PropertyEnable.是 Then
                    ' Copies into the existing StartTime and EndTime arrays, so each must already
                    ' be allocated with at least 6 bytes.
                    Array.Copy(body, c, .StartTime, 0, 6)
                    c += 6
                    Array.Copy(body, c, .EndTime, 0, 6)
                    c += 6
                End If
                If .RegionProperty.SpeedLimite = PropertyEnable.是 Then
                    .MaxSpeed = GetWordFromByte(body, c)
                    c += 2
                    .ContinueTime = body(c)
                    c += 1
                End If
                ' Skips the 2-byte vertex count, because the number of vertices is derived from
                ' the remaining length instead. For example, a 47-byte body with both optional
                ' blocks has its vertices at offsets 23, 31 and 39.
                c += 2
                While c < body.Length
                    Dim vertex As New ClassPolyGonSubItem
                    If vertex.FromBytes(body, c) Then
                        .RegionPointsList.Add(vertex)
                    End If
                    ' c advances by 8 whether or not the vertex parsed, because
                    ' ClassPolyGonSubItem.FromBytes receives the offset by value and cannot move
                    ' it.
                    c += 8
                End While
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPolyGon_FromBytes")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Converts both coordinates with ConvertJWDToInteger and appends them as a new vertex.
    ''' RegionPointsCount is not updated until the next ToBytes.
    ''' </summary>
    Public Sub AddSubItem(ByVal lat As Single, ByVal lng As Single)
        Try
            Dim vertex As New ClassPolyGonSubItem
            With vertex
                .PointLat = ConvertJWDToInteger(lat)
                .PointLng = ConvertJWDToInteger(lng)
            End With
            RegionPointsList.Add(vertex)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddSubItem")
        End Try
    End Sub
    ''' <summary>
    ''' Sets only the header fields and leaves the vertex list untouched. Dates are stored as BCD
    ''' via ConvertDateToBcd. Time and speed values are kept even when rr disables them, because
    ''' ToBytes checks rr's flags to decide whether to write them.
    ''' </summary>
    Public Sub Add(ByVal RegionID As Integer, ByVal StartTime As Date, ByVal EndTime As Date, ByVal MaxSpeed As UShort, ByVal overSpeedContinueTime As Byte, ByVal rr As ClassRegionRoadProperty)
        Try
            With Me
                .RegionID = RegionID
                .StartTime = ConvertDateToBcd(StartTime)
                .EndTime = ConvertDateToBcd(EndTime)
                .MaxSpeed = MaxSpeed
                .ContinueTime = overSpeedContinueTime
                .RegionProperty = rr
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPolyGon_Add")
        End Try
    End Sub
#End Region
End Class
''' <summary>
''' Holds one polygon vertex as two Int32 coordinates and serialises it to 8 bytes, latitude first.
''' </summary>
Public Class ClassPolyGonSubItem
#Region "公用属性"
    Private pointLatValue As Int32

    ''' <summary>
    ''' 纬度
    ''' </summary> 
    Public Property PointLat() As Int32
        Get
            Return pointLatValue
        End Get
        Set(ByVal value As Int32)
            pointLatValue = value
        End Set
    End Property

    Private pointLngValue As Int32

    ''' <summary>
    ''' 经度
    ''' </summary> 
    Public Property PointLng() As Int32
        Get
            Return pointLngValue
        End Get
        Set(ByVal value As Int32)
            pointLngValue = value
        End Set
    End Property
#End Region

#Region "公用方法"
    ''' <summary>
    ''' Writes latitude into bytes 0–3 and longitude into bytes 4–7 via ConvertInt32ToArray. On an
    ''' exception it logs and returns Nothing, which ClassPolyGon.ToBytes handles by leaving that
    ''' vertex out.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Dim datas As Byte() = New Byte(7) {}
        Dim c As Integer = 0
        Try
            With Me
                Dim byteTemp As Byte() = ConvertInt32ToArray(CUInt(.PointLat))
                Array.Copy(byteTemp, 0, datas, c, byteTemp.Length)
                c += byteTemp.Length

                byteTemp = ConvertInt32ToArray(CUInt(.PointLng))
                Array.Copy(byteTemp, 0, datas, c, byteTemp.Length)
                c += byteTemp.Length
            End With
            Return datas
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPolyGonSubItem_ToBytes")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads latitude at offset i and longitude at i + 4. Because i is passed ByVal, the increments
    ''' here never reach the caller, which must advance its own offset by 8.
    ''' </summary>
    Public Function FromBytes(ByVal body As Byte(), ByVal i As Integer) As Boolean
        Try
            With Me
                .PointLat = GetDWordFromByte(body, i)
                i += 4
                .PointLng = GetDWordFromByte(body, i)
                i += 4
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPolyGonSubItem_FromBytes")
        End Try
        Return False
    End Function
#End Region
End Class
End Namespace
