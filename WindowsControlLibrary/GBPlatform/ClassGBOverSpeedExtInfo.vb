' Holds the over-speed alert's position type and its region or route ID, and converts them to and
' from the item body used by ClassGBExtPositionInfo. The body is one type byte, followed by a
' 4-byte ID only when the type is not 无特定位置, so it is 1 or 5 bytes long.
Namespace GBPlatform
''' <summary>
''' 超速报警附加信息
''' </summary>
Public Class ClassGBOverSpeedExtInfo
#Region "private filed"
    ''' <summary>
    ''' 位置类型
    ''' </summary>
    Private alertPosTypeValue As EnumGBOverSpeedExtAlertType

    ''' <summary>
    ''' 区域或线路ID
    ''' </summary>
    Private regionIDValue As Integer
#End Region

#Region "Public Property"
    ''' <summary>
    ''' 位置类型
    ''' </summary>
    Public Property AlertPosType() As EnumGBOverSpeedExtAlertType
        Get
            Return alertPosTypeValue
        End Get
        Set(ByVal value As EnumGBOverSpeedExtAlertType)
            alertPosTypeValue = value
        End Set
    End Property

#End Region

#Region "public methods"
    ''' <summary>
    '''  区域或线路ID
    ''' </summary>
    Public Property RegionID() As Integer
        Get
            Return regionIDValue
        End Get
        Set(ByVal value As Integer)
            regionIDValue = value
        End Set
    End Property

    ''' <summary>
    ''' 超速报警附加信息
    ''' </summary>
    Public Function GetOverSpeedExtInfo(ByVal body As Byte()) As Boolean
        Try
            Dim startIndex As Integer = 0

            With Me
                ' With a located type, a body shorter than 5 bytes throws, is logged and returns
                ' False, so the caller keeps its previous object; for 无特定位置, RegionID keeps
                ' whatever it held.
                .AlertPosType = CType(body(startIndex), EnumGBOverSpeedExtAlertType)
                startIndex += 1
                If (.AlertPosType <> EnumGBOverSpeedExtAlertType.无特定位置) Then
                    .RegionID = GetDWordFromByte(body, startIndex)
                End If

            End With

            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOverSpeedExtInfo1")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 超速报警附加信息
    ''' </summary>
    Public Function GetOverSpeedExtInfo() As Array
        Try
            ' Starts with the type byte and grows to 5 bytes for the ID; a negative RegionID fails
            ' the checked UInt32 conversion, is logged, and the method returns Nothing.
            Dim body(0) As Byte
            Dim startIndex As Integer = 0

            With Me
                body(startIndex) = CType(.AlertPosType, Byte)
                startIndex += 1
                If (.AlertPosType <> EnumGBOverSpeedExtAlertType.无特定位置) Then
                    Array.Resize(body, body.Length + 4)
                    Dim wArray() As Byte = ConvertInt32ToArray(CType(.RegionID, UInt32))
                    Array.Copy(wArray, 0, body, startIndex, wArray.Length)
                End If

            End With

            Return body
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOverSpeedExtInfo")
        End Try
        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        With Me
            ' Prints the type as its numeric byte, then the ID, even when no ID was read.
            Return CType(.AlertPosType, Byte) & "," & .RegionID
        End With
    End Function
#End Region

End Class

End Namespace
