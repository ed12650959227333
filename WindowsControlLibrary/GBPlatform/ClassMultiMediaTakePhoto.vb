' Holds camera capture settings and packs them into a 12-byte command body: channel, 2-byte
' command, 2-byte interval, save flag, resolution, quality, brightness, contrast, saturation and
' chroma, in that order.
Namespace GBPlatform
Public Class ClassMultiMediaTakePhoto

    Public Property Chroma As Byte
    Public Property Saturateness As Byte
    Public Property Contrast As Byte
    Public Property Brightness As Byte
    Public Property Quality As Byte
    Public Property Resolution As EnumResolution
    Public Property SaveFlag As EnumSaveFlag
    Public Property TakeInterval As UInt16
    Public Property TakeCmd As UInt16
    Public Property ChannelID As Byte

    Function ToBytes() As Array
        Try
            Dim i As Integer = 0
            ' bt(11) gives 12 bytes, which is 1 channel byte, 2 two-byte fields and 7 more single
            ' bytes.
            Dim bt(11) As Byte
            With Me
                bt(i) = .ChannelID
                i += 1

                ' The byte order of the two-byte fields is whatever ConvertShortToArray produces.
                Dim bpub() As Byte = ConvertShortToArray(.TakeCmd)
                Array.Copy(bpub, 0, bt, i, 2)
                i += 2

                bpub = ConvertShortToArray(.TakeInterval)
                Array.Copy(bpub, 0, bt, i, 2)
                i += 2

                ' An enum value above 255 cannot fit a byte, so the conversion throws and the
                ' method logs and returns Nothing.
                bt(i) = .SaveFlag
                i += 1

                bt(i) = .Resolution
                i += 1

                bt(i) = .Quality
                i += 1

                bt(i) = .Brightness
                i += 1

                bt(i) = .Contrast
                i += 1

                bt(i) = .Saturateness
                i += 1

                bt(i) = .Chroma
            End With

            Return bt
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaBasic_ToBytes")
        End Try
        Return Nothing
    End Function

End Class
End Namespace
