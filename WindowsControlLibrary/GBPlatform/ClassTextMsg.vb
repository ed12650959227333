' Encodes and decodes a text message body: one flag byte followed by the text bytes.
' ClassTextMsgFlag packs five switches into bits 0 to 4 of that byte and unpacks them again.
' ClassTextMsg calls it on each side of the conversion.
Namespace GBPlatform
Public Class ClassTextMsg
    Public Property TxtMsg As String
    Public Property TxtMsgFlag As New ClassTextMsgFlag

    Function ToBytes() As Byte()
        Try
            Dim t As Byte()
            t = ConvertStringToArray(Me.TxtMsg)
            ' Text is cut to at most 1024 bytes, so the body never exceeds 1025 bytes.
            If t.Length > 1024 Then
                Array.Resize(t, 1024)
            End If
            Dim b(t.Length) As Byte
            b(0) = Me.TxtMsgFlag.ToByte
            Array.Copy(t, 0, b, 1, t.Length)
            Return b
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTextMsg_ToBytes")
            Return Nothing
        End Try
    End Function

    Function FromBytes(ByVal body As Byte()) As Boolean

        Try
            Dim tmake As Byte
            tmake = body(0)

            ' Everything after the flag byte is text. A 1-byte body gives an empty array, while an
            ' empty body throws at body(0) and returns False.
            Dim tContent(body.Length - 2) As Byte
            Array.Copy(body, 1, tContent, 0, tContent.Length)
            Me.TxtMsg = GetStringFromByteArray(tContent)

            Me.TxtMsgFlag.FromByte(tmake)

            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTextMsg")
        End Try
        Return False
    End Function
End Class

''' <summary>
''' 文本信息标志
''' </summary>
''' <remarks></remarks>
Public Class ClassTextMsgFlag

    Function FromByte(ByVal b As Byte) As Boolean
        Try
            Dim i As Integer
            i = 0
            With Me
                ' Bit 0 sets 紧急, bit 1 isPhoneNum, bit 2 终端显示器显示, bit 3 终端TTS播报 and bit 4 广告屏显示;
                ' bits 5 to 7 are ignored. For example, 9 sets only 紧急 and 终端TTS播报.
                .紧急 = (b >> (i And 7)) And &H1 : i += 1
                .isPhoneNum = (b >> (i And 7)) And &H1 : i += 1
                .终端显示器显示 = (b >> (i And 7)) And &H1 : i += 1
                .终端TTS播报 = (b >> (i And 7)) And &H1 : i += 1
                .广告屏显示 = (b >> (i And 7)) And &H1 : i += 1
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTextMsgFlag_FromByte")
        End Try
        Return False
    End Function

    Function ToByte() As Byte
        Try
            Dim R As Byte
            Dim i As Integer
            i = 0
            With Me
                ' Adds each value times 2^i, so with 0 or 1 values this rebuilds the byte that
                ' FromByte read. For example, 紧急 and 终端TTS播报 at 1 give 1 + 8 = 9.
                R += .紧急 * 2 ^ i : i += 1
                R += .isPhoneNum * 2 ^ i : i += 1
                R += .终端显示器显示 * 2 ^ i : i += 1
                R += .终端TTS播报 * 2 ^ i : i += 1
                R += .广告屏显示 * 2 ^ i : i += 1
            End With
            Return R
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTextMsgFlag_ToByte")
        End Try
        ' False converts to the byte 0, so a failure looks the same as every flag being off.
        Return False
    End Function
    Public Property 广告屏显示 As EnableState
    Public Property 终端TTS播报 As EnableState
    Public Property 终端显示器显示 As EnableState
    Public Property 紧急 As EnableState
    Public Property isPhoneNum As EnableState
End Class

End Namespace
