''' <summary>
''' Builds and parses the 44-byte WAV header (numbers little-endian, as RIFF requires) for 16-bit mono PCM at 8000 Hz. The header values of
''' the last call stay in the properties.
''' </summary>
Public Class ClassPCMWavConverter

    Public Property riff As Byte()
    Public Property file_len As UInteger
    Public Property wave As Byte()
    Public Property fmt As Byte()
    ''' <summary>
    ''' Escape writes 16 here, the size of the fmt chunk body; Unescape only reads it and still
    ''' takes the data marker from byte 36.
    ''' </summary>
    Public Property NI1 As UInteger
    Public Property format_type As UInt16
    Public Property channels As UInt16
    Public Property frequency As UInteger
    ''' <summary>
    ''' Bytes per second, which Escape sets to 8000 samples × 1 channel × 2 bytes = 16000; dataBlock
    ''' is bytes per sample frame, 1 × 16 / 8 = 2.
    ''' </summary>
    Public Property trans_speed As Int32

    Public Property dataBlock As UInt16
    Public Property sample_bits As UInt16
    Public Property dataFlag As Byte()
    Public Property wav_len As UInteger

    ''' <summary>
    ''' Array.Resize on a Nothing array creates a zeroed array of that length, giving Unescape
    ''' four-byte destinations to copy the chunk markers into.
    ''' </summary>
    Public Sub New()
        Array.Resize(riff, 4)
        Array.Resize(wave, 4)
        Array.Resize(fmt, 4)
        Array.Resize(dataFlag, 4)
    End Sub

    ''' <summary>
    ''' Reads the whole file into memory; a missing file and a failed parse in Unescape both give
    ''' Nothing, so callers need only one Nothing check.
    ''' </summary>
    Public Function ConvertWav2Pcm(fp As String) As Byte()
        With My.Computer.FileSystem
            If .FileExists(fp) Then
                Dim dataBuff = .ReadAllBytes(fp)
                Return Unescape(dataBuff)
            Else
                Return Nothing
            End If
        End With
    End Function
    Public Function ConvertPcmFile2Wav(fp As String) As Byte()
        With My.Computer.FileSystem
            If .FileExists(fp) Then
                Dim dataBuff = .ReadAllBytes(fp)
                Return Escape(dataBuff)
            Else
                Return Nothing
            End If
        End With
    End Function

    ''' <summary>
    ''' Every field is read at a fixed offset, so input must follow the 44-byte layout with the data
    ''' chunk directly after a 16-byte fmt chunk; the marker bytes are copied, not compared.
    ''' </summary>
    Public Function Unescape(dataBuff() As Byte) As Byte()
        Try

            With Me
                Dim index As Integer = 0
                Array.Copy(dataBuff, index, .riff, 0, 4) : index += 4
                .file_len = GetInt32FromByteArrayL(dataBuff, index) : index += 4
                Array.Copy(dataBuff, index, .wave, 0, 4) : index += 4
                Array.Copy(dataBuff, index, .fmt, 0, 4) : index += 4
                .NI1 = GetInt32FromByteArrayL(dataBuff, index) : index += 4
                .format_type = GetShortFromByteArrayL(dataBuff, index) : index += 2
                .channels = GetShortFromByteArrayL(dataBuff, index) : index += 2
                .frequency = GetInt32FromByteArrayL(dataBuff, index) : index += 4
                .trans_speed = GetInt32FromByteArrayL(dataBuff, index) : index += 4
                .dataBlock = GetShortFromByteArrayL(dataBuff, index) : index += 2
                .sample_bits = GetShortFromByteArrayL(dataBuff, index) : index += 2
                Array.Copy(dataBuff, index, .dataFlag, 0, 4) : index += 4
                .wav_len = GetInt32FromByteArrayL(dataBuff, index) : index += 4
                ' The header's declared length sizes the result, not the file size: a 1,044-byte
                ' file declaring 1000 yields bytes 44 to 1043, and a length past the end makes
                ' Array.Copy throw, so Nothing is returned.
                Dim pcmData(.wav_len - 1) As Byte
                Array.Copy(dataBuff, index, pcmData, 0, pcmData.Length)
                Return pcmData
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPCMWavConverter_Unescape")
        End Try

        Return Nothing
    End Function

    Public Function Escape(pcmData() As Byte) As Byte()
        Try
            ' The samples are placed at offset 44 first and the header is then written over the
            ' first 44 bytes; a Nothing input throws here and ends in the catch.
            Dim dataBuff(0) As Byte
            Array.Resize(dataBuff, pcmData.Length + 44)
            Array.Copy(pcmData, 0, dataBuff, 44, pcmData.Length)
            ' Every header property is overwritten with fixed values, so values left by an earlier
            ' Unescape never reach the output.
            With Me
                .riff = System.Text.Encoding.ASCII.GetBytes("RIFF")
                ' For 1000 PCM bytes the buffer is 1044 long, giving file_len 1036 (all bytes
                ' after the first 8) and wav_len 1000.
                .file_len = dataBuff.Length - 8
                .wave = System.Text.Encoding.ASCII.GetBytes("WAVE")
                .fmt = System.Text.Encoding.ASCII.GetBytes("fmt ")
                .NI1 = 16
                .format_type = 1
                .channels = 1
                .frequency = 8000
                .trans_speed = 16000
                .dataBlock = 2
                .sample_bits = 16
                .dataFlag = System.Text.Encoding.ASCII.GetBytes("data")
                .wav_len = dataBuff.Length - 44

                Dim index As Integer = 0
                Array.Copy(.riff, 0, dataBuff, index, .riff.Length) : index += .riff.Length
                ' BitConverter writes the host's byte order; each 4-byte field yields 4 bytes and
                ' each UInt16 field 2.
                Dim value As Byte() = BitConverter.GetBytes(.file_len)
                Array.Copy(value, 0, dataBuff, index, value.Length) : index += value.Length
                Array.Copy(.wave, 0, dataBuff, index, .wave.Length) : index += .wave.Length
                Array.Copy(.fmt, 0, dataBuff, index, .fmt.Length) : index += .fmt.Length
                value = BitConverter.GetBytes(.NI1)
                Array.Copy(value, 0, dataBuff, index, value.Length) : index += value.Length
                value = BitConverter.GetBytes(.format_type)
                Array.Copy(value, 0, dataBuff, index, value.Length) : index += value.Length

                value = BitConverter.GetBytes(.channels)
                Array.Copy(value, 0, dataBuff, index, value.Length) : index += value.Length
                value = BitConverter.GetBytes(.frequency)
                Array.Copy(value, 0, dataBuff, index, value.Length) : index += value.Length
                value = BitConverter.GetBytes(.trans_speed)
                Array.Copy(value, 0, dataBuff, index, value.Length) : index += value.Length
                value = BitConverter.GetBytes(.dataBlock)
                Array.Copy(value, 0, dataBuff, index, value.Length) : index += value.Length
                value = BitConverter.GetBytes(.sample_bits)
                Array.Copy(value, 0, dataBuff, index, value.Length) : index += value.Length
                Array.Copy(.dataFlag, 0, dataBuff, index, .dataFlag.Length) : index += .dataFlag.Length
                value = BitConverter.GetBytes(.wav_len)
                Array.Copy(value, 0, dataBuff, index, value.Length) : index += value.Length

                ' Four markers (16 bytes), five 4-byte numbers (20) and four 2-byte numbers (8)
                ' fill exactly 44 bytes.
                Return dataBuff
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPCMWavConverter_Escape")
        End Try

        Return Nothing
    End Function

End Class
