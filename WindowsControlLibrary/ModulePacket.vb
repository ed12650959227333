''' <summary>
''' Packs and unpacks values for a byte-oriented packet format. It covers BCD digit packing, big-
''' and little-endian integers, fixed-width ASCII or GBK text fields, several date layouts, and a
''' two-byte escape scheme with its reverse. Encoders usually truncate or zero-pad the input to a
''' fixed width before packing. Many decoders copy a slice starting at a given index and hand it to
''' a whole-array overload. Many routines catch exceptions, log them as critical through
''' My.Application.Log, and return a default (a partly filled array, Nothing, DateTime.MinValue or
''' Now) instead of throwing.
''' </summary>
Public Module ModulePacket
    ''' <summary>
    ''' Returns the ASCII text before the first zero byte, found with GetZeroIndex; b is expected to
    ''' contain a zero, and a zero at position 0 gives an empty string.
    ''' </summary>
    Public Function GetStringFromArrRightsZero(b As Byte()) As String
        Dim idx = ModulePacket.GetZeroIndex(b)
        Dim str(idx - 1) As Byte
        Array.Copy(b, 0, str, 0, str.Length)
        Return Text.Encoding.ASCII.GetString(str)
    End Function

    ''' <summary>
    ''' Builds 6 bytes from up to 12 characters, two characters per byte; longer input keeps its
    ''' leftmost 12 characters. Failures are logged, and the bytes filled so far are returned.
    ''' </summary>
    Public Function GetStrArrayPreFix0(s As String) As Array
        Dim br(5) As Byte
        Try
            If s.Length > 12 Then
                s = Left(s, 12)

            End If
            ' Left-pads with "0" to exactly 12 characters so the loop below always reads six full
            ' pairs, e.g. "12345" becomes "000000012345".
            s = Strings.StrDup(12 - s.Length, "0") & s
            ' The Integer 0 is converted to the string "0", so each letter M or H becomes a zero
            ' digit before the pairs are parsed.
            s = s.Replace("M", 0)
            s = s.Replace("H", 0)
            Dim j = 0
            While j < 6
                ' CByte reads the pair as a decimal number, so "12" gives byte 12 (0x0C), not the
                ' BCD byte 0x12 that GetBCDArray(String) would produce.
                br(j) = CByte(Mid(s, j * 2 + 1, 2))
                j += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetBCDArray")
        End Try
        Return br
    End Function
    ''' <summary>
    ''' Turns s into exactly length ASCII bytes: longer text keeps its leftmost characters, shorter
    ''' text is left-padded with "0", e.g. "42" with length 4 gives the bytes of "0042". A Nothing
    ''' input is caught and logged, and Nothing is returned.
    ''' </summary>
    Public Function GetFixedArray(s As String, length As Integer) As Array
        Try
            Dim tmplen = s.Length
            If tmplen > length Then
                s = Microsoft.VisualBasic.Left(s, length)
            ElseIf tmplen < length Then
                s = Strings.StrDup(length - s.Length, "0") & s
            End If
            Return Text.Encoding.ASCII.GetBytes(s)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFixedArray")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Packs decimal digits two per byte, filling the high nibble first, after padding zeros on the
    ''' right: "123" with length 6 becomes "123000" and gives 0x12 0x30 0x00. Only the rightmost
    ''' length characters are kept. With an odd length the last digit is never stored, because a
    ''' byte is written only on odd positions.
    ''' </summary>
    Public Function GetBCDArrayAf(s As String, length As Integer) As Array
        Dim br(length \ 2 - 1) As Byte
        Try
            If s.Length > length Then
                s = Right(s, length)
            End If
            s &= Strings.StrDup(length - s.Length, "0")
            Dim i As Integer = 0
            Dim tmpByte As Byte
            Dim b As Byte
            While i < length
                ' CByte accepts only a decimal digit here; any other character throws, and the
                ' bytes packed so far are returned after logging.
                tmpByte = CByte(Mid(s, i + 1, 1))
                If i Mod 2 <> 0 Then
                    b += tmpByte
                    br(i \ 2) = b
                Else
                    b = tmpByte
                    ' Even positions hold the high nibble; the following odd position adds the low
                    ' nibble and writes the finished byte to br(i \ 2).
                    b <<= 4
                End If
                i += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetBCDArrayAf")
        End Try
        Return br
    End Function
    ''' <summary>
    ''' Same packing as GetBCDArrayAf, but pads zeros on the left, so the number stays
    ''' right-aligned: "123" with length 6 becomes "000123" and gives 0x00 0x01 0x23.
    ''' </summary>
    Public Function GetBCDArrayBf(s As String, length As Integer) As Array
        Dim br(length \ 2 - 1) As Byte
        Try
            If s.Length > length Then
                s = Right(s, length)
            End If
            s = Strings.StrDup(length - s.Length, "0") & s
            Dim i As Integer = 0
            Dim tmpByte As Byte
            Dim b As Byte
            While i < length
                tmpByte = CByte(Mid(s, i + 1, 1))
                If i Mod 2 <> 0 Then
                    b += tmpByte
                    br(i \ 2) = b
                Else
                    b = tmpByte
                    b <<= 4
                End If
                i += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetBCDArrayBf")
        End Try
        Return br
    End Function
    ''' <summary>
    ''' Like GetBCDArrayBf, but each character is parsed as a hex digit, so A–F are accepted: "1A2"
    ''' with length 4 becomes "01A2" and gives 0x01 0xA2. Returns a typed Byte() rather than Array.
    ''' </summary>
    Public Function GetBcdArrayHex(s As String, length As Integer) As Byte()
        Dim br(length \ 2 - 1) As Byte
        Try
            If s.Length > length Then
                s = Microsoft.VisualBasic.Right(s, length)
            End If
            s = Strings.StrDup(length - s.Length, "0") & s
            Dim i As Integer = 0
            Dim tmpByte As Byte
            Dim b As Byte
            While i < length
                tmpByte = Convert.ToByte(Mid(s, i + 1, 1), 16)
                If i Mod 2 <> 0 Then
                    b += tmpByte
                    br(i \ 2) = b
                Else
                    b = tmpByte
                    b <<= 4
                End If
                i += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetBcdArrayHex")
        End Try
        Return br
    End Function

    ''' <summary>
    ''' Goes through the Integer overload, which formats the value as decimal text and packs it with
    ''' the String overload, leaving src empty.
    ''' </summary>
    Public Function GetBCDArrayInt(d As Integer, length As Integer) As Array
        Return GetBCDArray(d, length)
    End Function
    Public Function GetBCDArray(d As Integer, length As Integer, Optional src As String = "") As Array
        Return GetBCDArray(CStr(d), length, src)
    End Function
    Public Function GetBCDArray(d As Single, length As Integer, Optional src As String = "") As Array
        ' Int rounds toward negative infinity before the value is converted to text, so 12.9 packs
        ' as "12". A negative value keeps its "-" sign, which CByte cannot parse; that failure is
        ' logged.
        Dim s As String = Int(d)
        Return GetBCDArray(s, length, src)
    End Function
    Public Function GetBCDArray(d As Double, length As Integer, Optional src As String = "") As Array
        Dim s As String = Int(d)
        Return GetBCDArray(s, length, src)
    End Function
    Public Function GetBCDArray(d As Decimal, length As Integer, Optional src As String = "") As Array
        Dim s As String = Int(d)
        Return GetBCDArray(s, length, src)
    End Function
    ''' <summary>
    ''' Shared packer for all numeric overloads: keeps the rightmost length characters, left-pads
    ''' with zeros, then packs two digits per byte (high nibble first). src only labels the log
    ''' entry when a character is not a decimal digit.
    ''' </summary>
    Public Function GetBCDArray(s As String, length As Integer, Optional src As String = "") As Array
        Dim br(length \ 2 - 1) As Byte
        Try
            If s.Length > length Then
                s = Right(s, length)
            End If
            s = Strings.StrDup(length - s.Length, "0") & s
            Dim i As Integer = 0
            Dim tmpByte As Byte
            Dim b As Byte
            While i < length
                tmpByte = CByte(Mid(s, i + 1, 1))
                If i Mod 2 <> 0 Then
                    b += tmpByte
                    br(i \ 2) = b
                Else
                    b = tmpByte
                    b <<= 4
                End If
                i += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetBCDArray:" & src)
        End Try
        Return br
    End Function

    ''' <summary>
    ''' Fixed 12-digit form producing 6 bytes. Unlike the length-taking overload, longer input keeps
    ''' its leftmost 12 characters. ConvertDateToBcd relies on this with a 12-character yyMMddHHmmss
    ''' string.
    ''' </summary>
    Public Function GetBCDArray(s As String) As Array
        Dim br(5) As Byte
        Try
            If s.Length > 12 Then
                s = Left(s, 12)

            End If
            s = Strings.StrDup(12 - s.Length, "0") & s
            Dim i As Integer = 0
            Dim tmpByte As Byte
            Dim b As Byte
            While i < 12
                tmpByte = CByte(Mid(s, i + 1, 1))
                If i Mod 2 <> 0 Then
                    b += tmpByte
                    br(i \ 2) = b
                Else
                    b = tmpByte
                    b <<= 4
                End If
                i += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetBCDArray")
        End Try
        Return br
    End Function
    ''' <summary>
    ''' Renders the bytes as hex text without dashes and left-pads it to 12 characters: 0x12 0x34
    ''' gives "000000001234". The pad count 12 minus the text length must not be negative, so at
    ''' most 6 bytes are expected.
    ''' </summary>
    Public Function GetBCDStr(bcd() As Byte) As String
        Dim sc As String = BitConverter.ToString(bcd)
        sc = sc.Replace("-", "")
        sc = Strings.StrDup(12 - sc.Length, "0") & sc
        Return sc
    End Function

    ''' <summary>
    ''' Adds t seconds to midnight 1970-01-01; no time-zone conversion is applied, and the result
    ''' has an unspecified Kind.
    ''' </summary>
    Public Function GetDateFromUtc(t As Long) As DateTime
        Dim d As DateTime = New DateTime(1970, 1, 1, 0, 0, 0)
        Return DateAdd(DateInterval.Second, t, d)
    End Function
    ''' <summary>
    ''' Inverse of GetDateFromUtc: whole seconds from 1970-01-01 to d, taking d's clock value as it
    ''' stands without regard to its Kind.
    ''' </summary>
    Public Function ConvertDateToUtc(d As DateTime) As Long
        Dim d1 As DateTime = New DateTime(1970, 1, 1, 0, 0, 0)
        Return DateDiff(DateInterval.Second, d1, d)
    End Function
    Public Function GetDateFromUtcMs(t As Long) As DateTime
        Dim d As DateTime = New DateTime(1970, 1, 1, 0, 0, 0)
        ' t is in milliseconds, and one millisecond is 10,000 ticks: 1500 becomes 15,000,000
        ' ticks, which is 1.5 seconds.
        d = d.AddTicks(t * 10000.0)
        Return d
    End Function
    ''' <summary>
    ''' Counts whole seconds first and then multiplies by 1000, so the result is always a multiple
    ''' of 1000 and the milliseconds of d are dropped.
    ''' </summary>
    Public Function ConvertDateToUtcMs(d As DateTime) As Long
        Dim d1 As DateTime = New DateTime(1970, 1, 1, 0, 0, 0)
        Dim t As Long = DateDiff(DateInterval.Second, d1, d)
        Return t * 1000
    End Function
    ''' <summary>
    ''' Reads BCD year, month, day, hour and minute from the first five of length bytes at index;
    ''' seconds are 0. Hex shows a BCD byte as its two decimal digits, so 0x24 becomes "24", and +
    ''' 2000 adds numerically, giving 2024. Any failure returns DateTime.MinValue without logging.
    ''' </summary>
    Public Function GetDateFromBCDStrYYMMDDHHmm(bcd() As Byte, length As Integer, index As Integer) As DateTime
        Try
            Dim tmp(length - 1) As Byte
            Array.Copy(bcd, index, tmp, 0, tmp.Length)
            Return New DateTime(Hex(tmp(0)) + 2000, Hex(tmp(1)), Hex(tmp(2)), Hex(tmp(3)), Hex(tmp(4)), 0)

        Catch ex As Exception
        End Try
        Return DateTime.MinValue
    End Function
    Public Function GetDateFromBCDStrYYYYMMDDHHmm(bcd() As Byte, length As Integer, index As Integer) As DateTime
        Try
            Dim tmp(length - 1) As Byte
            Array.Copy(bcd, index, tmp, 0, tmp.Length)
            ' The year is built by string concatenation: Hex of the first byte followed by the
            ' zero-padded hex of the second. 0x20 and 0x05 give "20" & "05", which is year 2005;
            ' X2 keeps the inner zero that Hex would drop.
            Return New DateTime(Hex(tmp(0)) + tmp(1).ToString("X2"), Hex(tmp(2)), Hex(tmp(3)), Hex(tmp(4)), Hex(tmp(5)), 0)

        Catch ex As Exception
        End Try
        Return DateTime.MinValue
    End Function
    'yyyyMMddHHmmss
    Public Function GetDateFromBCDStr(bcd() As Byte, index As Integer) As DateTime
        Try
            Dim tmp(6) As Byte
            Array.Copy(bcd, index, tmp, 0, tmp.Length)
            ' Each field is the hex text of its BCD bytes, implicitly converted to Integer: bytes
            ' 20 24 01 31 12 00 00 give 2024-01-31 12:00:00. A failure returns DateTime.MinValue
            ' without logging.
            Return New DateTime(GetBCDStr(tmp, 2, 0), GetBCDStr(tmp, 1, 2), GetBCDStr(tmp, 1, 3), GetBCDStr(tmp, 1, 4), GetBCDStr(tmp, 1, 5), GetBCDStr(tmp, 1, 6))

        Catch ex As Exception
        End Try
        Return DateTime.MinValue
    End Function
    ''' <summary>
    ''' Same as GetBCDStr(bytes) but on a slice of length bytes taken at index. The hex text is
    ''' padded to 12 characters, so length must be at most 6.
    ''' </summary>
    Public Function GetDateBCDStr(bcd() As Byte, length As Integer, index As Integer) As String
        Dim tmp(length - 1) As Byte
        Array.Copy(bcd, index, tmp, 0, tmp.Length)
        Dim sc As String = BitConverter.ToString(tmp)
        sc = sc.Replace("-", "")
        sc = Strings.StrDup(12 - sc.Length, "0") & sc
        Return sc
    End Function
    ''' <summary>
    ''' Hex text of the slice with no padding: two characters per byte, e.g. length 2 gives four
    ''' characters.
    ''' </summary>
    Public Function GetBCDStr(bcd() As Byte, length As Integer, index As Integer) As String
        Dim tmp(length - 1) As Byte
        Array.Copy(bcd, index, tmp, 0, tmp.Length)
        Dim sc As String = BitConverter.ToString(tmp)
        sc = sc.Replace("-", "")
        Return sc
    End Function
    ''' <summary>
    ''' Here length counts characters, not bytes: longer hex text keeps its leftmost characters, and
    ''' shorter text is left-padded with "0", so 0x01 0x23 with length 6 gives "000123".
    ''' </summary>
    Public Function GetBCDStr(bcd() As Byte, length As Integer) As String
        Dim sc As String = BitConverter.ToString(bcd)
        sc = sc.Replace("-", "")
        If sc.Length > length Then
            Return Left(sc, length)
        End If
        sc = Strings.StrDup(length - sc.Length, "0") & sc
        Return sc
    End Function

    ''' <summary>
    ''' Encodes with GBK; Nothing gives an empty array rather than an exception.
    ''' </summary>
    Public Function ConvertStringToArray(s As String) As Array
        If s Is Nothing Then
            Dim o(-1) As Byte
            Return o
        End If
        Return Text.Encoding.GetEncoding("GBK").GetBytes(s)
    End Function
    ''' <summary>
    ''' Produces a field of exactly length bytes, with the GBK text at the start and zero bytes
    ''' after it. Longer text is cut to length bytes; the cut counts bytes, not characters.
    ''' </summary>
    Public Function ConvertStringToArrayAf(s As String, length As Integer) As Array
        Dim b(length - 1) As Byte
        If Not s Is Nothing Then
            Dim c() As Byte
            c = Text.Encoding.GetEncoding("GBK").GetBytes(s)
            If c.Length <= b.Length Then
                Array.Copy(c, 0, b, 0, c.Length)
            Else
                Array.Resize(c, length)
                b = c
            End If
        End If
        Return b
    End Function
    ''' <summary>
    ''' Anything IsNumeric rejects, including Nothing, yields 0 instead of throwing.
    ''' </summary>
    Public Function ConvertStringToDouble(s As String) As Double
        If IsNumeric(s) Then
            Return CDbl(s)
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Parses consecutive hex pairs, growing the array by one element per pair. With an odd length
    ''' the final lone character is read as one hex digit: "ABC" gives 0xAB 0x0C.
    ''' </summary>
    Public Function ConvertStringToBinary(s As String) As Array
        Dim b(0) As Byte
        Array.Resize(b, 0)
        Dim i As Integer = 0
        While i < s.Length
            ReDim Preserve b(b.Length)
            Dim t As String = Mid(s, i + 1, 2)
            ' i is always even, so the Double i / 2 converts to an exact integer index.
            b(i / 2) = Convert.ToByte(t, 16)
            i += 2
        End While
        Return b
    End Function

    ''' <summary>
    ''' Truncates to l characters and left-pads with "0" using this module's StrDup(String, Integer)
    ''' before GBK encoding. Double-byte characters can make the result longer than l bytes.
    ''' </summary>
    Public Function ConvertStringToArrayPrefix(s As String, l As Integer) As Array
        If s.Length > l Then
            s = Left(s, l)
        End If
        s = StrDup(s, l)
        Return Text.Encoding.GetEncoding("GBK").GetBytes(s)
    End Function
    ''' <summary>
    ''' Copies the GBK bytes into a zero-filled buffer of l bytes. The encoded text must fit in l
    ''' bytes; l double-byte characters encode to more than l bytes.
    ''' </summary>
    Public Function ConvertStringToArray(s As String, l As Integer) As Array
        If s.Length > l Then
            s = Left(s, l)
        End If
        Dim b(l - 1) As Byte
        Dim c() As Byte
        c = Text.Encoding.GetEncoding("GBK").GetBytes(s)
        Array.Copy(c, 0, b, 0, c.Length)
        Return b
    End Function
    ''' <summary>
    ''' BitConverter uses the machine's byte order, unlike the big-endian integer helpers below.
    ''' </summary>
    Public Function ConvertSingleToArray(s As Single) As Byte()
        Return BitConverter.GetBytes(s)
    End Function
    Public Function GetSingleFromArray(b() As Byte, i As Integer) As Single
        Return BitConverter.ToSingle(b, i)
    End Function

    Public Function ConvertDoubleToArray(s As Double) As Byte()
        Return BitConverter.GetBytes(s)
    End Function
    Public Function GetDoubleFromArray(b() As Byte, i As Integer) As Double
        Return BitConverter.ToDouble(b, i)
    End Function

    ''' <summary>
    ''' Drops one trailing zero byte if present, then decodes as GBK. The resize only rebinds the
    ''' local parameter, so the caller's array is left unchanged.
    ''' </summary>
    Public Function GetStringFromByteArray(recBytes() As Byte) As String
        If recBytes.Length > 0 Then
            If recBytes(recBytes.Length - 1) = 0 Then
                Array.Resize(recBytes, recBytes.Length - 1)
            End If
        End If
        Return Text.Encoding.GetEncoding("GBK").GetString(recBytes)
    End Function
    ''' <summary>
    ''' Decodes length bytes taken at index, stopping at the first zero byte and trimming
    ''' surrounding spaces, as for a fixed-width, zero-terminated text field.
    ''' </summary>
    Public Function GetStringFromByteArray(recBytes() As Byte, length As Integer, index As Integer) As String
        Dim tmp(length - 1) As Byte
        Array.Copy(recBytes, index, tmp, 0, tmp.Length)
        Dim zeroIndex As Integer = GetZeroIndex(tmp)
        If zeroIndex <> -1 Then
            Array.Resize(tmp, zeroIndex)
        End If
        Return Trim(Text.Encoding.GetEncoding("GBK").GetString(tmp))
    End Function

    ''' <summary>
    ''' Cuts at the first zero byte before ASCII decoding, so bytes after a terminator are ignored;
    ''' an empty array gives "".
    ''' </summary>
    Public Function GetStringFromByteArrayAscii(recBytes() As Byte) As String
        If recBytes.Length > 0 Then
            Dim zeroIndex As Integer = GetZeroIndex(recBytes)
            If zeroIndex <> -1 Then
                Array.Resize(recBytes, zeroIndex)
            End If
        End If
        Return Text.Encoding.ASCII.GetString(recBytes)
    End Function
    Public Function GetStringFromByteArrayAscii(recBytes() As Byte, length As Integer, index As Integer) As String
        Dim tmp(length - 1) As Byte
        Array.Copy(recBytes, index, tmp, 0, tmp.Length)
        Return GetStringFromByteArrayAscii(tmp)
    End Function
    ''' <summary>
    ''' Returns the position of the first zero byte, or -1 when the array has none.
    ''' </summary>
    Public Function GetZeroIndex(tmp() As Byte) As Integer
        Dim i As Integer = 0
        For Each b As Byte In tmp
            If b = 0 Then Return i
            i += 1
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Big-endian: the byte at index is the high byte, so 0x12 0x34 gives 0x1234 (4660).
    ''' </summary>
    Public Function GetShortFromByteArray(recBytes() As Byte, index As Integer) As UInt16
        Dim d As UInt16 = CInt(recBytes(index))
        d <<= 8
        index += 1
        d += CInt(recBytes(index))
        Return d
    End Function
    ''' <summary>
    ''' Little-endian counterpart: the byte at tmp + 1 is the high byte, so 0x34 0x12 gives 0x1234.
    ''' </summary>
    Public Function GetShortFromByteArrayL(recBytes() As Byte, tmp As Integer) As UInt16
        Dim index As Integer = tmp + 1
        Dim d As UInt16 = CInt(recBytes(index))
        d <<= 8
        index -= 1
        d += CInt(recBytes(index))
        Return d
    End Function

    ''' <summary>
    ''' Big-endian 4-byte read into a UInt64, so values up to 0xFFFFFFFF stay positive.
    ''' </summary>
    Public Function GetUInt32FromByteArray(recBytes() As Byte, index As Integer) As UInt64
        Dim d As UInt64 = CInt(recBytes(index))
        d <<= 8
        index += 1
        d += CInt(recBytes(index))
        d <<= 8
        index += 1
        d += CInt(recBytes(index))
        d <<= 8
        index += 1
        d += CInt(recBytes(index))
        Return d
    End Function
    ''' <summary>
    ''' Big-endian 4-byte read into Int32; a set top bit gives a negative result, e.g. FF FF FF FF
    ''' gives -1. Each shift leaves the low byte zero before the add, so the additions cannot
    ''' overflow.
    ''' </summary>
    Public Function GetInt32FromByteArray(recBytes() As Byte, index As Integer) As Int32
        Dim d As Int32 = CInt(recBytes(index))
        d <<= 8
        index += 1
        d += CInt(recBytes(index))
        d <<= 8
        index += 1
        d += CInt(recBytes(index))
        d <<= 8
        index += 1
        d += CInt(recBytes(index))
        Return d
    End Function
    ''' <summary>
    ''' Little-endian counterpart, reading from tmp + 3 down to tmp, so 78 56 34 12 gives
    ''' 0x12345678.
    ''' </summary>
    Public Function GetInt32FromByteArrayL(recBytes() As Byte, tmp As Integer) As Integer
        Dim index As Integer = tmp + 3
        Dim d As Int32 = CInt(recBytes(index))
        d <<= 8
        index -= 1
        d += CInt(recBytes(index))
        d <<= 8
        index -= 1
        d += CInt(recBytes(index))
        d <<= 8
        index -= 1
        d += CInt(recBytes(index))
        Return d
    End Function
    ''' <summary>
    ''' Big-endian 16-bit read, the same result as GetShortFromByteArray.
    ''' </summary>
    Public Function GetWordFromByte(tmpBytes() As Byte, j As Integer) As UInt16
        Dim d As UInt16
        d = tmpBytes(j)
        j += 1
        d = (d << 8) + tmpBytes(j)
        j += 1
        Return d
    End Function
    ''' <summary>
    ''' Big-endian 32-bit read into UInt64, like GetUInt32FromByteArray.
    ''' </summary>
    Public Function GetDWordFromByteUlong(tmpBytes() As Byte, j As Integer) As UInt64
        Dim d As UInt64 = 0
        d = tmpBytes(j)
        j += 1
        d = (d << 8) + tmpBytes(j)
        j += 1
        d = (d << 8) + tmpBytes(j)
        j += 1
        d = (d << 8) + tmpBytes(j)
        j += 1
        Return d
    End Function

    ''' <summary>
    ''' Big-endian 32-bit read into Int32; a high bit in the first byte gives a negative value, as
    ''' in GetInt32FromByteArray.
    ''' </summary>
    Public Function GetDWordFromByte(tmpBytes() As Byte, j As Integer) As Int32
        Dim d As Integer = 0
        d = tmpBytes(j)
        j += 1
        d = (d << 8) + tmpBytes(j)
        j += 1
        d = (d << 8) + tmpBytes(j)
        j += 1
        d = (d << 8) + tmpBytes(j)
        j += 1
        Return d
    End Function
    ''' <summary>
    ''' Needs six bytes from startIndex; with fewer available it returns the current time instead of
    ''' throwing.
    ''' </summary>
    Public Function GetDateFromBytes(recBytes() As Byte, startIndex As Integer) As DateTime
        Dim st() As Byte
        If recBytes.Length < startIndex + 6 Then Return Now
        ReDim st(5)
        Array.Copy(recBytes, startIndex, st, 0, st.Length)
        Return GetDateFromBytes(st)
    End Function
    ''' <summary>
    ''' Stores each field as a plain binary byte, not BCD, with the year offset from 2000: 2024
    ''' becomes 24 (0x18). Years outside 2000–2255 make CByte throw.
    ''' </summary>
    Public Function ConvertDateToBytes(d As DateTime) As Byte()
        Dim st(5) As Byte
        Dim i As Integer = 0
        st(i) = CByte(d.Year - 2000)
        i += 1
        st(i) = CByte(d.Month)
        i += 1
        st(i) = CByte(d.Day)
        i += 1
        st(i) = CByte(d.Hour)
        i += 1
        st(i) = CByte(d.Minute)
        i += 1
        st(i) = CByte(d.Second)
        Return st
    End Function
    ''' <summary>
    ''' Inverse of ConvertDateToBytes: six binary bytes, year offset from 2000. Fewer than six bytes
    ''' yields Now.
    ''' </summary>
    Public Function GetDateFromBytes(recBytes() As Byte) As DateTime
        If recBytes.Length < 6 Then Return Now
        Dim i As Integer = 0
        Dim y As Byte = recBytes(i)
        i += 1
        Dim mo As Byte = recBytes(i)
        i += 1
        Dim d As Byte = recBytes(i)
        i += 1
        Dim h As Byte = recBytes(i)
        i += 1
        Dim m As Byte = recBytes(i)
        i += 1
        Dim s As Byte = recBytes(i)
        i += 1
        Return New DateTime(y + 2000, mo, d, h, m, s)
    End Function
    ''' <summary>
    ''' Reverses 8 bytes before BitConverter reads them, so on a little-endian machine the first
    ''' byte becomes the most significant, i.e. a big-endian read.
    ''' </summary>
    Public Function GetLongFromByte(tmpBytes() As Byte, j As Integer) As UInt64

        Dim bc(7) As Byte
        Array.Copy(tmpBytes, j, bc, 0, bc.Length)
        Dim bcd(7) As Byte
        Dim i As Integer = 0
        While i < 8
            bcd(bc.Length - i - 1) = bc(i)
            i += 1
        End While
        Return BitConverter.ToUInt64(bcd, 0)
    End Function

    ''' <summary>
    ''' Zero-pads the decimal text to len characters, e.g. 7 with len 3 gives "007". The text must
    ''' not already be longer than len, or the pad count turns negative.
    ''' </summary>
    Public Function StrDup(convertInt As Integer, len As Integer) As String
        Return Strings.StrDup(len - convertInt.ToString.Length, "0") & convertInt.ToString
    End Function
    ''' <summary>
    ''' Same left zero-padding for text; ConvertStringToArrayPrefix uses it.
    ''' </summary>
    Public Function StrDup(s As String, len As Integer) As String
        Return Strings.StrDup(len - s.Length, "0") & s
    End Function
    ''' <summary>
    ''' Writes para big-endian, most significant byte first: 0x12345678 becomes 12 34 56 78. Shifts
    ''' bind tighter than And, so each byte is masked after shifting.
    ''' </summary>
    Public Function ConvertInt32ToArray(para As UInt32) As Array
        Dim i As Integer = 0
        Dim b(3) As Byte
        b(i) = CByte(para >> 24 And 255)
        i += 1
        b(i) = CByte(para >> 16 And 255)
        i += 1
        b(i) = CByte(para >> 8 And 255)
        i += 1
        b(i) = CByte(para And 255)
        Return b
    End Function
    ''' <summary>
    ''' Reverses BitConverter's bytes, giving big-endian output on a little-endian machine;
    ''' GetLongFromByte reads it back.
    ''' </summary>
    Public Function ConvertLongToArray(para As UInt64) As Array
        Dim i As Integer = 0
        Dim b() As Byte = BitConverter.GetBytes(para)
        Dim b2(b.Length - 1) As Byte
        While i < b.Length
            b2(b.Length - i - 1) = b(i)
            i += 1
        End While
        Return b2


    End Function
    ''' <summary>
    ''' Big-endian 2 bytes, the inverse of GetShortFromByteArray.
    ''' </summary>
    Public Function ConvertShortToArray(para As UInt16) As Array
        Dim i As Integer = 0
        Dim b(1) As Byte
        b(i) = CByte(para >> 8 And 255)
        i += 1
        b(i) = CByte(para And 255)
        Return b
    End Function
    ''' <summary>
    ''' Six BCD bytes in yyMMddHHmmss order; Hex shows each byte as its decimal digits, so 0x59
    ''' becomes 59. Invalid values throw to the caller.
    ''' </summary>
    Public Function ConvertBcdHexToDate(bcd() As Byte) As DateTime
        Return New DateTime(Hex(bcd(0)) + 2000, Hex(bcd(1)), Hex(bcd(2)), Hex(bcd(3)), Hex(bcd(4)), Hex(bcd(5)))
    End Function
    Public Function ConvertBcdHexToDateFullYear(bcd() As Byte) As DateTime
        ' ToString("d2") followed by Hex turns the first year byte back into its BCD digits, and
        ' ToString("X2") keeps both digits of the second; they are then concatenated: 0x12 0x34
        ' gives year 1234.
        Return New DateTime(Hex(bcd(0).ToString("d2")) + bcd(1).ToString("X2"), Hex(bcd(2)), Hex(bcd(3)), Hex(bcd(4)), Hex(bcd(5)), Hex(bcd(6)))
    End Function
    ''' <summary>
    ''' Same two-byte year decoding as ConvertBcdHexToDateFullYear, but reads only year, month and
    ''' day, so the time is midnight.
    ''' </summary>
    Public Function ConvertBcdHexToDateYYYYMMDD(bcd() As Byte) As DateTime
        Return New DateTime(Hex(bcd(0).ToString("d2")) + bcd(1).ToString("X2"), Hex(bcd(2)), Hex(bcd(3)))
    End Function
    ''' <summary>
    ''' Takes seven bytes at startIndex and decodes them exactly as the array overload does.
    ''' </summary>
    Public Function ConvertBcdHexToDateFullYear(recBytes() As Byte, startIndex As Integer) As DateTime
        Dim st(6) As Byte
        Array.Copy(recBytes, startIndex, st, 0, st.Length)
        Return New DateTime(Hex(st(0).ToString("d2")) + st(1).ToString("X2"), Hex(st(2)), Hex(st(3)), Hex(st(4)), Hex(st(5)), Hex(st(6)))
    End Function
    ''' <summary>
    ''' Parses the text as hex pairs into bytes, so "20240131120000" gives seven BCD bytes and then
    ''' 2024-01-31 12:00:00. Any failure is logged and Now is returned.
    ''' </summary>
    Public Function ConvertBcdHexToDateFullYear(bcdStr As String) As DateTime
        Try
            Dim b(bcdStr.Length / 2 - 1) As Byte
            Dim i As Integer = 0
            While i < b.Length
                b(i) = Convert.ToByte(Mid(bcdStr, i * 2 + 1, 2), 16)
                i += 1
            End While
            Return ConvertBcdHexToDateFullYear(b)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertBcdHexToDateFullYear:" & bcdStr)
        End Try
        Return Now
    End Function
    ''' <summary>
    ''' Six-byte version: "240131120000" decodes to 2024-01-31 12:00:00, with failures logged and
    ''' Now returned.
    ''' </summary>
    Public Function ConvertBcdHexToDate(bcdStr As String) As DateTime
        Try
            Dim b(bcdStr.Length / 2 - 1) As Byte
            Dim i As Integer = 0
            While i < b.Length
                b(i) = Convert.ToByte(Mid(bcdStr, i * 2 + 1, 2), 16)
                i += 1
            End While
            Return ConvertBcdHexToDate(b)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertBcdHexToDate:" & bcdStr)
        End Try
        Return Now
    End Function
    ''' <summary>
    ''' Takes six bytes starting at startINdex and decodes them as yyMMddHHmmss BCD.
    ''' </summary>
    Public Function ConvertBcdHexToDate(body() As Byte, len As Integer, startINdex As Integer) As DateTime
        Dim bcdStr(5) As Byte
        Array.Copy(body, startINdex, bcdStr, 0, bcdStr.Length)
        Return ConvertBcdHexToDate(bcdStr)
    End Function

    ''' <summary>
    ''' Reads the bytes' hex text as decimal digits: 0x01 0x23 0x45 gives "012345", which is 12345.
    ''' A nibble above 9 makes CULng throw to the caller.
    ''' </summary>
    Public Function ConvertBcdToUInt(bcd() As Byte) As UInt64
        Return CULng(BitConverter.ToString(bcd).Replace("-", ""))
    End Function
    ''' <summary>
    ''' Reverses the slice first, so the least significant BCD byte comes first: 0x45 0x23 0x01
    ''' gives 12345.
    ''' </summary>
    Public Function ConvertBcdToUIntSe(data() As Byte, startIndex As Integer, len As Integer) As UInt64
        Dim arr(len - 1) As Byte
        Array.Copy(data, startIndex, arr, 0, len)
        Array.Reverse(arr)
        Return CULng(BitConverter.ToString(arr).Replace("-", ""))
    End Function
    ''' <summary>
    ''' Same as the whole-array form, applied to len bytes taken at startIndex.
    ''' </summary>
    Public Function ConvertBcdToUInt(data() As Byte, startIndex As Integer, len As Integer) As UInt64
        Dim arr(len - 1) As Byte
        Array.Copy(data, startIndex, arr, 0, len)
        Return CULng(BitConverter.ToString(arr).Replace("-", ""))
    End Function
    ''' <summary>
    ''' Unlike the Hex variants, the bytes are plain binary values: 24 (0x18) means year 2024.
    ''' </summary>
    Public Function ConvertBcdToDate(bcd() As Byte) As DateTime
        Return New DateTime(bcd(0) + 2000, bcd(1), bcd(2), bcd(3), bcd(4), bcd(5))
    End Function
    Public Function ConvertBcdToDateFullYear(bcd() As Byte) As DateTime
        ' Each year byte is written as two decimal digits and the two are joined: 20 and 24 give
        ' "2024", which converts to the year.
        Return New DateTime((bcd(0).ToString("d2") + bcd(1).ToString("d2")), bcd(2), bcd(3), bcd(4), bcd(5), bcd(6))
    End Function
    ''' <summary>
    ''' Copies seven bytes at startIndex and decodes them as binary fields like the array overload.
    ''' </summary>
    Public Function ConvertBcdToDateFullYear(recBytes() As Byte, startIndex As Integer) As DateTime
        Dim st(6) As Byte
        Array.Copy(recBytes, startIndex, st, 0, st.Length)
        Return New DateTime((st(0).ToString("d2") + st(1).ToString("d2")), st(2), st(3), st(4), st(5), st(6))
    End Function
    ''' <summary>
    ''' Parses the text as decimal pairs, not hex: "20240131120000" gives 20, 24, 1, 31, 12, 0, 0,
    ''' which decode as 2024-01-31 12:00:00. Failures are logged and Now is returned.
    ''' </summary>
    Public Function ConvertBcdToDateFullYear(bcdStr As String) As DateTime
        Try
            Dim b(bcdStr.Length / 2 - 1) As Byte
            Dim i As Integer = 0
            While i < b.Length
                b(i) = CByte(Mid(bcdStr, i * 2 + 1, 2))
                i += 1
            End While
            Return ConvertBcdToDateFullYear(b)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertBcdToDate:" & bcdStr)
        End Try
        Return Now
    End Function
    ''' <summary>
    ''' Six-pair form: "240131120000" gives 24, 1, 31, 12, 0, 0, which decode as 2024-01-31
    ''' 12:00:00.
    ''' </summary>
    Public Function ConvertBcdToDate(bcdStr As String) As DateTime
        Try
            Dim b(bcdStr.Length / 2 - 1) As Byte
            Dim i As Integer = 0
            While i < b.Length
                b(i) = CByte(Mid(bcdStr, i * 2 + 1, 2))
                i += 1
            End While
            Return ConvertBcdToDate(b)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertBcdToDate:" & bcdStr)
        End Try
        Return Now
    End Function
    ''' <summary>
    ''' Decodes the six binary bytes found at startINdex.
    ''' </summary>
    Public Function ConvertBcdToDate(body() As Byte, len As Integer, startINdex As Integer) As DateTime
        Dim bcdStr(5) As Byte
        Array.Copy(body, startINdex, bcdStr, 0, bcdStr.Length)
        Return ConvertBcdToDate(bcdStr)
    End Function
    ''' <summary>
    ''' Reads a yyyyMMddHHmmss string with 1-based Mid slices that are implicitly converted to
    ''' Integer: "20240131120000" gives 2024-01-31 12:00:00.
    ''' </summary>
    Public Function ConvertDateStringToDate(ds As String) As DateTime
        Dim index As Integer = 1
        Dim y As Integer = Mid(ds, index, 4)
        index += 4
        Dim mm As Integer = Mid(ds, index, 2)
        index += 2
        Dim d As Integer = Mid(ds, index, 2)
        index += 2
        Dim h As Integer = Mid(ds, index, 2)
        index += 2
        Dim m As Integer = Mid(ds, index, 2)
        index += 2
        Dim s As Integer = Mid(ds, index, 2)
        Return New DateTime(y, mm, d, h, m, s)
    End Function
    ''' <summary>
    ''' Formats to exactly 12 digits for the fixed 12-digit packer: 2024-01-31 12:00:00 gives BCD
    ''' bytes 24 01 31 12 00 00.
    ''' </summary>
    Public Function ConvertDateToBcd(d As DateTime) As Byte()
        Dim b() As Byte = GetBCDArray(d.ToString("yyMMddHHmmss"))
        Return b
    End Function
    ''' <summary>
    ''' Fourteen digits packed with length 14 give seven BCD bytes, the layout
    ''' ConvertBcdHexToDateFullYear decodes.
    ''' </summary>
    Public Function ConvertDateToBcdFullYear(d As DateTime) As Byte()
        Dim b() As Byte = GetBCDArray(d.ToString("yyyyMMddHHmmss"), 14)
        Return b
    End Function
    ''' <summary>
    ''' Scales by one million and rounds toward negative infinity, e.g. 1.5 gives 1500000.
    ''' </summary>
    Public Function ConvertJWDToInteger(d As Single) As Integer
        Return Int(d * 1000000.0)
    End Function

    ''' <summary>
    ''' Replaces each two-byte searchFlag sequence from startPos onward with the single byte
    ''' replaceFlag, shrinking the array by one each time. Example: 05 10 01 06 with searchFlag 10
    ''' 01 and replaceFlag 20 becomes 05 20 06. It recurses once per occurrence, and b is ByRef so
    ''' the caller receives the new array.
    ''' </summary>
    Public Sub UnEscap(ByRef b() As Byte, searchFlag() As Byte, replaceFlag As Byte, startPos As Integer)
        Try
            Dim index As Integer = IsContainsFlagUnEscape(b, searchFlag, replaceFlag, startPos)
            If index = -1 Then
                Exit Sub
            End If
            Dim re(b.Length - 1 - 1) As Byte
            Array.Copy(b, 0, re, 0, index)
            re(index) = replaceFlag
            Array.Copy(b, index + 2, re, index + 1, re.Length - index - 1)
            b = re
            ' Resuming at index + 1 skips the byte just written, so a replacement byte is never
            ' read as the start of another sequence.
            UnEscap(b, searchFlag, replaceFlag, index + 1)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnEscap")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first position at or after startPos where the two bytes of fB appear, or -1.
    ''' </summary>
    Private Function IsContainsFlagUnEscape(b() As Byte, fB() As Byte, replaceFlag As Byte, startPos As Integer) As Integer
        Try
            For i As Integer = startPos To b.Length - 2
                If b(i) = fB(0) And b(i + 1) = fB(1) Then
                    Return i
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsFlagPro")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Inverse of UnEscap: each searchFlag byte from startPos onward becomes the two bytes of
    ''' replaceFlag, growing the array by one. Example: 05 20 06 with searchFlag 20 and replacement
    ''' 10 01 becomes 05 10 01 06.
    ''' </summary>
    Public Sub Escap(ByRef b() As Byte, startPos As Integer, searchFlag As Byte, replaceFlag As Byte())
        Try
            Dim v2 As Byte = replaceFlag(1)
            Dim v1 As Byte = replaceFlag(0)
            Dim index As Integer = IsContainsFlag(b, searchFlag, startPos)
            If index = -1 Then
                Exit Sub
            End If
            Dim re(b.Length) As Byte
            Array.Copy(b, 0, re, 0, index)
            re(index) = v1
            re(index + 1) = v2
            Array.Copy(b, index + 1, re, index + 2, re.Length - index - 2)
            b = re
            ' Restarting at index + 2 skips the inserted pair, so a replacement that contains
            ' searchFlag is not expanded again.
            Escap(b, index + 2, searchFlag, replaceFlag)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Escap")
        End Try
    End Sub
    ''' <summary>
    ''' Each pass asks GetFlagIndexInArray for the first occurrence of flag(0) at or after i. A full
    ''' match (its index) or no occurrence (-1) ends the search; -2, meaning the first byte was
    ''' found but the rest differs, moves to the next start position.
    ''' </summary>
    Public Function IsContainsFlag(searchBytes() As Byte, flag() As Byte, sindex As Integer) As Integer

        Try
            If sindex > searchBytes.Length - flag.Length Then
                Return -1
            End If
            For i As Integer = sindex To searchBytes.Length - flag.Length - 1

                Dim index = GetFlagIndexInArray(searchBytes, flag, i)
                If index >= -1 Then
                    Return index
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsFlag")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns the index of a full match at the first flag(0) found from sindex, -2 when that
    ''' candidate differs, or -1 when flag(0) is absent. An exception, such as too few bytes after
    ''' the candidate, is swallowed and reported as -1.
    ''' </summary>
    Private Function GetFlagIndexInArray(searchBytes() As Byte, flag() As Byte, sindex As Integer) As Integer

        Try
            Dim index As Integer = Array.IndexOf(searchBytes, flag(0), sindex)
            If index = -1 Then
                Return -1
            End If
            Dim tmp(flag.Length - 1) As Byte
            Array.Copy(searchBytes, index, tmp, 0, tmp.Length)
            If IsArrayEquals(tmp, flag) Then
                Return index
            End If
            Return -2
        Catch ex As Exception
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Arrays match only when their lengths and every byte agree.
    ''' </summary>
    Private Function IsArrayEquals(ar1() As Byte, ar2() As Byte) As Boolean
        Try
            If ar1.Length <> ar2.Length Then
                Return False
            End If
            For i As Integer = 0 To ar1.Length - 1
                If ar1(i) <> ar2(i) Then Return False
            Next
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsArrayEquals")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Linear scan for one byte; a startPos past the end returns -1 because the loop does not run.
    ''' </summary>
    Public Function IsContainsFlag(b() As Byte, searchFlag As Byte, startPos As Integer) As Integer
        Try
            For i As Integer = startPos To b.Length - 1

                If b(i) = searchFlag Then
                    Return i
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsFlag")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Parses dash-separated hex, the format BitConverter.ToString produces. Text without any dash,
    ''' including a single byte such as "1A", returns Nothing.
    ''' </summary>
    Public Function ConvertHexStringToArray(hexStr As String) As Byte()
        If Not hexStr.Contains("-") Then Return Nothing
        Dim arr() As String = hexStr.Split("-")
        Dim b(arr.Length - 1) As Byte
        For index As Integer = 0 To arr.Length - 1
            b(index) = Convert.ToByte(arr(index), 16)
        Next
        Return b
    End Function
    ''' <summary>
    ''' Splits contiguous hex into pairs and rejoins them with dashes: "1A2B" gives "1A-2B", then
    ''' 0x1A 0x2B. The loop needs two characters left, so an odd trailing character is dropped
    ''' ("1A2" gives only 0x1A), and a single pair has no dash and yields Nothing.
    ''' </summary>
    Public Function ConvertHexStringToArray1(hexStr As String) As Byte()
        Dim str As String = String.Empty
        Dim index As Integer = 1
        While index < hexStr.Length
            str += Mid(hexStr, index, 2) & "-"
            index += 2
        End While
        str = Microsoft.VisualBasic.Left(str, str.Length - 1)
        Return ConvertHexStringToArray(str)
    End Function

    ''' <summary>
    ''' Parses comma-separated hex such as "1A,2B".
    ''' </summary>
    Public Function ConvertHexStringToArray2(hexStr As String) As Byte()
        Dim arr() As String = hexStr.Split(",")
        Dim b(arr.Length - 1) As Byte
        Dim index As Integer = 0
        For Each str As String In arr
            b(index) = Convert.ToByte(str, 16)
            index += 1
        Next
        Return b
    End Function
    ''' <summary>
    ''' Parses hex separated by single spaces, such as "1A 2B".
    ''' </summary>
    Public Function ConvertHexStringToArray3(hexStr As String) As Byte()
        Dim arr() As String = hexStr.Split(" ")
        Dim b(arr.Length - 1) As Byte
        Dim index As Integer = 0
        For Each str As String In arr
            b(index) = Convert.ToByte(str, 16)
            index += 1
        Next
        Return b
    End Function

End Module
