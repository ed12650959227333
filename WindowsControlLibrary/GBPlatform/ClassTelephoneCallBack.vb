' Parses a call-back command body: byte 0 becomes Flag (0 普通通话, 1 监听), and the bytes after it
' become TelephoneNum.
Namespace GBPlatform
Public Class ClassTelephoneCallBack
    Public Enum CallType
        普通通话 = 0
        监听 = 1
    End Enum
    Public Property Flag As CallType
    Public Property TelephoneNum As String

    Public Function CmdGetTelePhoneCallBack(body() As Byte) As Boolean
        Try
            With Me
                Dim i As Integer = 0
                .Flag = body(i)
                i += 1
                ' ModulePacket is passed body.Length - 1 and the start index i = 1; an empty body
                ' already throws on body(0) above, is logged and returns False.
                .TelephoneNum = ModulePacket.GetStringFromByteArray(body, body.Length - 1, i)
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetTelePhoneCallBack")
        End Try
        Return False
    End Function
End Class

End Namespace
