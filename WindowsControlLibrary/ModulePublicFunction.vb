Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports ClosedXML.Excel

''' <summary>
''' 公用函数：按月分表、内存文件、日期切分、类型转换、车辆查找、Excel 导出
''' </summary>
Public Module ModulePublicFunction

#Region "按月分表"
    ''' <summary>
    ''' 按月分表的表名前缀
    ''' </summary>
    Public Enum EnumTableName
        planetdata
        alert
        photos
        workState
        dailyReport
        TaxiRunningInfo
        voice
        MelmeMexLogin
        MelmeMexState
    End Enum

    ''' <summary>
    ''' 表名为枚举名加两位月份，如 3 月的 planetdata 为 planetdata03
    ''' </summary>
    Public Function GetTableName(ByVal d As Date, ByVal tableName As EnumTableName) As String
        ' Enum.GetName gives the member's declared spelling, so workState for a June date becomes
        ' workState06. A value that is not a member gives Nothing, which leaves only the two month
        ' digits.
        Return [Enum].GetName(GetType(EnumTableName), tableName) & d.Month.ToString("d2")
    End Function

    ''' <summary>
    ''' d as ISO 8601 text for a SQL literal, which SQL Server reads the same under any culture
    ''' or language setting, with its milliseconds. A date that was never set (Nothing) gives its
    ''' time alone, as CStr does, which SQL Server stores as 1900-01-01.
    ''' </summary>
    Public Function ToSqlDateText(ByVal d As Date) As String
        If d.Date = Nothing Then Return d.ToString("HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
        Return d.ToString("yyyy-MM-dd'T'HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' 把 st 到 et 按自然月切成段，每段的 EndDate 是下一段的 StartDate，最后一段止于 et
    ''' </summary>
    Public Sub GetMonthStr(ByVal st As Date, ByVal et As Date, ByVal list As List(Of DateInMonth))
        ' Each boundary is the first of the month after the segment start, so the first and last
        ' segments can be partial months. For example, the 15th at 10:00 to the 3rd two months
        ' later gives the 15th to the next 1st, that 1st to the following 1st, then that 1st to
        ' the 3rd.
        SplitDate(st, et, list, Function(d) New Date(d.Year, d.Month, 1).AddMonths(1))
    End Sub
    ''' <summary>
    ''' 按整点切段
    ''' </summary>
    Public Sub SplitDateByHour(ByVal st As Date, ByVal et As Date, ByVal list As List(Of DateInMonth))
        ' Boundaries fall on whole hours. For example, 10:20 to 12:05 gives 10:20–11:00,
        ' 11:00–12:00 and 12:00–12:05.
        SplitDate(st, et, list, Function(d) New Date(d.Year, d.Month, d.Day, d.Hour, 0, 0).AddHours(1))
    End Sub
    ''' <summary>
    ''' 按自然日切段
    ''' </summary>
    Public Sub SplitDateByDay(ByVal st As Date, ByVal et As Date, ByVal list As List(Of DateInMonth))
        SplitDate(st, et, list, Function(d) d.Date.AddDays(1))
    End Sub
    ''' <summary>
    ''' Segments are appended without clearing list. When st is equal to or after et, nothing is
    ''' added. Each of the three callers returns a boundary strictly after s, so the loop always
    ''' advances and ends at et.
    ''' </summary>
    Private Sub SplitDate(ByVal st As Date, ByVal et As Date, ByVal list As List(Of DateInMonth), ByVal nextBoundary As Func(Of Date, Date))
        Dim s As Date = st
        While s < et
            Dim e As Date = nextBoundary(s)
            If e > et Then e = et
            list.Add(New DateInMonth With {.StartDate = s, .EndDate = e})
            s = e
        End While
    End Sub

    ''' <summary>
    ''' "a,b,c" 转为 SQL 的 in 列表 'a','b','c'（单引号已转义，空项略去）；没有项时为空串
    ''' </summary>
    Public Function GetSQLStatementsSplitWithComma(ByVal listStr As String) As String
        If String.IsNullOrEmpty(listStr) Then Return String.Empty
        Dim items As New List(Of String)
        For Each s As String In listStr.Split(","c)
            s = Trim(s)
            ' For example, " a, ,b'c" gives 'a','b''c'. Input made only of commas and spaces
            ' leaves items empty, so the result is an empty string.
            If s.Length > 0 Then items.Add("'" & s.Replace("'", "''") & "'")
        Next
        Return String.Join(",", items)
    End Function
#End Region

#Region "内存文件"
    ''' <summary>
    ''' 把表二进制序列化到文件（序列化时锁住表，其他线程暂不能改），成功返回 True；失败记日志，src 写入日志
    ''' </summary>
    Public Function SaveMemFileFromHashtable(ByVal fn As String, ByVal ht As Hashtable, ByVal src As String, ByVal mode As FileMode) As Boolean
        Return SaveMemFile(fn, ht, src, mode)
    End Function
    ''' <summary>
    ''' 同上，用于 Queue 或 Queue(Of KeyValuePair(Of String, String))
    ''' </summary>
    Public Function SaveMemFileFromQueue(ByVal fn As String, ByVal q As ICollection, ByVal src As String, ByVal mode As FileMode) As Boolean
        Return SaveMemFile(fn, q, src, mode)
    End Function
    ''' <summary>
    ''' Both public savers end here. The Hashtable copy is taken inside the lock, and a Queue is
    ''' serialized as passed. Holding its SyncRoot therefore keeps out any writer that locks the
    ''' same object while serialization runs.
    ''' </summary>
    Private Function SaveMemFile(ByVal fn As String, ByVal o As ICollection, ByVal src As String, ByVal mode As FileMode) As Boolean
        Try
            Using fs As New FileStream(fn, mode)
                SyncLock o.SyncRoot
                    ' 同步表（Hashtable.Synchronized）的包装本身不能序列化，写入的是表项的拷贝
                    Dim data As Object = o
                    If TypeOf o Is Hashtable Then data = New Hashtable(CType(o, Hashtable))
                    Dim bf As New BinaryFormatter
                    bf.Serialize(fs, data)
                End SyncLock
            End Using
            Return True
        Catch ex As Exception
            ' Any failure is only logged with src and reported through the False result. This
            ' includes failing to open the file and a member that cannot be serialized.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveMemFile:" & src)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' 读回 SaveMemFileFromHashtable 写的表，返回同步表；文件不在或读失败返回 Nothing
    ''' </summary>
    Public Function ReadMemFile2Hashtable(ByVal fn As String) As Hashtable
        ' ReadMemFile returns Object, and the conversion to Hashtable happens here, outside its
        ' Try. A file holding another type therefore raises an exception to the caller instead of
        ' returning Nothing.
        Dim ht As Hashtable = ReadMemFile(fn)
        If ht Is Nothing Then Return Nothing
        Return Hashtable.Synchronized(ht)
    End Function
    Public Function ReadMemFile2Queue(ByVal fn As String) As Queue
        Return ReadMemFile(fn)
    End Function
    Public Function ReadMemFile2QueueKeyValueString(ByVal fn As String) As Queue(Of KeyValuePair(Of String, String))
        Return ReadMemFile(fn)
    End Function
    ''' <summary>
    ''' A missing file returns Nothing without logging. A read or deserialize failure is logged with
    ''' the file name and also returns Nothing, so callers cannot tell the two cases apart.
    ''' </summary>
    Private Function ReadMemFile(ByVal fn As String) As Object
        Try
            If Not File.Exists(fn) Then Return Nothing
            Using fs As New FileStream(fn, FileMode.Open, FileAccess.Read)
                Dim bf As New BinaryFormatter
                Return bf.Deserialize(fs)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadMemFile:" & fn)
        End Try
        Return Nothing
    End Function
#End Region

#Region "终端消息"
    Public Enum SearchAddrType
        Local
        Google
    End Enum

    ''' <summary>
    ''' 终端应答的提示信息：文字在 MyRemoteHostIP，命令在 MyRecInterval，extInfo 在 MySendInfoSeq
    ''' </summary>
    Public Function SendMemoInfo(ByVal memo As String, ByVal tid As String, ByVal cmd As EnumCommCmd, ByVal extInfo As String) As ClassSendMsg
        Dim sm As New ClassSendMsg
        With sm
            .MyTerminalID = tid
            .MyRemoteHostIP = memo
            .MyRecInterval = cmd
            .MySendInfoSeq = extInfo
            .MyRecDate = Now
            .MyProtocolNo = AckInfo.RecAckCmd
        End With
        Return sm
    End Function

    ''' <summary>
    ''' 手机查车位置的请求：电话在 MySendInfoSeq，查地址的方式在 MyRemoteHostIP
    ''' </summary>
    Public Sub SetPhoneAddr(ByVal tid As String, ByVal phone As String, ByVal sm As ClassSendMsg, ByVal searchType As SearchAddrType)
        With sm
            .MyTerminalID = tid
            .MySendInfoSeq = phone
            .MyRemoteHostIP = searchType.ToString
            .MyRecDate = Now
            .MyProtocolNo = AckInfo.AckGetPosForMobile
        End With
    End Sub

    ''' <summary>
    ''' 报警入库的文字：报警名称，附带的说明与名称不同时接在冒号后
    ''' </summary>
    Public Function GetAlertStr(ByVal alertBit As ULong, ByVal memo As String) As String
        ' CInt throws OverflowException above Integer.MaxValue. A value that fits but has no
        ' EnumAlertBit member falls back to its decimal text.
        Dim name As String = [Enum].GetName(GetType(EnumAlertBit), CInt(alertBit))
        If name Is Nothing Then name = CStr(alertBit)
        ' For alert name N, a memo of Nothing, "" or N gives "N", and a memo of "x" gives "N:x".
        If String.IsNullOrEmpty(memo) OrElse memo = name Then Return name
        Return name & ":" & memo
    End Function

    ''' <summary>
    ''' 终端时间与服务器时间相差一天以上时，认为终端时间有误，取服务器时间
    ''' </summary>
    Public Function GetDate(ByVal d As Date) As Date
        ' The comparison with local Now works in both directions. A terminal time 25 hours behind
        ' or ahead is replaced, while one 23 hours off is kept.
        If Math.Abs((d - Now).TotalDays) > 1 Then Return Now
        Return d
    End Function
#End Region

#Region "转换"
    ''' <summary>
    ''' Any nonzero byte maps to True, not only 1, while ConvertBooleanToByte writes 1 for True.
    ''' </summary>
    Public Function ConvertByteToBoolean(ByVal b As Byte) As Boolean
        Return b <> 0
    End Function
    Public Function ConvertBooleanToByte(ByVal b As Boolean) As Byte
        Return If(b, CByte(1), CByte(0))
    End Function
    ''' <summary>
    ''' 不足两位的前面补 0
    ''' </summary>
    Public Function ConvertToTwo(ByVal s As String) As String
        Return s.PadLeft(2, "0"c)
    End Function
    Public Function ConvertListToStringSplitByStar(ByVal l As List(Of String)) As String
        If l Is Nothing Then Return String.Empty
        Return String.Join("*", l)
    End Function
    ''' <summary>
    ''' This reverses ConvertListToStringSplitByStar for plain items. An empty list becomes "" and
    ''' comes back empty, but a list of one empty string also comes back empty, and an item
    ''' containing * splits apart.
    ''' </summary>
    Public Function GetListFromStringSplitByStar(ByVal s As String) As List(Of String)
        Dim l As New List(Of String)
        If String.IsNullOrEmpty(s) Then Return l
        l.AddRange(s.Split("*"c))
        Return l
    End Function
    ''' <summary>
    ''' 4 字节转为 "a.b.c.d"
    ''' </summary>
    Public Function GetIpStrFromArr(ByVal b() As Byte, Optional ByVal startIndex As Integer = 0) As String
        ' This reads b(startIndex) through b(startIndex + 3), so four bytes must exist from
        ' startIndex. Each byte prints as a decimal from 0 to 255.
        Return String.Format("{0}.{1}.{2}.{3}", b(startIndex), b(startIndex + 1), b(startIndex + 2), b(startIndex + 3))
    End Function
    ''' <summary>
    ''' 域名解析出的第一个 IPv4 地址
    ''' </summary>
    Public Function GetHostIPaddr(ByVal host As String) As String
        ' Addresses are checked in the order Dns.GetHostAddresses returns them. A name it cannot
        ' resolve throws from that call, and when only IPv6 comes back the host text itself is
        ' returned.
        For Each ip As System.Net.IPAddress In System.Net.Dns.GetHostAddresses(host)
            If ip.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then Return ip.ToString
        Next
        Return host
    End Function
    ''' <summary>
    ''' 去掉末尾的 0 字节
    ''' </summary>
    Public Function RemoveEndEmptyBytes(ByVal b() As Byte) As Byte()
        Dim len As Integer = b.Length
        While len > 0 AndAlso b(len - 1) = 0
            len -= 1
        End While
        ' An empty array, or one of all zero bytes, gives len 0 and an empty result. Zero bytes
        ' inside the data are kept.
        Dim r(len - 1) As Byte
        Array.Copy(b, r, len)
        Return r
    End Function
    ''' <summary>
    ''' 定长 ASCII，超长截断，不足补 0 字节
    ''' </summary>
    Public Function FormatData(ByVal s As String, ByVal length As Integer) As Byte()
        Dim r(length - 1) As Byte
        ' Left cuts by characters before encoding, and ASCII turns each non-ASCII character into
        ' one ? byte. For example, "AB" with length 4 gives bytes 41 42 00 00, and a Nothing
        ' string gives all zeros.
        Dim b() As Byte = System.Text.Encoding.ASCII.GetBytes(Left(s, length))
        Array.Copy(b, r, b.Length)
        Return r
    End Function
    ''' <summary>
    ''' 度转为 NMEA 的度分格式 dddmm.mmmm
    ''' </summary>
    Public Function ConvertLngLatToString(ByVal d As Single) As String
        Dim deg As Integer = Math.Truncate(d)
        Dim min As Double = (CDbl(d) - deg) * 60
        ' For example, 113.5 gives 113 and 30 minutes, which is "11330.0000". Minutes are padded
        ' to two integer digits, so 22.1 gives "2206.0000".
        Return deg.ToString & min.ToString("00.0000")
    End Function
    ''' <summary>
    ''' 地址中含有区名时，只留区名之后的部分
    ''' </summary>
    Public Function GetCompactAddr(ByVal addr As String, ByVal regionName As String) As String
        If String.IsNullOrEmpty(addr) OrElse String.IsNullOrEmpty(regionName) Then Return addr
        Dim i As Integer = addr.IndexOf(regionName)
        ' Only the first occurrence counts. If the region name is absent or ends the string, addr
        ' is returned whole, so the result is never empty. For example, "A市B区C路" with "B区" gives
        ' "C路".
        If i < 0 OrElse i + regionName.Length >= addr.Length Then Return addr
        Return addr.Substring(i + regionName.Length)
    End Function
    ''' <summary>
    ''' 角度转为八个方向
    ''' </summary>
    Public Function GetFangXiang(ByVal angle As Integer) As String
        Dim names() As String = {"正北", "东北", "正东", "东南", "正南", "西南", "正西", "西北"}
        Dim a As Integer = ((angle Mod 360) + 360) Mod 360
        ' Each sector is 45 degrees centred on its direction. Adding 22 and dividing by 45 puts
        ' 0–22 in 正北 and 23–67 in 东北. An angle of 338 gives 8, which Mod 8 wraps to 正北, and -10
        ' normalizes to 350, also 正北.
        Return names(((a + 22) \ 45) Mod 8)
    End Function
    ''' <summary>
    ''' 温度字节：最高位为符号（1 为负），低 7 位为数值
    ''' </summary>
    Public Function GetTempNum(ByVal b As Byte) As Integer
        ' The byte is sign and magnitude, not two's complement. &H85 gives -5, &H05 gives 5, and
        ' &H80 gives 0.
        Dim value As Integer = b And &H7F
        Return If((b And &H80) = 0, value, -value)
    End Function
    ''' <summary>
    ''' 把 src 的属性值拷到 dst 中同名、可写且类型相容的属性
    ''' </summary>
    Public Sub CopyClassValue(ByVal src As Object, ByVal dst As Object)
        For Each sp As Reflection.PropertyInfo In src.GetType.GetProperties
            If Not sp.CanRead OrElse sp.GetIndexParameters.Length > 0 Then Continue For
            Dim dp As Reflection.PropertyInfo = dst.GetType.GetProperty(sp.Name)
            If dp Is Nothing OrElse Not dp.CanWrite OrElse dp.GetIndexParameters.Length > 0 Then Continue For
            ' The types must be assignable, not merely convertible. An Integer source is not
            ' copied to a Long target, while a derived type is copied to a base-type property.
            If Not dp.PropertyType.IsAssignableFrom(sp.PropertyType) Then Continue For
            dp.SetValue(dst, sp.GetValue(src, Nothing), Nothing)
        Next
    End Sub
#End Region

#Region "车辆与轨迹"
    Public Function GetVehicleInfoByTId(ByVal tid As String, ByVal vehicleList As List(Of ClassVehicleInfo)) As ClassVehicleInfo
        If vehicleList Is Nothing Then Return Nothing
        For Each vi As ClassVehicleInfo In vehicleList
            ' The first vehicle whose TId matches after trimming both sides is returned, so
            ' surrounding spaces are ignored. A Nothing list or no match gives Nothing.
            If Trim(vi.TId) = Trim(tid) Then Return vi
        Next
        Return Nothing
    End Function
    Public Function GetTidByVsn(ByVal vsn As Integer, ByVal vehicleList As List(Of ClassVehicleInfo)) As String
        If vehicleList Is Nothing Then Return Nothing
        For Each vi As ClassVehicleInfo In vehicleList
            If vi.Vsn = vsn Then Return vi.TId
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' 轨迹点依次相连的总里程（公里）
    ''' </summary>
    Public Function GetDistanceFromSmList(ByVal smList As List(Of ClassSendMsg)) As Decimal
        Dim dis As Double = 0
        ' Segments are summed in list order, so the list must already follow the route. Fewer than
        ' two points give 0, and a Nothing list throws.
        For i As Integer = 1 To smList.Count - 1
            dis += Mapx.ModuleMapx.GetDistance(smList(i - 1).MyRecLongtitude, smList(i - 1).MyRecLatitude, smList(i).MyRecLongtitude, smList(i).MyRecLatitude)
        Next
        Return CDec(dis)
    End Function

    ''' <summary>
    ''' 去掉方向与前一个保留点相同的中间点（首尾点总保留）
    ''' </summary>
    Public Function FilterByAngle(ByVal smList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        ' Because p is the last kept point, a run of equal angles keeps only its first point. For
        ' example, angles 10,10,10,20,20 keep indexes 0, 3 and 4.
        Return FilterPoints(smList, Function(p, c, n) c.MyRecAngel = p.MyRecAngel)
    End Function
    ''' <summary>
    ''' 去掉与前后两点经度都相同的中间点
    ''' </summary>
    Public Function FilterByLng(ByVal smList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        ' p is the last kept point, not c's neighbour. For example, longitudes 5,5,5,6 drop index
        ' 1, but keep index 2 because its next point differs.
        Return FilterPoints(smList, Function(p, c, n) c.MyRecLongtitude = p.MyRecLongtitude AndAlso c.MyRecLongtitude = n.MyRecLongtitude)
    End Function
    ''' <summary>
    ''' 去掉与前后两点纬度都相同的中间点
    ''' </summary>
    Public Function FilterByLat(ByVal smList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        Return FilterPoints(smList, Function(p, c, n) c.MyRecLatitude = p.MyRecLatitude AndAlso c.MyRecLatitude = n.MyRecLatitude)
    End Function
    ''' <summary>
    ''' 去掉与前后两点共线（斜率相同）的中间点
    ''' </summary>
    Public Function FilterByK(ByVal smList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        Return FilterPoints(smList, Function(p, c, n) Mapx.ModuleMapx.GetK(New Mapx.MMapPoint(p.MyRecLongtitude, p.MyRecLatitude), New Mapx.MMapPoint(c.MyRecLongtitude, c.MyRecLatitude)) =
                                                      Mapx.ModuleMapx.GetK(New Mapx.MMapPoint(c.MyRecLongtitude, c.MyRecLatitude), New Mapx.MMapPoint(n.MyRecLongtitude, n.MyRecLatitude)))
    End Function
    ''' <summary>
    ''' 首尾点保留；中间点 c 在 (上一个保留点 p, c, 下一点 n) 满足 isRedundant 时去掉
    ''' </summary>
    Private Function FilterPoints(ByVal smList As List(Of ClassSendMsg), ByVal isRedundant As Func(Of ClassSendMsg, ClassSendMsg, ClassSendMsg, Boolean)) As List(Of ClassSendMsg)
        ' Fewer than three points returns the same list instance. Otherwise a new list is built
        ' that holds the same ClassSendMsg objects.
        If smList Is Nothing OrElse smList.Count < 3 Then Return smList
        Dim result As New List(Of ClassSendMsg)
        result.Add(smList(0))
        For i As Integer = 1 To smList.Count - 2
            If Not isRedundant(result(result.Count - 1), smList(i), smList(i + 1)) Then result.Add(smList(i))
        Next
        result.Add(smList(smList.Count - 1))
        Return result
    End Function
#End Region

#Region "Excel"
    ''' <summary>
    ''' 合并 (r1,c1)-(r2,c2) 并写入居中文字
    ''' </summary>
    Public Sub ExcelMergeESheet(ByVal sheet As IXLWorksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal value As String, ByVal fontSize As Double, ByVal bold As Boolean)
        Dim rng As IXLRange = sheet.Range(r1, c1, r2, c2)
        rng.Merge()
        ' Only the top-left cell receives the text, while the style covers the whole merged range.
        ' Rows and columns are 1-based in ClosedXML.
        rng.FirstCell.Value = value
        With rng.Style
            .Font.FontSize = fontSize
            .Font.Bold = bold
            .Alignment.Horizontal = XLAlignmentHorizontalValues.Center
            .Alignment.Vertical = XLAlignmentVerticalValues.Center
            .Alignment.WrapText = True
        End With
    End Sub
    ''' <summary>
    ''' 设置一行的行高与字体
    ''' </summary>
    Public Sub ExcelSetRowFontESheet(ByVal sheet As IXLWorksheet, ByVal row As Integer, ByVal height As Double, ByVal bold As Boolean, ByVal fontSize As Double, ByVal fontName As String)
        With sheet.Row(row)
            .Height = height
            .Style.Font.Bold = bold
            .Style.Font.FontSize = fontSize
            .Style.Font.FontName = fontName
        End With
    End Sub
    ''' <summary>
    ''' 设置 (r1,c1)-(r2,c2) 的底色
    ''' </summary>
    Public Sub ExcelSetCellBackGroundESheet(ByVal sheet As IXLWorksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal color As XLColor)
        sheet.Range(r1, c1, r2, c2).Style.Fill.BackgroundColor = color
    End Sub
#End Region

End Module
