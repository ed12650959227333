' Builds and unpacks framed packets for the up-platform link. On the way out,
' BatchMsgHeadCombinUpPlatForm fills a 22-byte header whose length field already counts the head
' flag, the 2-byte CRC and the end flag. GetEscapeBasicPacketUpPlatform then joins header and
' body, appends a CRC16, escapes the four flag values inside and wraps the result in a head flag
' and an end flag. On the way in, GetUnEscapPF reverses the escaping one two-byte pair at a time.
' Both directions run one pass per flag in a fixed order and build a new array on every hit, so
' callers must use the returned array.
Namespace GBPlatform
Public Module ModuleUpPlatform
    ''' <summary>
    ''' Chooses the pair that UnEscap and IsContainsFlagUnEscape handle: the head replace flag
    ''' followed by 1 or 2 restores the head flag or the head replace flag, and the end replace flag
    ''' followed by 1 or 2 does the same for the end flags.
    ''' </summary>
    Public Enum FlagPro
        _5A01 = 0
        _5A02 = 1
        _5E01 = 2
        _5E02 = 3
    End Enum

    ''' <summary>
    ''' The pairs ending in 1 must be undone before the pairs ending in 2. Escaped replace-flag,2,1
    ''' stands for replace-flag,1: the first pass finds no replace-flag,1 pair there, and the second
    ''' pass restores it. In the opposite order that restored pair would then be turned into a head
    ''' flag. Because UnEscap takes b ByRef, the local b ends up holding the shortened array, while
    ''' the caller's variable still refers to the old one.
    ''' </summary>
    Public Function GetUnEscapPF(ByVal b As Byte()) As Array
        UnEscap(b, FlagPro._5A01)
        UnEscap(b, FlagPro._5A02)
        UnEscap(b, FlagPro._5E01)
        UnEscap(b, FlagPro._5E02)
        Return b
    End Function

    ''' <summary>
    ''' 反转移
    ''' </summary>
    ''' <param name="b"></param>
    ''' <param name="f"></param>
    Private Sub UnEscap(ByRef b As Byte(), ByVal f As FlagPro, Optional ByVal startPos As Integer = 0)
        Try
            Dim byteFlag As Byte
            ' byteFlag is the single byte that the two-byte escape pair stands for.
            Select Case f
                Case FlagPro._5A01
                    byteFlag = ClassRecMsgUpPlatForm.Flag.platHeadFlag
                Case FlagPro._5A02
                    byteFlag = ClassRecMsgUpPlatForm.Flag.platHeadReplaceFlag
                Case FlagPro._5E01
                    byteFlag = ClassRecMsgUpPlatForm.Flag.platEndFlag
                Case FlagPro._5E02
                    byteFlag = ClassRecMsgUpPlatForm.Flag.platEndReplaceFlag
            End Select

            ' The search starts at startPos, so a byte restored by an earlier call is not matched
            ' again.
            Dim i As Integer = IsContainsFlagUnEscape(b, f, startPos)
            If i = -1 Then
                Return
            End If
            ' An upper bound of b.Length - 2 gives one byte fewer. The pair at i collapses to
            ' byteFlag, and the tail from i + 2 is copied behind it. For example, 6 bytes with a
            ' pair at 2 become 5 bytes: bytes 0–1 are copied, byteFlag goes at 2, and the old
            ' bytes 4–5 move to 3–4.
            Dim newPacket(b.Length - 2) As Byte
            Array.Copy(b, 0, newPacket, 0, i)
            newPacket(i) = byteFlag
            Array.Copy(b, i + 2, newPacket, i + 1, newPacket.Length - i - 1)
            b = newPacket
            ' Recurses once per pair found and resumes just past the restored byte. It stops when
            ' the search returns -1. After an exception the error is logged and b keeps the last
            ' array assigned.
            UnEscap(b, f, i + 1)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnEscap")
        End Try
    End Sub

    Private Function IsContainsFlagUnEscape(ByVal b As Byte(), ByVal f As FlagPro, ByVal startPos As Integer) As Integer
        Try
            Dim fs(1) As Byte
            Select Case f
                Case FlagPro._5A01
                    fs(0) = ClassRecMsgUpPlatForm.Flag.platHeadReplaceFlag
                    fs(1) = 1
                Case FlagPro._5A02
                    fs(0) = ClassRecMsgUpPlatForm.Flag.platHeadReplaceFlag
                    fs(1) = 2
                Case FlagPro._5E01
                    fs(0) = ClassRecMsgUpPlatForm.Flag.platEndReplaceFlag
                    fs(1) = 1
                Case FlagPro._5E02
                    fs(0) = ClassRecMsgUpPlatForm.Flag.platEndReplaceFlag
                    fs(1) = 2
            End Select

            ' The loop ends at b.Length - 2, so b(index + 1) is always in range. An array shorter
            ' than two bytes, or a startPos past that bound, gives -1.
            For index = startPos To b.Length - 2
                If b(index) = fs(0) And b(index + 1) = fs(1) Then
                    Return index
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsFlagPro")
        End Try
        Return -1
    End Function

    ''' <param name="msgId"></param>
    ''' <param name="msgSerialNo"></param>
    ''' <param name="connectID"></param>
    ''' <param name="isEncrypt"></param>
    ''' <param name="encryptKey"></param>
    ''' <param name="subMsgTotal"></param>
    ''' <param name="subMsgSerialNo"></param>
    ''' <param name="msgBodyLen"></param>
    ''' <returns>报头</returns>
    Public Function BatchMsgHeadCombinUpPlatForm(ByVal msgId As ClassGBMsgDefineUpPlatForm.DataType, ByVal msgSerialNo As UInteger, ByVal connectID As UInteger, ByVal isEncrypt As IsEncrypt, ByVal encryptKey As UInteger, ByVal subMsgTotal As UShort, ByVal subMsgSerialNo As UShort, ByVal msgBodyLen As Integer) As Array
        ' Fields are copied back to back in the order below, with index advancing by each piece's
        ' length. Bytes not reached stay zero, and after an exception the partly filled buffer is
        ' still returned.
        Dim bytePacket(21) As Byte
        Try
            Dim index As Integer = 0
            Dim byteTmp() As Byte
            '头标识 + 包头 + 消息体长度 + 校验码 + 尾标识
            Dim totalLen As UInteger = 1 + (bytePacket.Length + msgBodyLen + 2) + 1
            byteTmp = ModulePacket.ConvertInt32ToArray(totalLen)
            Array.Copy(byteTmp, 0, bytePacket, index, byteTmp.Length)
            index += byteTmp.Length

            byteTmp = ModulePacket.ConvertInt32ToArray(msgSerialNo)
            Array.Copy(byteTmp, 0, bytePacket, index, byteTmp.Length)
            index += byteTmp.Length

            byteTmp = ModulePacket.ConvertShortToArray(msgId)
            Array.Copy(byteTmp, 0, bytePacket, index, byteTmp.Length)
            index += byteTmp.Length

            byteTmp = ModulePacket.ConvertInt32ToArray(connectID)
            Array.Copy(byteTmp, 0, bytePacket, index, byteTmp.Length)
            index += byteTmp.Length

            ' The version field always comes from this fixed string, whatever the arguments, and
            ' MsgContentPlatform.GetVersionFlag turns it into bytes.
            Dim currentversion As String = "V1.2.15" '初始固件下装成功的版本号
            Dim msgCont = New MsgContentPlatform
            byteTmp = msgCont.GetVersionFlag(currentversion)
            Array.Copy(byteTmp, 0, bytePacket, index, byteTmp.Length)
            index += byteTmp.Length

            ' isEncrypt occupies a single byte.
            bytePacket(index) = isEncrypt
            index += 1

            byteTmp = ModulePacket.ConvertInt32ToArray(encryptKey)
            Array.Copy(byteTmp, 0, bytePacket, index, byteTmp.Length)
            index += byteTmp.Length

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchMsgHeadCombin")
        End Try
        Return bytePacket
    End Function
    ''' <summary>
    ''' 获取转义包
    ''' </summary>
    ''' <param name="packetHeader">标识头</param>
    ''' <param name="packetBody">消息体</param>
    ''' <returns></returns>
    Public Function GetEscapeBasicPacketUpPlatform(ByVal packetHeader As Byte(), ByVal packetBody As Byte()) As Array
        Try
            Dim newData(packetHeader.Length + packetBody.Length - 1) As Byte
            Array.Copy(packetHeader, 0, newData, 0, packetHeader.Length)
            Array.Copy(packetBody, 0, newData, packetHeader.Length, packetBody.Length)

            ' The CRC16 is computed over the unescaped header and body. Its two bytes are appended
            ' and then escaped along with them, so a CRC byte that equals a flag value is escaped
            ' too.
            Dim byteVerify As Byte() = ModuleCRC16.CRC16(newData)
            ReDim Preserve newData(newData.Length + 2 - 1)
            newData(newData.Length - 2) = byteVerify(0)
            newData(newData.Length - 1) = byteVerify(1)

            ' Escaping runs before the frame flags are added, so the outer head and end flags are
            ' the only unescaped flags in the result.
            newData = GetEscap(newData)

            ' The two extra slots hold the head flag at 0 and the end flag in the last position,
            ' with the escaped data between them from index 1.
            Dim newPacket(newData.Length + 2 - 1) As Byte
            Dim i As Integer = 0

            newPacket(i) = ClassRecMsgUpPlatForm.Flag.platHeadFlag
            i += 1
            Array.Copy(newData, 0, newPacket, i, newData.Length)
            i += newData.Length
            newPacket(i) = ClassRecMsgUpPlatForm.Flag.platEndFlag

            Return newPacket
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEscapeBasicPacket")
        End Try
        ' Nothing is returned after any exception, for example when packetHeader or packetBody is
        ' null.
        Return Nothing
    End Function

    ''' <summary>
    ''' 转义 0x5b -> 0x5a 0x01 ; 0x5a -> 0x5a 0x02 ; 0x5d -> 0x5e 0x01 ; 0x5e -> 0x5e 0x02
    ''' </summary>
    ''' <param name="b"></param>
    Private Function GetEscap(ByVal b As Byte()) As Array
        '先转义 0x5a -> 0x5a 0x02，再转义 0x5b -> 0x5a 0x01 每找到一个标识位转移位后缓冲区变大 起始索引相应增大 否则会重复查找一个位置 破坏了数据
        Escap(b, 0, ClassRecMsgUpPlatForm.Flag.platHeadReplaceFlag)
        ' Reversing these two calls would corrupt the output. A head flag would first become
        ' replace-flag,1, and the next pass would then turn that replace flag into replace-flag,2,
        ' leaving three bytes where two belong.
        Escap(b, 0, ClassRecMsgUpPlatForm.Flag.platHeadFlag)
        '0x5e -> 0x5e 0x02，0x5d -> 0x5e 0x01
        Escap(b, 0, ClassRecMsgUpPlatForm.Flag.platEndReplaceFlag)
        Escap(b, 0, ClassRecMsgUpPlatForm.Flag.platEndFlag)

        ' Escap replaced b through ByRef, so this returns the enlarged array rather than the one
        ' passed in.
        Return b
    End Function
    Private Sub Escap(ByRef b As Byte(), ByVal startPos As Integer, ByVal f As ClassRecMsgUpPlatForm.Flag)
        Try
            Dim escapeCode As Byte
            Dim escapeFlag As Byte
            Select Case f
                Case ClassRecMsgUpPlatForm.Flag.platHeadFlag
                    escapeCode = 1
                    escapeFlag = ClassRecMsgUpPlatForm.Flag.platHeadReplaceFlag
                Case ClassRecMsgUpPlatForm.Flag.platHeadReplaceFlag
                    escapeCode = 2
                    escapeFlag = ClassRecMsgUpPlatForm.Flag.platHeadReplaceFlag
                Case ClassRecMsgUpPlatForm.Flag.platEndFlag
                    escapeCode = 1
                    escapeFlag = ClassRecMsgUpPlatForm.Flag.platEndReplaceFlag
                Case ClassRecMsgUpPlatForm.Flag.platEndReplaceFlag
                    escapeCode = 2
                    escapeFlag = ClassRecMsgUpPlatForm.Flag.platEndReplaceFlag
            End Select
            ' escapeFlag and escapeCode form the pair that replaces f. The search resumes at
            ' startPos.
            Dim i As Integer = IsContainsFlag(b, f, startPos)
            If i = -1 Then
                Return
            End If
            ' One byte longer: the flag byte at i becomes the pair escapeFlag, escapeCode.
            Dim newPacket(b.Length) As Byte
            Array.Copy(b, 0, newPacket, 0, i)
            newPacket(i) = escapeFlag
            newPacket(i + 1) = escapeCode
            ' The count newPacket.Length - i - 2 equals b.Length - i - 1, which is every byte
            ' after i. For example, 5 bytes with the flag at 1 become 6 bytes.
            Array.Copy(b, i + 1, newPacket, i + 2, newPacket.Length - i - 2)
            b = newPacket
            ' The search resumes at i + 2, past the inserted pair. When f is a replace flag,
            ' escapeFlag equals f, so resuming at i would find it again and recurse without end.
            Escap(b, i + 2, f)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Escap")
        End Try
    End Sub
    Private Function IsContainsFlag(ByVal b As Byte(), ByVal f As ClassRecMsgUpPlatForm.Flag, ByVal startPos As Integer) As Integer
        Try
            ' This is a linear scan. A startPos beyond the last index gives -1.
            For index = startPos To b.Length - 1
                If b(index) = f Then
                    Return index
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsFlag")
        End Try
        Return -1
    End Function
End Module
End Namespace
