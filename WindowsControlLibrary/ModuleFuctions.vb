''' <summary>
''' 公用函数：数据库读值（DBNull 时给缺省值）、校验和、报警类型、地址与字符串转换
''' </summary>
Public Module ModuleFuctions

#Region "数据库读值"
    ''' <summary>
    ''' 字段为 DBNull 时返回 Nothing，否则返回字段的文本
    ''' </summary>
    Public Function isStrDbNull(ByVal r As IDataRecord, ByVal name As String) As String
        ' The field is read twice through the indexer; a missing column is not treated as null,
        ' the indexer's own exception propagates. CStr converts non-string values by VB rules, so
        ' a number becomes its text.
        If IsDBNull(r(name)) Then Return Nothing
        Return CStr(r(name))
    End Function
    ''' <summary>
    ''' Same rule for a DataRow, whose indexer looks the column up by name.
    ''' </summary>
    Public Function isStrDbNull(ByVal r As DataRow, ByVal name As String) As String
        If IsDBNull(r(name)) Then Return Nothing
        Return CStr(r(name))
    End Function

    ''' <summary>
    ''' 字段为 DBNull 时返回空串
    ''' </summary>
    Public Function isStrDbNullReturnEmpty(ByVal r As IDataRecord, ByVal name As String) As String
        ' Gives "" instead of Nothing, so callers can concatenate or compare without a Nothing
        ' check.
        If IsDBNull(r(name)) Then Return String.Empty
        Return CStr(r(name))
    End Function
    Public Function isStrDbNullReturnEmpty(ByVal r As DataRow, ByVal name As String) As String
        If IsDBNull(r(name)) Then Return String.Empty
        Return CStr(r(name))
    End Function

    Public Function isIntDbNull(ByVal r As IDataRecord, ByVal name As String) As Integer
        If IsDBNull(r(name)) Then Return 0
        ' CInt rounds fractions to the nearest even integer (2.5 → 2, 3.5 → 4) and throws
        ' OverflowException outside the Integer range.
        Return CInt(r(name))
    End Function
    Public Function isIntDbNull(ByVal r As DataRow, ByVal name As String) As Integer
        If IsDBNull(r(name)) Then Return 0
        Return CInt(r(name))
    End Function

    ''' <summary>
    ''' 字段为 DBNull 时返回 Nothing（即 Date.MinValue）
    ''' </summary>
    Public Function isDateDbNull(ByVal r As IDataRecord, ByVal name As String) As Date
        If IsDBNull(r(name)) Then Return Nothing
        Return CDate(r(name))
    End Function
    Public Function isDateDbNull(ByVal r As DataRow, ByVal name As String) As Date
        If IsDBNull(r(name)) Then Return Nothing
        Return CDate(r(name))
    End Function

    Public Function isSingleDbNull(ByVal r As IDataRecord, ByVal name As String) As Single
        If IsDBNull(r(name)) Then Return 0
        ' CSng narrows Double or Decimal values to about seven significant digits.
        Return CSng(r(name))
    End Function
    Public Function isSingleDbNull(ByVal r As DataRow, ByVal name As String) As Single
        If IsDBNull(r(name)) Then Return 0
        Return CSng(r(name))
    End Function

    Public Function isDecimalDbNull(ByVal r As IDataRecord, ByVal name As String) As Decimal
        If IsDBNull(r(name)) Then Return 0
        Return CDec(r(name))
    End Function
    Public Function isDecimalDbNull(ByVal r As DataRow, ByVal name As String) As Decimal
        If IsDBNull(r(name)) Then Return 0
        Return CDec(r(name))
    End Function

    Public Function isBooleanDbNull(ByVal r As IDataRecord, ByVal name As String) As Boolean
        If IsDBNull(r(name)) Then Return False
        ' CBool follows VB conversion: nonzero numbers are True, and text that is neither a
        ' boolean nor a number throws InvalidCastException.
        Return CBool(r(name))
    End Function
    Public Function isBooleanDbNull(ByVal r As DataRow, ByVal name As String) As Boolean
        If IsDBNull(r(name)) Then Return False
        Return CBool(r(name))
    End Function

    Public Function isUshortDbNull(ByVal r As IDataRecord, ByVal name As String) As UShort
        If IsDBNull(r(name)) Then Return 0
        ' CUShort throws OverflowException for negative values or values above 65535 instead of
        ' returning 0.
        Return CUShort(r(name))
    End Function
    Public Function isUshortDbNull(ByVal r As DataRow, ByVal name As String) As UShort
        If IsDBNull(r(name)) Then Return 0
        Return CUShort(r(name))
    End Function

    Public Function isByteDbNull(ByVal r As IDataRecord, ByVal name As String) As Byte
        If IsDBNull(r(name)) Then Return 0
        ' CByte likewise accepts only 0–255.
        Return CByte(r(name))
    End Function
    Public Function isByteDbNull(ByVal r As DataRow, ByVal name As String) As Byte
        If IsDBNull(r(name)) Then Return 0
        Return CByte(r(name))
    End Function

    Public Function isDoubleDbNull(ByVal r As IDataRecord, ByVal name As String) As Double
        If IsDBNull(r(name)) Then Return 0
        Return CDbl(r(name))
    End Function

    ''' <summary>
    ''' Vehicle 表的 VehicleType 列，DBNull 时为空串
    ''' </summary>
    Public Function isVtypeDbNull(ByVal r As IDataRecord) As String
        ' Delegates to the empty-string variant, so a vehicle without a type yields "".
        Return isStrDbNullReturnEmpty(r, "VehicleType")
    End Function
    Public Function isVtypeDbNull(ByVal r As DataRow) As String
        Return isStrDbNullReturnEmpty(r, "VehicleType")
    End Function
#End Region

#Region "校验"
    ''' <summary>
    ''' 最后一个字节是校验位：对除最后一个字节以外的全部字节求异或
    ''' </summary>
    Public Function GetXorCrcLastIsCrc(ByVal b() As Byte) As Byte
        ' endIndex = Length - 2 leaves out the last byte: {1,2,3,0} gives 1 Xor 2 Xor 3 = 0. With
        ' fewer than two bytes the range is empty and the result is 0.
        Return GetXorCrcLastIsCrc(b, 0, b.Length - 2)
    End Function
    ''' <summary>
    ''' 对 b(startIndex) 到 b(endIndex)（含）求异或
    ''' </summary>
    Public Function GetXorCrcLastIsCrc(ByVal b() As Byte, ByVal startIndex As Integer, ByVal endIndex As Integer) As Byte
        ' Both ends are inclusive; starting from 0 makes an empty range (startIndex > endIndex)
        ' yield 0.
        Dim crc As Byte = 0
        For i As Integer = startIndex To endIndex
            crc = crc Xor b(i)
        Next
        Return crc
    End Function
    ''' <summary>
    ''' 对全部字节求异或
    ''' </summary>
    Public Function GetXorCrcBasic(ByVal b() As Byte) As Byte
        ' Includes the last byte, so a frame whose last byte is its correct XOR check gives 0.
        Return GetXorCrcLastIsCrc(b, 0, b.Length - 1)
    End Function
    ''' <summary>
    ''' b(startIndex) 到 b(endIndex) 的累加和（取低8位）；lastIsCrc 为 True 时 b(endIndex) 是校验位本身，不计入
    ''' </summary>
    Public Function GetAddCrc(ByVal b() As Byte, ByVal lastIsCrc As Boolean, ByVal startIndex As Integer, ByVal endIndex As Integer) As Byte
        ' endIndex is ByVal, so shortening it here does not reach the caller.
        If lastIsCrc Then endIndex -= 1
        Dim sum As Integer = 0
        For i As Integer = startIndex To endIndex
            ' Masking at each step keeps sum in 0–255 so CByte never overflows: 200 + 100 = 300,
            ' And &HFF gives 44.
            sum = (sum + b(i)) And &HFF
        Next
        Return CByte(sum)
    End Function
    ''' <summary>
    ''' CRC-CCITT（与上级平台链路同一算法）的 16 位值
    ''' </summary>
    Public Function authCRC16(ByVal data() As Byte) As UInt16
        ' The CRC routine returns bytes; the 16-bit value is read starting at index 0.
        Return GetShortFromByteArray(GBPlatform.ModuleCRC16.CRC16(data), 0)
    End Function
#End Region

#Region "报警"
    ''' <summary>
    ''' 把定位信息改为报警：协议号为接收报警，MyRecBytesTotal 为报警位，MyRemoteHostIP 为报警名称
    ''' </summary>
    Public Sub SetAlertType(ByVal sm As ClassSendMsg, ByVal alertType As EnumAlertBit)
        With sm
            .MyProtocolNo = AckInfo.RecAlert
            ' CULng gives the enum's numeric bit value, while ToString below gives its member
            ' name.
            .MyRecBytesTotal = CULng(alertType)
            .MyRemoteHostIP = alertType.ToString
        End With
    End Sub
#End Region

#Region "校验合法性"
    ''' <summary>
    ''' 终端号长度须为 tidLen；isNumberic 为 True 时须全为数字
    ''' </summary>
    Public Function ISValideTerminalID(ByVal tid As String, ByVal tidLen As Integer, ByVal isNumberic As Boolean) As Boolean
        ' OrElse short-circuits, so Length is never read on Nothing.
        If tid Is Nothing OrElse tid.Length <> tidLen Then Return False
        If isNumberic Then Return ISValideNumStr(tid)
        Return True
    End Function
    ''' <summary>
    ''' 非空且全为数字
    ''' </summary>
    Public Function ISValideNumStr(ByVal s As String) As Boolean
        If String.IsNullOrEmpty(s) Then Return False
        For Each c As Char In s
            ' Char.IsDigit accepts any Unicode decimal digit, such as full-width digits, not only
            ' 0–9.
            If Not Char.IsDigit(c) Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' 点分四段的 IPv4 地址
    ''' </summary>
    Public Function IsValideAddr(ByVal addr As String) As Boolean
        If addr Is Nothing Then Return False
        Dim parts() As String = addr.Trim.Split("."c)
        If parts.Length <> 4 Then Return False
        Dim v As Byte
        For Each p As String In parts
            If Not ISValideNumStr(p) OrElse Not Byte.TryParse(p, v) Then Return False
        Next
        Return True
    End Function
#End Region

#Region "转换"
    ''' <summary>
    ''' 按 blockSize 字节切块，最后一块可较短
    ''' </summary>
    Public Function SplitArrayToBlocks(ByVal data() As Byte, ByVal blockSize As Integer) As ArrayList
        Dim blocks As New ArrayList
        Dim pos As Integer = 0
        While pos < data.Length
            ' blockSize must be positive, since pos advances by each block's length. 10 bytes with
            ' blockSize 4 give blocks of 4, 4 and 2; empty data gives an empty list.
            Dim block(Math.Min(blockSize, data.Length - pos) - 1) As Byte
            Array.Copy(data, pos, block, 0, block.Length)
            blocks.Add(block)
            pos += block.Length
        End While
        Return blocks
    End Function
    ''' <summary>
    ''' 二进制命令包：6 字节命令字 + "," + 数据 + ";"（数据中的 ";" 须已转义）
    ''' </summary>
    Public Function GetBinarySendBytes(ByVal cmdKey As String, ByVal data() As Byte) As Byte()
        Dim head() As Byte = System.Text.Encoding.ASCII.GetBytes(cmdKey & ",")
        ' Upper bound is total length - 1; the extra final byte holds the terminator.
        Dim result(head.Length + data.Length + 1 - 1) As Byte
        Array.Copy(head, 0, result, 0, head.Length)
        Array.Copy(data, 0, result, head.Length, data.Length)
        result(result.Length - 1) = &H3B
        Return result
    End Function
    ''' <summary>
    ''' 秒数转为 H:mm:ss
    ''' </summary>
    Public Function ConvertSecondToHourStr(ByVal seconds As Long) As String
        ' Hours are not wrapped at 24: 3725 → "1:02:05", 90000 → "25:00:00".
        Return String.Format("{0}:{1:00}:{2:00}", seconds \ 3600, (seconds Mod 3600) \ 60, seconds Mod 60)
    End Function
    ''' <summary>
    ''' 秒数转为 x小时x分x秒
    ''' </summary>
    Public Function ConvertSecondToHourStrChinese(ByVal seconds As Long) As String
        ' Same split, without zero padding: 3725 → "1小时2分5秒".
        Return String.Format("{0}小时{1}分{2}秒", seconds \ 3600, (seconds Mod 3600) \ 60, seconds Mod 60)
    End Function
    ''' <summary>
    ''' "a.b.c.d" 转为 4 字节
    ''' </summary>
    Public Function ConvertIPStrToArr(ByVal ip As String) As Byte()
        Dim parts() As String = ip.Trim.Split("."c)
        Dim b(3) As Byte
        For i As Integer = 0 To 3
            ' Nothing is checked here: fewer than four parts throws IndexOutOfRangeException and a
            ' part above 255 throws OverflowException, so validate with IsValideAddr first.
            b(i) = CByte(parts(i))
        Next
        Return b
    End Function
    ''' <summary>
    ''' "HH:mm" 转为当天的秒数，无法转换时为 -1
    ''' </summary>
    Public Function ConvertHHmmToInt(ByVal s As String) As Integer
        Dim parts() As String = Trim(s).Split(":"c)
        Dim h, m As Integer
        If parts.Length <> 2 OrElse Not Integer.TryParse(parts(0), h) OrElse Not Integer.TryParse(parts(1), m) Then Return -1
        ' Hour 24 passes, so "24:30" gives 88200, past one day. "08:30" gives 30600.
        If h < 0 OrElse h > 24 OrElse m < 0 OrElse m > 59 Then Return -1
        Return h * 3600 + m * 60
    End Function
    ''' <summary>
    ''' "HH:mm" 或 "HH:mm:ss" 转为当天的秒数，格式不对时抛出异常
    ''' </summary>
    Public Function ConvertTimeStringToInteger(ByVal s As String) As Integer
        Dim parts() As String = Trim(s).Split(":"c)
        Dim seconds As Integer = 0
        ' Always three passes, multiplying by 60 each time: "1:02" → (1·60+2)·60 = 3720, "1:02:03"
        ' → 3723. Parts after the third are ignored; a non-numeric part makes Integer.Parse throw.
        For i As Integer = 0 To 2
            seconds *= 60
            If i < parts.Length Then seconds += Integer.Parse(parts(i))
        Next
        Return seconds
    End Function
    ''' <summary>
    ''' JSON 日期 "/Date(毫秒[+时区])/" 转为本地时间
    ''' </summary>
    Public Function ConvertJsonDateToDateStr(ByVal s As String) As Date
        ' The first run of digits, with an optional minus, is the millisecond count; a following
        ' +hhmm offset is never read. Text with no digits leaves the group empty and CLng throws.
        Dim m = System.Text.RegularExpressions.Regex.Match(s, "(-?\d+)")
        ' Milliseconds are counted from the Unix epoch in UTC, then converted to the machine's
        ' time zone.
        Return New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddMilliseconds(CLng(m.Groups(1).Value)).ToLocalTime
    End Function
    ''' <summary>
    ''' 二进制字符串（如 "1011"）转为整数，空串为 0
    ''' </summary>
    Public Function ConvertBinaryStrToInt64(ByVal s As String) As Int64
        If String.IsNullOrEmpty(s) Then Return 0
        ' Characters other than 0 and 1 throw FormatException; a 64-digit string starting with 1
        ' yields a negative value (two's complement).
        Return Convert.ToInt64(s, 2)
    End Function
    ''' <summary>
    ''' 把文本中的半角 "," ";" 换成全角，以免破坏逗号分隔的传输串
    ''' </summary>
    Public Sub ReplaceStrWithCaps(ByRef s As String)
        If s Is Nothing Then Return
        ' ByRef, so the caller's variable is replaced; Nothing is left as is.
        s = s.Replace(",", "，").Replace(";", "；")
    End Sub
    ''' <summary>
    ''' "是"/"Y"/"YES"/"TRUE"/"1" 为 True，其余为 False
    ''' </summary>
    Public Function ConvertYesNoToBoolean(ByVal s As String) As Boolean
        ' VB Trim turns Nothing into "", so Nothing gives False; ToUpper lets "yes" or "True"
        ' match.
        Select Case Trim(s).ToUpper
            Case "是", "Y", "YES", "TRUE", "1"
                Return True
        End Select
        Return False
    End Function
#End Region

End Module
