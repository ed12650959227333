' Holds the extra alert data for a region or road segment and converts it to and from a 6-byte
' body. The type is byte 0, the ID is bytes 1-4, and the direction is byte 5.
Namespace GBPlatform
Public Class ClassGBRegionRoadAlertExt
    Public Property AlertPosType As EnumGBOverSpeedExtAlertType '报警位置类型 
    Public Property RegionID As Integer '区域或路段 ID  
    Public Property RegionDirection As InOutEnum '区域或路段开始和结束方向

    ''' <summary>
    ''' A body shorter than 6 bytes throws, is logged, and returns False; fields read before the
    ''' failure keep their new values.
    ''' </summary>
    Public Function FromBytes(ByVal body() As Byte) As Boolean
        Try
            Dim index As Integer
            With Me
                index = 0
                .AlertPosType = body(index) : index = index + 1
                .regionID = GetDWordFromByte(body, index) : index = index + 4
                .regionDirection = body(index)
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBRegionRoadAlertExt_FromBytes")
        End Try
        Return False
    End Function

    Public Function ToBytes() As Byte()
        Try
            Dim body(5) As Byte
            With Me
                Dim index As Integer
                index = 0
                body(index) = .AlertPosType : index = index + 1
                Dim tempBytes As Byte()
                tempBytes = ConvertInt32ToArray(.RegionID)
                Array.Copy(tempBytes, 0, body, index, tempBytes.Length) : index = index + 4
                body(index) = .regionDirection
            End With
            Return body
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBRegionRoadAlertExt_ToBytes")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The order here is type, direction, ID, which differs from the byte order; type 1, direction
    ''' 出 and ID 100 give 1,1,100.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return CByte(.AlertPosType) & "," & CInt(.RegionDirection) & "," & .RegionID
        End With
    End Function

    Public Enum InOutEnum As Integer
        ''' <summary>
        ''' 进
        ''' </summary>
        进 = 0
        ''' <summary>
        ''' 出
        ''' </summary>
        出 = 1
    End Enum
End Class
End Namespace
