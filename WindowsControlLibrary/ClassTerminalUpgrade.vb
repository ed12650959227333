''' <summary>
''' Runs a terminal upgrade protocol over TCP. Received bytes go to a ClassBatchEntirePacket framer
''' built with the two-byte header and the ender, and each complete frame it raises back through
''' RecEntirePacket is XOR-checked, decoded and answered on the same connection. Upgrade entries
''' live in fileUpgradeList: InitUpgradeList loads them from the XML file named in the constructor,
''' and InitFile writes to that file. A version query compares the terminal's dotted version with
''' each entry and replies with the first newer one. GetSendPacket builds replies in the same frame
''' layout as requests, and ClassUpgradeFile turns one entry into the reply payload.
''' </summary>
Public Class ClassTermialUpgrade
    Dim header As Byte() = {87, 83}
    ''' <summary>
    ''' Trailing marker of every frame; GetSendPacket appends it after the checksum, and the XOR
    ''' span stops before it.
    ''' </summary>
    Dim ender As Byte() = {13, 10}

    Private _fileName As String

    ''' <summary>
    ''' This field initialiser runs before the constructor body, which then replaces the helper with
    ''' one built from the real file name.
    ''' </summary>
    Dim locXmlUit As New ClassXmlUtil(_fileName, "conf")

    Private fileUpgradeList As New List(Of ClassUpgradeFile)
    Public Sub New(ByVal fileName As String)
        ' Created outside the Try, so the framer exists even if building the XML helper throws.
        entirePacket = New ClassBatchEntirePacket(header, ender)
        Try
            _fileName = fileName
            locXmlUit = New ClassXmlUtil(_fileName, "conf")

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTermialUpgrade_new")

        End Try
    End Sub

    ''' <summary>
    ''' Appends one fixed sample entry to whatever fileUpgradeList holds now and writes the whole
    ''' list to the XML file.
    ''' </summary>
    Public Sub InitFile()
        Dim clf As New ClassUpgradeFile
        With clf
            .FileHttp = "http://127.0.0.1/a.cla"
            .FileMd5 = "adsf"
            .FileSize = 12
            .fileVer = "1.1.1.1"
        End With
        fileUpgradeList.Add(clf)
        locXmlUit.SerializeToXml(fileUpgradeList)
    End Sub


    Public Function InitUpgradeList() As Boolean
        Try
            fileUpgradeList.Clear()
            ' Passing the list's own type makes the helper return a List(Of ClassUpgradeFile). If
            ' it throws, the result is False and the list stays cleared, so version queries then
            ' find no entry.
            fileUpgradeList = DirectCast(locXmlUit.DeserializeFromXml(fileUpgradeList.GetType), List(Of ClassUpgradeFile))

            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitUpgradeList")
        End Try
        Return False
    End Function


    Public Function GetUpgradeFileList() As String
        Dim str As New Text.StringBuilder
        For Each clf As ClassUpgradeFile In fileUpgradeList
            ' One CRLF-terminated line per entry; an empty list yields an empty string.
            str.Append(String.Format("FileHttp:{0}, fileVer:{1}, FileSize:{2}, FileMd5:{3}" + vbCrLf, clf.FileHttp, clf.fileVer, clf.FileSize, clf.FileMd5))
        Next
        Return str.ToString
    End Function


    Private WithEvents entirePacket As ClassBatchEntirePacket
    ''' <summary>
    ''' Raised when a frame's checksum byte does not match; the raw frame is passed as both the
    ''' sender and the byte argument, and no reply is sent.
    ''' </summary>
    Public Event recCrcError(ByVal o As Object, ByVal recBytes() As Byte, ByVal tid As String)

    ''' <summary>
    ''' Hands raw bytes and the connection to the framer; complete frames return through
    ''' entirePacket_RecEntirePacket, which casts its sender to TITCP to reply.
    ''' </summary>
    Public Sub BatchEntirePacket(ByVal recBytes() As Byte, ByVal itcp As TITCP)

        Try

            entirePacket.BatchEntirePacket(recBytes, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchEntirePacket")

        End Try
    End Sub

    ''' <summary>
    ''' The underlying byte values are the command byte at offset 2 of every frame, both received
    ''' and sent.
    ''' </summary>
    Private Enum EnumUpgradeCommand As Byte
        升级起始指令 = 112
        查询升级版本 = 113

        开始升级指令 = 114
        升级过程状态 = 115

        升级结束 = 116

    End Enum
    Private Function GetSendPacket(ByVal cmd As EnumUpgradeCommand, _
                                   ByVal serialNo As Integer, _
                                   ByVal tid As String, _
                                   ByVal data As Byte()) As Byte()
        Dim totalLen As Integer
        Try
            Dim index As Integer

            ' The layout is header 2, command 1, serial 4, terminal id 16, length 2, data,
            ' checksum 1, ender 2. For example, empty data gives 2+1+4+16+2+0+1+2 = 28 bytes.
            totalLen = (header.Length + 1 + 4 + 16 + 2 + data.Length + 1 + ender.Length)
            Dim receBytes(totalLen - 1) As Byte
            index = 0
            Array.Copy(header, 0, receBytes, index, header.Length) : index += header.Length

            receBytes(index) = CByte(cmd) : index += 1

            Dim dArr() As Byte = ConvertInt32ToArray(serialNo)
            Array.Copy(dArr, 0, receBytes, index, dArr.Length) : index += dArr.Length

            ' The id occupies a fixed 16-byte field, and index moves by 16 whatever length the
            ' conversion returns.
            dArr = ConvertStringToArrayPrefix(tid, 16)
            Array.Copy(dArr, 0, receBytes, index, dArr.Length) : index += 16

            ' The length field is two bytes, so data longer than 65535 makes CUShort throw and the
            ' function returns Nothing.
            dArr = ConvertShortToArray(CUShort(data.Length))
            Array.Copy(dArr, 0, receBytes, index, dArr.Length) : index += dArr.Length


            Array.Copy(data, 0, receBytes, index, data.Length) : index += data.Length


            ' Placeholder for the checksum, which can only be computed once the rest of the frame
            ' is written.
            receBytes(index) = 0 : index += 1

            Array.Copy(ender, 0, receBytes, index, ender.Length)




            ' The XOR covers every byte after the header up to the checksum, that is Length minus
            ' 5. For a 28-byte frame that is bytes 2 through 24.
            Array.Resize(dArr, receBytes.Length - 2 - 2 - 1)
            Array.Copy(receBytes, 2, dArr, 0, dArr.Length)
            ' Length minus 3 is the checksum slot just before the two ender bytes, index 25 in the
            ' 28-byte example.
            receBytes(receBytes.Length - 1 - 2) = GetXorCrcBasic(dArr)

            Return receBytes

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendPacket")

        End Try
        Return Nothing
    End Function
    '将版本号值进行比较，判断是否需要升级
    Private Enum EnumUpgradeCompareResult As Byte
        大于
        等于
        小于
        无法比较
    End Enum
    ''' <summary>
    ''' Each dotted string becomes four bytes through ConvertVerToBytes before the byte comparison.
    ''' </summary>
    Private Function CompareVer(ByVal v1 As String, ByVal v2 As String) As EnumUpgradeCompareResult
        Dim locV1() As Byte = ConvertVerToBytes(v1)
        Dim locV2() As Byte = ConvertVerToBytes(v2)
        Return CompareVer(locV1, locV2)
    End Function
    Private Function CompareVer(ByVal v1() As Byte, ByVal v2() As Byte) As EnumUpgradeCompareResult
        Try
            If (v1(0) = v2(0) And v1(1) = v2(1) And ((v1(2) > v2(2)) Or (v1(2) = v2(2) And v1(3) > v2(3)))) Then
                Return EnumUpgradeCompareResult.大于
            End If

            If (v1(0) = v2(0) And v1(1) = v2(1) And v1(2) = v2(2) And v1(3) = v2(3)) Then
                Return EnumUpgradeCompareResult.等于
            End If

            If (v1(0) = v2(0) And v1(1) = v2(1) And ((v1(2) < v2(2)) Or (v1(2) = v2(2) And v1(3) < v2(3)))) Then
                Return EnumUpgradeCompareResult.小于
            End If

            If Not (v1(0) = v2(0)) Or Not (v1(1) = v2(1)) Then
                Return EnumUpgradeCompareResult.无法比较
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CompareVer")
        End Try
        ' Also reached when a conversion returned Nothing, because indexing the array throws and
        ' the Catch falls through to here.
        Return EnumUpgradeCompareResult.无法比较
    End Function

    ''' <summary>
    ''' Returns the first entry, in list order, whose version is higher than currentVer with the
    ''' same first two parts. ucr holds the last comparison made, or stays as passed in when the
    ''' list is empty; Nothing means no such entry.
    ''' </summary>
    Private Function GetUpgradeConfigVer(ByVal currentVer As String, ByRef ucr As EnumUpgradeCompareResult) As ClassUpgradeFile
        Try
            For Each cuf As ClassUpgradeFile In fileUpgradeList
                ucr = CompareVer(currentVer, cuf.fileVer)
                If ucr = EnumUpgradeCompareResult.小于 Then
                    Return cuf
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUpgradeConfigVer")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' tcp完整的数据包响应处理
    ''' </summary>
    Private Sub entirePacket_RecEntirePacket(ByVal sender As Object, ByVal entirePakcet As System.Array) Handles entirePacket.RecEntirePacket
        Try
            Dim tcp As TITCP = DirectCast(sender, TITCP)
            Dim tmp() As Byte = entirePakcet
            Dim crc As Byte
            Dim crcCalc As Byte
            Dim setBytes() As Byte
            Dim len As UShort
            Dim index As Integer

            Dim tid As String
            Dim serialNum As Integer


            '-----------------------数据按传统命令解码

            ReDim setBytes(tmp.Length - 2 - 3 - 1)
            ' The XOR is computed over the same span GetSendPacket uses, tmp.Length minus 5 bytes
            ' starting after the header.
            Array.Copy(tmp, 2, setBytes, 0, setBytes.Length)
            crcCalc = GetXorCrcBasic(setBytes)
            ' Fields are read at the same offsets GetSendPacket writes: command at 2, serial at 3,
            ' id at 7, length at 23, data at 25.
            index = 2
            Dim CMD As EnumUpgradeCommand = CType(tmp(index), EnumUpgradeCommand) : index += 1
            serialNum = (GetInt32FromByteArray(tmp, index)) : index += 4
            tid = (GetStringFromByteArray(tmp, 16, index)) : index += 16
            len = GetShortFromByteArray(tmp, index) : index += 2
            ' setBytes is reused to hold the payload; a length of zero gives an empty array.
            ReDim setBytes(len - 1)
            Array.Copy(tmp, index, setBytes, 0, setBytes.Length) : index += setBytes.Length
            ' The checksum byte sits directly after the payload.
            crc = tmp(index) : index += 1

            If crc <> crcCalc Then
                RaiseEvent recCrcError(tmp, tmp, tid)
                Return
            End If

            Dim RData() As Byte
            ' RData starts empty, so every acknowledgement except the version reply carries no
            ' data.
            ReDim RData(0)
            Array.Resize(RData, 0)

            index = 0

            Select Case CMD

                ' The payload's four bytes are the terminal's current version. A reply is sent
                ' only when a newer entry exists; otherwise the result is only logged.
                Case EnumUpgradeCommand.查询升级版本
                    Dim locV As String = GetVerFromBytes(setBytes)
                    Dim ucr As EnumUpgradeCompareResult = EnumUpgradeCompareResult.无法比较
                    Dim uConfig As ClassUpgradeFile = GetUpgradeConfigVer(locV, ucr)
                    If uConfig IsNot Nothing Then
                        RData = uConfig.ToBytes
                        ' Replies echo the received command and always use serial number 0.
                        tcp.Send(GetSendPacket(CMD, 0, tid, RData))
                    End If

                    My.Application.Log.WriteEntry(String.Format("终端号:{0}---{1},当前版本:{2}---版本比较结果:{3},{4}", tid, [Enum].GetName(GetType(EnumUpgradeCommand), CMD), locV, [Enum].GetName(GetType(EnumUpgradeCompareResult), ucr), Now))

                Case EnumUpgradeCommand.开始升级指令
                    Dim locV As String = GetVerFromBytes(setBytes)

                    tcp.Send(GetSendPacket(CMD, 0, tid, RData))
                    My.Application.Log.WriteEntry(String.Format("终端号:{0}---{1},ver:{3}---{2}", tid, [Enum].GetName(GetType(EnumUpgradeCommand), CMD), Now, locV))

                Case EnumUpgradeCommand.升级过程状态
                    ' The payload holds two Int32 values, the total file size and the amount
                    ' downloaded so far, and both are only logged.
                    Dim totalFileLen As Integer = GetInt32FromByteArray(setBytes, index) : index += 4
                    Dim tmpStatus As Integer = GetInt32FromByteArray(setBytes, index)

                    tcp.Send(GetSendPacket(CMD, 0, tid, RData))
                    My.Application.Log.WriteEntry(String.Format("终端号:{0}---{1},---{2},当前下载文件总大小:{3},当前已下载的大小:{4}", tid, [Enum].GetName(GetType(EnumUpgradeCommand), CMD), Now, totalFileLen, tmpStatus))

                Case EnumUpgradeCommand.升级结束
                    Dim currentStatus As Integer = GetInt32FromByteArray(setBytes, index) : index += 4
                    Dim tmpStatus As Integer = GetInt32FromByteArray(setBytes, index)

                    tcp.Send(GetSendPacket(CMD, 0, tid, RData))
                    My.Application.Log.WriteEntry(String.Format("终端号:{0}---{1},---{2},当前下载文件总大小:{3},当前已下载的大小:{4}", tid, [Enum].GetName(GetType(EnumUpgradeCommand), CMD), Now, currentStatus, tmpStatus))

                Case EnumUpgradeCommand.升级起始指令
                    tcp.Send(GetSendPacket(CMD, 0, tid, RData))
                    My.Application.Log.WriteEntry(String.Format("终端号:{0}---{1},---{2}", tid, [Enum].GetName(GetType(EnumUpgradeCommand), CMD), Now))
                Case Else
                    ' Unknown commands get no reply; the whole frame is logged as hex.
                    My.Application.Log.WriteEntry(String.Format("收到未知命令,命令号为：{0},终端号为：{1},完整包为：{2}", CMD, tid, BitConverter.ToString(tmp)))
            End Select


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "entirePacket_RecEntirePacket")

        End Try
    End Sub

    ''' <summary>
    ''' Takes the four version bytes that start at index.
    ''' </summary>
    Private Function GetVerFromBytes(ByVal b() As Byte, ByVal index As Integer) As String
        Dim locB(3) As Byte
        Array.Copy(b, index, locB, 0, locB.Length)
        Return GetVerFromBytes(locB)
    End Function
    Private Function GetVerFromBytes(ByVal bVer() As Byte) As String
        Dim str As New Text.StringBuilder
        Try
            For Each b As Byte In bVer
                str.Append(CStr(b) + ".")
            Next
            Dim locStr As String = str.ToString
            locStr = Mid(locStr, 1, locStr.Length - 1)
            Return locStr
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVerFromBytes")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills up to four parts and leaves missing parts as zero, so "1.2" gives {1,2,0,0}. More than
    ''' four parts, or a part that is not a number from 0 to 255, throws and returns Nothing.
    ''' </summary>
    Private Function ConvertVerToBytes(ByVal ver As String) As Byte()
        Try
            Dim segs() As String = ver.Split("."c)
            Dim locV(3) As Byte
            Dim index As Integer
            While index < segs.Length
                locV(index) = CByte(segs(index))
                index += 1

            End While
            Return locV
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertVerToBytes")

        End Try
        Return Nothing
    End Function
    Private Sub entirePacket_RecEntirePacketLog(ByVal sender As Object, ByVal entirePakcet As System.Array, ByVal isWriteLog As Boolean) Handles entirePacket.RecEntirePacketLog
    End Sub

End Class

''' <summary>
''' Holds one upgrade entry: its download address, MD5 text, size and four-part version.
''' </summary>
Public Class ClassUpgradeFile
    Private fileHttpValue As String
    Private fileMd5Value As String
    Private fileSizeValue As Integer
    Private fileVerValue As String

    ''' <summary>
    ''' Payload layout is version 4 bytes, size 4, MD5 text bytes, then address bytes. The buffer is
    ''' 40 plus the address length, so it fills exactly when the MD5 text converts to 32 bytes;
    ''' shorter text leaves zero bytes at the end, and longer text throws and returns Nothing.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim bFileHttp() As Byte = ConvertStringToArray(FileHttp)
            Dim b(39 + bFileHttp.Length) As Byte
            Dim index As Integer

            '升级版本号
            bFileHttp = ConvertVerToBytes()
            ' A fileVer that cannot be converted produces no payload at all.
            If bFileHttp Is Nothing Then
                Return Nothing
            End If
            Array.Copy(bFileHttp, 0, b, index, bFileHttp.Length) : index += bFileHttp.Length

            '文件大小
            bFileHttp = ConvertInt32ToArray(FileSize)
            Array.Copy(bFileHttp, 0, b, index, bFileHttp.Length) : index += bFileHttp.Length

            '文件MD5
            bFileHttp = ConvertStringToArray(FileMd5)
            Array.Copy(bFileHttp, 0, b, index, bFileHttp.Length) : index += bFileHttp.Length

            '文件地址
            bFileHttp = ConvertStringToArray(FileHttp)
            Array.Copy(bFileHttp, 0, b, index, bFileHttp.Length)

            Return b
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToBytes")

        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Parses fileVer under the same rules as the converter in ClassTermialUpgrade.
    ''' </summary>
    Private Function ConvertVerToBytes() As Byte()
        Try
            Dim segs() As String = fileVer.Split("."c)
            Dim locV(3) As Byte
            Dim index As Integer

            While index < segs.Length
                locV(index) = CByte(segs(index))
                index += 1

            End While

            Return locV
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertVerToBytes")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Starts every property at an empty string or zero, so the getters never return Nothing unless
    ''' a caller assigns it.
    ''' </summary>
    Public Sub New()
        FileHttp = ""
        FileMd5 = ""
        FileSize = 0
        fileVer = ""

    End Sub
    '文件存放的HTTP对外地址
    Public Property FileHttp As String
        Get
            Return fileHttpValue
        End Get
        Set(ByVal value As String)
            fileHttpValue = value
        End Set
    End Property
    '文件的MD5值
    Public Property FileMd5 As String
        Get
            Return fileMd5Value
        End Get
        Set(ByVal value As String)
            fileMd5Value = value
        End Set
    End Property
    '文件大小
    Public Property FileSize As Integer
        Get
            Return fileSizeValue
        End Get
        Set(ByVal value As Integer)
            fileSizeValue = value
        End Set
    End Property

    '版本号,a.b.c.d 整形，取值范围为0-255
    Public Property fileVer As String
        Get
            Return fileVerValue
        End Get
        Set(ByVal value As String)
            fileVerValue = value
        End Set
    End Property

End Class
