' Decodes a terminal's general acknowledgement body into the serial number, acknowledged message
' ID and result code it carries, returning False when the body is too short or decoding throws.
Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform
Public Class ClassGBNormalAck


    Public Property SerialNo As UInt16

    ''' <summary>
    ''' 对应消息的消息ID，不管发成功还是发失败。
    ''' </summary>
    Public Property AckSN As EnumGBMsgDefine
    Public Property Result As EnumACKResult

    ''' <summary>
    ''' 终端通用应答：终端 --> 平台
    ''' 用于终端对平台下发的指令进行应答。
    ''' </summary>
    Public Function GetTerminalNormalAck(ByVal mc As ClassGBMsgContent) As Boolean
        Dim index As Integer = 0
        ' The layout is serial at bytes 0-1, message ID at bytes 2-3 and result at byte 4, so five
        ' bytes is the minimum.
        If mc.Msgbody.Length < 5 Then Return False
        Try
            With Me
                .SerialNo = GetWordFromByte(mc.Msgbody, index) : index += 2
                .AckSN = GetWordFromByte(mc.Msgbody, index) : index += 2
                .Result = mc.Msgbody(index)
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetNormalAck")
        End Try
        Return False

    End Function


End Class
End Namespace
