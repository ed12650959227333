''' <summary>
''' Packs strings into Base64 text made of a 4-byte prefix, which holds the uncompressed byte count,
''' followed by the compressed bytes, and unpacks that format again. ZipNs/UnZipNs (UTF-8) and
''' ZipNsUnicode/UnZipNsUnicode (UTF-16) use raw Deflate and ModulePacket for the prefix. Zip/UnZip
''' use GZip and BitConverter for the prefix, so the pairs are not interchangeable. Each unpacker
''' decodes the Base64, reads the prefix and pulls at most that many bytes through ReadInflated.
''' FromBase64NoZip accepts the same layout but ignores the prefix and does not decompress.
''' </summary>
Public Module ModuleZip

    Public Function ZipNs(ByVal s As String, ByVal b64o As Base64FormattingOptions) As String
        Try
            ' Null or empty input, like any exception, makes the function return Nothing.
            If Not String.IsNullOrEmpty(s) Then
                Dim sBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(s)
                Using stream = New IO.MemoryStream()
                    ' With leaveOpen set to True, stream stays usable after the Using disposes
                    ' zipStream. That disposal flushes the last compressed block, so stream must
                    ' only be read after End Using.
                    Using zipStream As New IO.Compression.DeflateStream(stream, IO.Compression.CompressionMode.Compress, True)
                        zipStream.Write(sBytes, 0, sBytes.Length)
                    End Using
                    stream.Position = 0
                    Dim compressed(stream.Length - 1) As Byte
                    stream.Read(compressed, 0, compressed.Length)
                    ' An upper bound of 3 + compressed.Length gives 4 + compressed.Length bytes:
                    ' the prefix in 0–3 and the compressed data from 4.
                    Dim zipBuffer(3 + compressed.Length) As Byte
                    Buffer.BlockCopy(compressed, 0, zipBuffer, 4, compressed.Length)
                    ' The prefix is the UTF-8 byte count, not the character count; "é" is one
                    ' character but two bytes.
                    Buffer.BlockCopy(ModulePacket.ConvertInt32ToArray(sBytes.Length), 0, zipBuffer, 0, 4)
                    Return Convert.ToBase64String(zipBuffer, b64o)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Zip")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 不支持中文 unicode 管报文、工具报文
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="b64o"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ZipNsUnicode(ByVal s As String, ByVal b64o As Base64FormattingOptions) As String
        Try
            If Not String.IsNullOrEmpty(s) Then
                ' Encoding.Unicode is UTF-16 little-endian, with two bytes per code unit, so "ab"
                ' gives a prefix of 4.
                Dim sBytes As Byte() = System.Text.Encoding.Unicode.GetBytes(s)
                Using stream = New IO.MemoryStream()
                    Using zipStream As New IO.Compression.DeflateStream(stream, IO.Compression.CompressionMode.Compress, True)
                        zipStream.Write(sBytes, 0, sBytes.Length)
                    End Using
                    stream.Position = 0
                    Dim compressed(stream.Length - 1) As Byte
                    stream.Read(compressed, 0, compressed.Length)
                    Dim zipBuffer(3 + compressed.Length) As Byte
                    Buffer.BlockCopy(compressed, 0, zipBuffer, 4, compressed.Length)
                    Buffer.BlockCopy(ModulePacket.ConvertInt32ToArray(sBytes.Length), 0, zipBuffer, 0, 4)
                    Return Convert.ToBase64String(zipBuffer, b64o)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Zip")
        End Try
        Return Nothing
    End Function

    Public Function UnZipNs(ByVal s As String, ByRef hasError As Boolean) As String
        Dim result = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                ' Invalid Base64 throws a FormatException, which is caught below and sets
                ' hasError.
                Dim bytes As Byte() = Convert.FromBase64String(s)
                Using msi = New IO.MemoryStream
                    ' rawSize is read from the 4-byte prefix that ZipNs writes. Only the bytes
                    ' after the prefix go into msi.
                    Dim rawSize As Integer = ModulePacket.GetInt32FromByteArray(bytes, 0)
                    msi.Write(bytes, 4, bytes.Length - 4)
                    msi.Position = 0
                    Dim buffer As Byte()
                    Using sr = New IO.Compression.DeflateStream(msi, IO.Compression.CompressionMode.Decompress)
                        buffer = ReadInflated(sr, rawSize)
                    End Using
                    result = System.Text.Encoding.UTF8.GetString(buffer)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnZip")
            ' hasError is only ever set to True, never cleared, so callers must reset it between
            ' calls. On failure result stays String.Empty.
            hasError = True
        End Try
        Return result
    End Function
    Public Function UnZipNsUnicode(ByVal s As String, ByRef hasError As Boolean) As String
        Dim result = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim bytes As Byte() = Convert.FromBase64String(s)
                Using msi = New IO.MemoryStream
                    ' The same prefix layout is read here, but the inflated bytes are decoded as
                    ' UTF-16.
                    Dim rawSize As Integer = ModulePacket.GetInt32FromByteArray(bytes, 0)
                    msi.Write(bytes, 4, bytes.Length - 4)
                    msi.Position = 0
                    Dim buffer As Byte()
                    Using sr = New IO.Compression.DeflateStream(msi, IO.Compression.CompressionMode.Decompress)
                        buffer = ReadInflated(sr, rawSize)
                    End Using
                    result = System.Text.Encoding.Unicode.GetString(buffer)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnZip")
            hasError = True
        End Try
        Return result
    End Function

    ''' <summary>
    ''' 不使用圧缩
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="hasError"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FromBase64NoZip(ByVal s As String, ByRef hasError As Boolean) As String
        Dim result = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim bytes() As Byte = Convert.FromBase64String(s)
                ' Drops the 4-byte prefix. Exactly 4 decoded bytes give an empty string. Fewer
                ' than 4 make the upper bound fall below -1, and the resulting exception sets
                ' hasError.
                Dim rawData(bytes.Length - 4 - 1) As Byte
                Array.Copy(bytes, 4, rawData, 0, rawData.Length)
                ' The prefix value is never checked, and the remainder is decoded as UTF-8 as it
                ' stands.
                result = System.Text.Encoding.UTF8.GetString(rawData)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnZip")
            hasError = True
        End Try

        Return result
    End Function
    ''' <summary>
    ''' s is an Object and is converted to String implicitly for both calls. Empty input or failure
    ''' returns String.Empty, whereas ZipNs returns Nothing.
    ''' </summary>
    Public Function Zip(ByVal s As Object) As String
        Dim result = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim sBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(s)
                Using stream = New IO.MemoryStream()
                    ' GZip adds its own header and trailer, so this output can be read by UnZip
                    ' only.
                    Using zipStream As New IO.Compression.GZipStream(stream, IO.Compression.CompressionMode.Compress, True)
                        zipStream.Write(sBytes, 0, sBytes.Length)
                    End Using
                    stream.Position = 0
                    Dim compressed(stream.Length - 1) As Byte
                    stream.Read(compressed, 0, compressed.Length)
                    Dim zipBuffer(compressed.Length + 3) As Byte
                    System.Buffer.BlockCopy(compressed, 0, zipBuffer, 4, compressed.Length)
                    ' BitConverter writes the prefix in the machine's byte order, and UnZip reads
                    ' it back with BitConverter.ToInt32.
                    System.Buffer.BlockCopy(BitConverter.GetBytes(sBytes.Length), 0, zipBuffer, 0, 4)
                    result = Convert.ToBase64String(zipBuffer)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Zip")
        End Try
        Return result
    End Function
    Public Function UnZip(ByVal s As String, ByRef hasError As Boolean) As String
        Dim result = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim bytes As Byte() = Convert.FromBase64String(s)
                Using msi = New IO.MemoryStream
                    ' The prefix is read with BitConverter to match Zip.
                    Dim rawSize As Integer = BitConverter.ToInt32(bytes, 0)
                    msi.Write(bytes, 4, bytes.Length - 4)
                    msi.Position = 0
                    Dim buffer As Byte()
                    Using sr = New IO.Compression.GZipStream(msi, IO.Compression.CompressionMode.Decompress)
                        buffer = ReadInflated(sr, rawSize)
                    End Using
                    result = System.Text.Encoding.UTF8.GetString(buffer)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnZip")
            hasError = True
        End Try
        Return result
    End Function

    Private Function ReadInflated(ByVal source As IO.Stream, ByVal rawSize As Integer) As Byte()
        ' A negative prefix throws InvalidDataException. Every caller catches it and sets
        ' hasError.
        If rawSize < 0 Then
            Throw New IO.InvalidDataException()
        End If
        Using output As New IO.MemoryStream()
            Dim chunk(4095) As Byte
            Dim remaining As Integer = rawSize
            ' Reads chunks of up to 4096 bytes but never asks for more than remaining; rawSize
            ' 10000 asks for 4096, 4096, then 1808 when each read fills its request. End of stream
            ' stops the loop, so shorter data returns fewer bytes without error. Output beyond
            ' rawSize is never read, and rawSize 0 returns an empty array.
            While remaining > 0
                Dim n As Integer = source.Read(chunk, 0, Math.Min(chunk.Length, remaining))
                If n <= 0 Then
                    Exit While
                End If
                output.Write(chunk, 0, n)
                remaining -= n
            End While
            Return output.ToArray()
        End Using
    End Function
End Module
