Namespace GBPlatform
''' <summary>
''' 基本位置信息（28字节）：报警标志4、状态4、纬度4、经度4、高程2、速度2、方向2、时间BCD6。
''' 纬度、经度为以度为单位的值乘以10的6次方。
''' </summary>
Public Class ClassGBBasicPositionInfo
    ''' <summary>
    ''' Both property defaults are created up front, so ToBytes can run on a new instance without
    ''' FromBytes having filled these objects first.
    ''' </summary>
    Public Property AlertFlag As New ClassGBPositionAlert
    Public Property Status As New ClassGBPositionStatus
    ''' <summary>
    ''' Degrees times 10^6, as in the class summary: 39.9 degrees is stored as 39900000.
    ''' </summary>
    Public Property Lat As Integer
    Public Property Lng As Integer
    Public Property Elevation As UInt16
    Public Property Speed As UInt16
    Public Property Angle As UInt16
    ''' <summary>
    ''' YYMMDDhhmmss
    ''' </summary>
    Public Property DateBCD As String
    ''' <summary>
    ''' Set only by FromBytes from its sC argument and never written by ToBytes, so it does not
    ''' round-trip through the 28 bytes.
    ''' </summary>
    Public Property SimCard As String

    ''' <summary>
    ''' 从28字节位置基本信息解析
    ''' </summary>
    Public Function FromBytes(ByVal body As Byte(), ByVal sC As String) As Boolean
        ' A body shorter than 28 bytes throws partway through. That exception is logged and gives
        ' False, but fields assigned before the throw keep their new values.
        Try
            Dim startIndex As Integer = 0
            Dim alert As New ClassGBPositionAlert
            ' A rejected alert value returns False before any property has been changed.
            If Not alert.FromInt(GetDWordFromByte(body, startIndex)) Then
                Return False
            End If
            Me.AlertFlag = alert
            startIndex += 4
            Dim st As New ClassGBPositionStatus
            ' The status result is not checked, unlike the alert flag above.
            st.GetPositionStatus(GetDWordFromByte(body, startIndex))
            Me.Status = st
            startIndex += 4
            Me.Lat = GetDWordFromByte(body, startIndex)
            startIndex += 4
            Me.Lng = GetDWordFromByte(body, startIndex)
            startIndex += 4
            Me.Elevation = GetWordFromByte(body, startIndex)
            startIndex += 2
            Me.Speed = GetWordFromByte(body, startIndex)
            startIndex += 2
            Me.Angle = GetWordFromByte(body, startIndex)
            startIndex += 2
            ' Offsets so far are 4+4+4+4+2+2+2 = 22, so the six BCD time bytes occupy indexes 22
            ' to 27.
            Me.DateBCD = GetDateBCDStr(body, 6, startIndex)
            Me.SimCard = sC
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBBasicPositionInfo_FromBytes")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 生成28字节位置基本信息
    ''' </summary>
    Public Function ToBytes() As Array
        Try
            ' Upper bound 27 gives the 28 bytes of the layout.
            Dim raw(27) As Byte
            Dim idx As Integer = 0
            Dim t() As Byte
            t = ConvertInt32ToArray(CType(Me.AlertFlag.ToInt, UInt32))
            Array.Copy(t, 0, raw, idx, 4) : idx += 4
            t = ConvertInt32ToArray(Me.Status.GetPositionStatus)
            Array.Copy(t, 0, raw, idx, 4) : idx += 4
            t = ConvertInt32ToArray(CType(Me.Lat, UInt32))
            Array.Copy(t, 0, raw, idx, 4) : idx += 4
            t = ConvertInt32ToArray(CType(Me.Lng, UInt32))
            Array.Copy(t, 0, raw, idx, 4) : idx += 4
            t = ConvertShortToArray(Me.Elevation)
            Array.Copy(t, 0, raw, idx, 2) : idx += 2
            t = ConvertShortToArray(Me.Speed)
            Array.Copy(t, 0, raw, idx, 2) : idx += 2
            t = ConvertShortToArray(Me.Angle)
            Array.Copy(t, 0, raw, idx, 2) : idx += 2
            t = GetBCDArray(Me.DateBCD)
            ' At most six BCD bytes are copied. A shorter result leaves the trailing time bytes at
            ' zero.
            Array.Copy(t, 0, raw, idx, Math.Min(t.Length, 6))
            Return raw
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBBasicPositionInfo_ToBytes")
        End Try
        ' Callers get Nothing rather than a partial array when any conversion throws.
        Return Nothing
    End Function
End Class
End Namespace
