''' <summary>
''' Converts between payload bytes and framed packets. GetEscap escapes a payload and wraps it in
''' 0x5B ... 0x5D. BatchRecData and BatchRecDataPara go the other way: they cut each complete
''' 0x5B...0x5D frame out of a received buffer, undo the escapes through GetUnEscapPF and raise
''' RecEntireData once per frame. Inside a frame 0x5B is written as 5A 01, 0x5A as 5A 02, 0x5D as 5E
''' 01 and 0x5E as 5E 02, so bare flag bytes mark frame bounds only. No state is held between calls,
''' so a frame split across two buffers is not joined.
''' </summary>
Public Class ClassPacketManager
#Region "可高亮显示的协议标志"
    ''' <summary>
    ''' Each member names one two-byte escape pair, a lead byte 5A or 5E followed by 01 or 02.
    ''' UnEscap and IsContainsFlagUnEscape map it to that pair and to the single byte it stands for.
    ''' </summary>
    Public Enum FlagPro
        _5A01
        _5A02
        _5E01
        _5E02
    End Enum
#End Region

    ''' <summary>
    ''' 协议中的标志
    ''' </summary>
    ''' <remarks></remarks>
    Enum PlatFormFlag
        platHeadFlag = &H5B 'Escape Seq
        platEndFlag = &H5D
        platHeadReplaceFlag = &H5A '转换用
        platEndReplaceFlag = &H5E
    End Enum
    Public Event RecEntireData(ByVal sender As Object, ByVal recBytes As Byte(), ByVal itcp As TITCP)
    ''' <summary>
    ''' Same framing as BatchRecData, but the event's sender is the caller-supplied other instead of
    ''' the frame bytes.
    ''' </summary>
    Public Sub BatchRecDataPara(ByVal recBytes As Byte(), ByVal itcp As TITCP, ByVal other As Object)
        Try
            Dim startPos As Integer = IsContainsFlag(recBytes, PlatFormFlag.platHeadFlag, 0)
            If startPos = -1 Then Exit Sub
            Dim endPos As Integer = IsContainsFlag(recBytes, PlatFormFlag.platEndFlag, startPos)
            If endPos = -1 Then Exit Sub
            If endPos > startPos Then
                startPos += 1
                Dim unsBy(endPos - startPos - 1) As Byte
                Array.Copy(recBytes, startPos, unsBy, 0, unsBy.Length)
                Dim en As Byte() = CType(GetUnEscapPF(unsBy), Byte())
                RaiseEvent RecEntireData(other, en, itcp)
                '需要取出最后一个结尾标志，故加1
                endPos += 1
                If endPos < recBytes.Length Then
                    unsBy = New Byte((recBytes.Length - endPos) - 1) {}
                    Array.Copy(recBytes, endPos, unsBy, 0, unsBy.Length)
                    BatchRecDataPara(unsBy, itcp, other)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecData")
        End Try
    End Sub
    Public Sub BatchRecData(ByVal recBytes As Byte(), ByVal itcp As TITCP)
        Try
            ' Bytes before the first 0x5B are dropped. For example, with
            ' {00,5B,11,22,5D,5B,33,5D}, startPos is 1 and endPos is 4, so {11,22} is raised. The
            ' tail {5B,33,5D} then recurses and raises {33}.
            Dim startPos As Integer = IsContainsFlag(recBytes, PlatFormFlag.platHeadFlag, 0)
            If startPos = -1 Then Exit Sub
            Dim endPos As Integer = IsContainsFlag(recBytes, PlatFormFlag.platEndFlag, startPos)
            ' A 0x5B with no later 0x5D is discarded, since nothing is kept for the next call.
            If endPos = -1 Then Exit Sub
            ' The end search starts on the 0x5B itself, which never equals 0x5D, so this holds
            ' whenever an end was found. An empty frame {5B,5D} yields a zero-length payload.
            If endPos > startPos Then
                startPos += 1
                Dim unsBy(endPos - startPos - 1) As Byte
                Array.Copy(recBytes, startPos, unsBy, 0, unsBy.Length)
                Dim en As Byte() = CType(GetUnEscapPF(unsBy), Byte())
                RaiseEvent RecEntireData(en, en, itcp)
                '需要取出最后一个结尾标志，故加1
                endPos += 1
                ' One call handles one frame; the rest after the 0x5D is copied and processed
                ' recursively, one level per frame.
                If endPos < recBytes.Length Then
                    unsBy = New Byte((recBytes.Length - endPos) - 1) {}
                    Array.Copy(recBytes, endPos, unsBy, 0, unsBy.Length)
                    BatchRecData(unsBy, itcp)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecData")
        End Try
    End Sub
    ''' <summary>
    ''' 包尾取出逃逸
    ''' </summary>
    ''' <param name="b"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetUnEscapPF(ByVal b() As Byte) As Array
        ' The 5A 01 pass must run before 5A 02. Otherwise {5A,02,01} would first become {5A,01}
        ' and then wrongly {5B}; the same holds for 5E. Returning b gives the shortened array that
        ' UnEscap assigned through ByRef, not the caller's array.
        UnEscap(b, FlagPro._5A01, 0)
        UnEscap(b, FlagPro._5A02, 0)
        UnEscap(b, FlagPro._5E01, 0)
        UnEscap(b, FlagPro._5E02, 0)
        Return b
    End Function
    ''' <summary>
    ''' 取消逃逸
    ''' </summary>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub UnEscap(ByRef b() As Byte, ByVal f As FlagPro, ByVal startPos As Integer)
        Try
            Dim escapFlag As Byte
            Select Case f
                Case FlagPro._5A01
                    escapFlag = PlatFormFlag.platHeadFlag
                Case FlagPro._5A02
                    escapFlag = PlatFormFlag.platHeadReplaceFlag
                Case FlagPro._5E01
                    escapFlag = PlatFormFlag.platEndFlag
                Case FlagPro._5E02
                    escapFlag = PlatFormFlag.platEndReplaceFlag
            End Select
            ' Each replacement shrinks the array by one byte. For example, b {01,5A,01,02} with
            ' _5A01 finds pos 1 and becomes {01,5B,02}. The search resumes at pos + 1, so the
            ' restored byte is not scanned again.
            Dim pos As Integer = IsContainsFlagUnEscape(b, f, startPos)
            If pos = -1 Then Exit Sub
            Dim unsBy(b.Length - 2) As Byte
            Array.Copy(b, 0, unsBy, 0, pos)
            unsBy(pos) = escapFlag
            Array.Copy(b, pos + 2, unsBy, pos + 1, unsBy.Length - pos - 1)
            b = unsBy
            UnEscap(b, f, pos + 1)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnEscap")
        End Try
    End Sub
    ''' <summary>
    ''' 判断是否含有可逃逸标志
    ''' </summary>
    ''' <param name="b">byte数组</param>
    ''' <param name="f">逃逸规则</param>
    ''' <param name="startPos">开始位置</param>
    ''' <returns>第一次出现的位置</returns>
    ''' <remarks></remarks>
    Private Function IsContainsFlagUnEscape(ByVal b As Byte(), ByVal f As FlagPro, ByVal startPos As Integer) As Integer
        Try
            Dim escapSeq() As Byte = New Byte(1) {}
            Select Case f
                Case FlagPro._5A01
                    escapSeq(0) = PlatFormFlag.platHeadReplaceFlag
                    escapSeq(1) = &H1
                Case FlagPro._5A02
                    escapSeq(0) = PlatFormFlag.platHeadReplaceFlag
                    escapSeq(1) = &H2
                Case FlagPro._5E01
                    escapSeq(0) = PlatFormFlag.platEndReplaceFlag
                    escapSeq(1) = &H1
                Case FlagPro._5E02
                    escapSeq(0) = PlatFormFlag.platEndReplaceFlag
                    escapSeq(1) = &H2
            End Select
            ' Stops at the next-to-last index so b(i + 1) stays in range; an array shorter than
            ' two bytes yields -1.
            For i As Integer = startPos To b.Length - 2
                If b(i) = escapSeq(0) And b(i + 1) = escapSeq(1) Then
                    Return i
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsFlagPro")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 添加包头包尾
    ''' </summary>
    ''' <param name="b"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEscap(ByVal b() As Byte) As Array
        ' 0x5A is escaped before 0x5B because escaping 0x5B inserts new 0x5A bytes that must not
        ' be escaped again; likewise 0x5E goes before 0x5D. For example, {01,5B,02} becomes
        ' {01,5A,01,02} and then {5B,01,5A,01,02,5D}.
        Escap(b, 0, PlatFormFlag.platHeadReplaceFlag)
        Escap(b, 0, PlatFormFlag.platHeadFlag)
        Escap(b, 0, PlatFormFlag.platEndReplaceFlag)
        Escap(b, 0, PlatFormFlag.platEndFlag)
        Dim outBy(b.Length + 1) As Byte
        outBy(0) = PlatFormFlag.platHeadFlag
        Array.Copy(b, 0, outBy, 1, b.Length)
        outBy(outBy.Length - 1) = PlatFormFlag.platEndFlag
        Return outBy
    End Function

    ''' <summary>
    ''' 转义
    ''' </summary>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub Escap(ByRef b() As Byte, ByVal startPos As Integer, ByVal f As PlatFormFlag)
        Try
            Dim escap As Byte
            Dim repChar As Byte
            Select Case f
                Case PlatFormFlag.platHeadFlag
                    escap = &H1
                    repChar = PlatFormFlag.platHeadReplaceFlag
                Case PlatFormFlag.platHeadReplaceFlag
                    escap = &H2
                    repChar = PlatFormFlag.platHeadReplaceFlag
                Case PlatFormFlag.platEndFlag
                    escap = &H1
                    repChar = PlatFormFlag.platEndReplaceFlag
                Case PlatFormFlag.platEndReplaceFlag
                    escap = &H2
                    repChar = PlatFormFlag.platEndReplaceFlag
            End Select
            Dim pos As Integer = IsContainsFlag(b, f, startPos)
            If pos = -1 Then Exit Sub
            ' One byte longer than b: the flag at pos becomes repChar followed by escap, and the
            ' remaining b.Length - pos - 1 bytes shift right by one.
            Dim unsBy(b.Length) As Byte
            Array.Copy(b, 0, unsBy, 0, pos)
            unsBy(pos) = repChar
            unsBy(pos + 1) = escap
            Array.Copy(b, pos + 1, unsBy, pos + 2, unsBy.Length - pos - 2)
            b = unsBy
            ' Resuming at pos + 2 skips the inserted pair, so a 0x5A just written while escaping
            ' 0x5A is not found again.
            Me.Escap(b, pos + 2, f)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Escap")
        End Try
    End Sub
    ''' <summary>
    ''' 判断是否含有包头包尾
    ''' </summary>
    ''' <param name="b">byte数组</param>
    ''' <param name="f">包头包尾标识</param>
    ''' <returns>第一次出现的位置</returns>
    ''' <remarks></remarks>
    Private Function IsContainsFlag(ByVal b() As Byte, ByVal f As PlatFormFlag, ByVal startPos As Integer) As Integer
        Try
            For i As Integer = startPos To b.Length - 1
                If b(i) = f Then
                    Return i
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsFlag")
        End Try
        Return -1
    End Function
End Class
