Namespace GBPlatform
''' <summary>
''' 向上级平台发送消息：22字节消息头（含下级平台接入码和加密密钥）+消息体+CRC校验码，
''' 转义后以0x5B、0x5D成帧，从给定的TCP链路发出。
''' </summary>
Public Class ClassSendMsgToUpPlatForm
    ''' <summary>
    ''' Both values are fixed at construction and written into the header of every message this
    ''' instance sends.
    ''' </summary>
    Private centerIDValue As UInteger
    Private ekeyValue As UInteger

    Public Sub New(ByVal centerID As UInteger, ByVal ekey As UInteger)
        centerIDValue = centerID
        ekeyValue = ekey
    End Sub

    Public Sub BatchSendMsg(ByVal msgId As ClassGBMsgDefineUpPlatForm.DataType, ByVal msgBody() As Byte, ByVal itcp As TITCP, ByVal serialNo As UInteger)
        Try
            Dim header() As Byte = BatchMsgHeadCombinUpPlatForm(msgId, serialNo, centerIDValue, IsEncrypt.无加密, ekeyValue, 0, 0, msgBody.Length)
            Dim p() As Byte = GetEscapeBasicPacketUpPlatform(header, msgBody)
            ' Nothing is sent when framing yields no packet. Errors from building the header,
            ' framing or sending are logged and not passed on.
            If Not p Is Nothing Then
                itcp.Send(p)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassSendMsgToUpPlatForm_BatchSendMsg")
        End Try
    End Sub
End Class
End Namespace
