' Packs and unpacks a multimedia search reply record: three single-byte fields (multimedia type,
' channel, action type) followed by a position block encoded by ClassGBBasicPositionInfo. ToBytes
' writes them in that order into a fixed buffer. FromBytes reads the same order from a
' caller-given offset and passes the remaining bytes to the position parser.
Imports System

Namespace GBPlatform
Public Class ClassGBMultiMediaSearchAckBasic
    Public Property Position As ClassGBBasicPositionInfo
    ''' <summary>
    ''' 搜索条件
    ''' </summary>
    Public Property ActionType As EnumActionType
    ''' <summary>
    ''' 逻辑通道号
    ''' </summary>
    Public Property ChannelID As Byte

    ''' <summary>
    ''' 多媒体类型
    ''' </summary>
    Public Property MultiMediaType As EnumMultiMediaType

    Public Function ToBytes() As Array
        Try
            ' Indices 0 to 30 leave 28 bytes for the position after the three header bytes. A
            ' longer position block makes Array.Copy throw, so the method returns Nothing; a
            ' shorter one leaves trailing zeros.
            Dim bytes(30) As Byte
            With Me
                Dim index As Integer = 0

                bytes(index) = Me.MultiMediaType
                index += 1
                bytes(index) = Me.ChannelID
                index += 1
                bytes(index) = Me.ActionType
                index += 1

                Dim bytesTemp() As Byte = Me.Position.ToBytes
                Array.Copy(bytesTemp, 0, bytes, index, bytesTemp.Length)
            End With

            Return bytes
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBMultiMediaSearchAckBasic_ToBYtes")
        End Try
        Return Nothing
    End Function
    Public Function FromBytes(ByVal body As Byte(), ByVal i As Integer, ByVal simCard As String) As Boolean
        Try
            With Me
                Me.MultiMediaType = body(i)
                i += 1
                Me.ChannelID = body(i)
                i += 1
                Me.ActionType = body(i)
                i += 1

                ' Takes every byte from i to the end. For example, a 40-byte body with i = 5 reads
                ' offsets 5, 6 and 7, then gives 32 position bytes.
                Dim bytesTEmp(body.Length - i - 1) As Byte
                Array.Copy(body, i, bytesTEmp, 0, bytesTEmp.Length)
                Dim positionInfo As New ClassGBBasicPositionInfo()
                ' A failed position parse keeps the earlier Position, yet the method still returns
                ' True; only an exception yields False.
                If positionInfo.FromBytes(bytesTEmp, simCard) Then
                    Me.Position = positionInfo
                End If
                i += bytesTEmp.Length
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBMultiMediaSearchAckBasic_FromBYtes")
        End Try
        Return False
    End Function
End Class

End Namespace
