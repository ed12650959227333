' Holds a road segment's drive-time result and converts it to and from a 7-byte body: ID in bytes
' 0-3, drive time in bytes 4-5, and result in byte 6. The overload that takes a body parses it,
' and the one without builds it.
Namespace GBPlatform
Public Class ClassGBRoadDriveTimeExt
    Public Property RegionID As Integer '区域或路段 ID 
    Public Property DriveTime As UInt16 '行驶时间，单位为秒(s)
    Public Property Result As DriveTimeResultEnum '过短或者过长

    ''' <summary>
    ''' A body shorter than 7 bytes throws, is logged, and returns False, leaving any fields already
    ''' read set.
    ''' </summary>
    Public Function GetRoadDriveTime(ByVal body() As Byte) As Boolean
        Try

            Dim index As Integer
            With Me
                index = 0
                .RegionID = GetDWordFromByte(body, index) : index = index + 4
                .DriveTime = GetWordFromByte(body, index) : index = index + 2
                .Result = body(index)
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadDriveTime")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The built body is returned as Array, so callers need a cast to Byte() to index it as bytes.
    ''' </summary>
    Public Function GetRoadDriveTime() As Array
        Try
            Dim body(6) As Byte
            With Me
                Dim index As Integer
                index = 0
                Dim tempBytes As Byte()
                tempBytes = ConvertInt32ToArray(.RegionID)
                Array.Copy(tempBytes, 0, body, index, tempBytes.Length) : index = index + 4

                tempBytes = ConvertShortToArray(.DriveTime)
                Array.Copy(tempBytes, 0, body, index, tempBytes.Length) : index = index + 2

                body(index) = .result
            End With
            Return body
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadDriveTime")
        End Try
        Return Nothing
    End Function

    Public Enum DriveTimeResultEnum As Byte
        不足 = 0
        过长 = 1
    End Enum

    ''' <summary>
    ''' The order is drive time, ID, result, so 30 seconds on segment 5 marked 过长 gives 30,5,1.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return .DriveTime & "," & .RegionID & "," & .Result
        End With
    End Function
End Class
End Namespace
