' Splits received bytes into frames bounded by 0x7E, undoes the 0x7D escaping inside each frame,
' and passes each frame to subscribers through RecEntireData. BatchRecDataPara and BatchRecData
' find the two delimiters with IsContainsFlag and copy out the bytes between them. They unescape
' that copy with UnEscap, which uses IsContainsFlagUnEscape, then raise the event and recurse on
' whatever follows the closing delimiter. No state is kept between calls, so a frame split across
' two buffers is not joined.
Namespace GBPlatform
Public Class ClassGBTerminalPacketManager
#Region ""
    ''' <summary>
    ''' 平台标识位
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum EnumPlatFormFlag As Byte
        ''' <summary>
        ''' 0x7e
        ''' </summary>
        ''' <remarks></remarks>
        platHeadFlag = &H7E
        ''' <summary>
        ''' 0x7d
        ''' </summary>
        ''' <remarks></remarks>
        platHeadReplaceFlag = &H7D

    End Enum
    Private Enum EnumFlagPro As Byte
        ''' <summary>
        ''' 0x7d01
        ''' </summary>
        ''' <remarks></remarks>
        _7d01 = 0
        ''' <summary>
        ''' 0x7D02
        ''' </summary>
        ''' <remarks></remarks>
        _7D02 = 1

    End Enum
    ''' <summary>
    ''' recBytes is the unescaped frame without its delimiters. oriData is the buffer given to the
    ''' call that found the frame, which in a recursive call is only the remainder of the first
    ''' buffer.
    ''' </summary>
    Public Event RecEntireData(sender As Object, ByVal recBytes() As Byte, itcp As TITCP, trackManager As ClassTrackTidManager, oriData As Byte())
    ''' <summary>
    ''' Bytes before the first 0x7E are dropped, and a buffer holding only one 0x7E is discarded
    ''' whole. Example: 7E 01 02 7E 7E 03 7E gives start 0 and end 3, so a frame of 01 02 is raised,
    ''' and the call then recurses on 7E 03 7E.
    ''' </summary>
    Public Sub BatchRecDataPara(ByVal recBytes() As Byte, ByVal itcp As TITCP, ByVal other As Object, trackManager As ClassTrackTidManager)
        Try
            Dim start As Integer = IsContainsFlag(recBytes, EnumPlatFormFlag.platHeadFlag, 0)
            If start = -1 Then
                Return
            End If
            Dim [end] = IsContainsFlag(recBytes, EnumPlatFormFlag.platHeadFlag, start + 1)
            If [end] = -1 Then
                Return
            End If
            If [end] > start Then
                start += 1
                Dim recByte(([end] - start) - 1) As Byte
                Array.Copy(recBytes, start, recByte, 0, recByte.Length)
                UnEscap(recByte, 0)
                RaiseEvent RecEntireData(other, recByte, itcp, trackManager, recBytes)
                ' Stepping past the closing delimiter means the next frame needs its own opening
                ' 0x7E, so one flag is never shared as both close and open.
                [end] += 1
                If [end] < recBytes.Length Then
                    ' A new array is always allocated, so the frame already handed to
                    ' subscribers is not overwritten.
                    recByte = New Byte((recBytes.Length - [end]) - 1) {}
                    Array.Copy(recBytes, [end], recByte, 0, recByte.Length)
                    BatchRecDataPara(recByte, itcp, other, trackManager)

                End If
            End If
        Catch ex As Exception
            ' The exception is logged and swallowed, so frames after the failing point in this
            ' buffer are not delivered.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecData")
        End Try
    End Sub
    ''' <summary>
    ''' Works the same way as BatchRecDataPara, except that subscribers receive the unescaped frame
    ''' itself as the sender.
    ''' </summary>
    Public Sub BatchRecData(ByVal recBytes() As Byte, ByVal itcp As TITCP, trackManager As ClassTrackTidManager)
        Try
            Dim start As Integer = IsContainsFlag(recBytes, EnumPlatFormFlag.platHeadFlag, 0)
            If start = -1 Then
                Return
            End If
            Dim [end] = IsContainsFlag(recBytes, EnumPlatFormFlag.platHeadFlag, start + 1)
            If [end] = -1 Then
                Return
            End If
            If [end] > start Then
                start += 1
                Dim recByte(([end] - start) - 1) As Byte
                Array.Copy(recBytes, start, recByte, 0, recByte.Length)
                UnEscap(recByte, 0)
                RaiseEvent RecEntireData(recByte, recByte, itcp, trackManager, recBytes)
                [end] += 1
                If [end] < recBytes.Length Then
                    recByte = New Byte((recBytes.Length - [end]) - 1) {}
                    Array.Copy(recBytes, [end], recByte, 0, recByte.Length)
                    BatchRecData(recByte, itcp, trackManager)

                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecData")
        End Try
    End Sub
    ''' <summary>
    ''' Collapses escape pairs one at a time. Each pass finds the first pair at or after startPos,
    ''' builds an array one byte shorter, writes it into the ByRef b, and recurses. Example: 10 7D
    ''' 02 20 becomes 10 7E 20, and 7D 01 becomes 7D.
    ''' </summary>
    Public Sub UnEscap(ByRef b As Byte(), ByVal startPos As Integer)
        Try
            Dim flagByte As Byte = 0
            Dim eflagPro As Integer = 0
            Dim pos = IsContainsFlagUnEscape(b, eflagPro, startPos)
            If eflagPro = 2 Then
                flagByte = EnumPlatFormFlag.platHeadFlag
            Else
                flagByte = EnumPlatFormFlag.platHeadReplaceFlag
            End If
            If pos = -1 Then Return
            Dim bnew As Byte() = New Byte(b.Length - 2) {}
            Array.Copy(b, 0, bnew, 0, pos)
            bnew(pos) = flagByte
            ' Copies the bytes after the two-byte pair. bnew.Length - pos - 1 equals b.Length -
            ' pos - 2.
            Array.Copy(b, pos + 2, bnew, pos + 1, ((bnew.Length - pos) - 1))
            b = bnew
            ' Resuming at pos + 1 stops a restored 0x7D from being read again as the start of a
            ' new pair.
            UnEscap(b, pos + 1)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnEscap")
        End Try
    End Sub
    Private Function IsContainsFlagUnEscape(ByVal b As Byte(), ByRef flag As Integer, ByVal startPos As Integer) As Integer
        Try
            Dim pos As Integer = startPos
            ' The loop stops one byte short of the end so b(pos + 1) stays in range, and a lone
            ' 0x7D in the last byte is left as it is.
            While pos < b.Length - 1
                If b(pos) = EnumPlatFormFlag.platHeadReplaceFlag And b(pos + 1) = &H1 Then
                    flag = 1
                    Return pos
                End If
                If b(pos) = EnumPlatFormFlag.platHeadReplaceFlag And b(pos + 1) = &H2 Then
                    flag = 2
                    Return pos
                End If
                pos += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsFlagPro")
        End Try
        ' When nothing matches, flag keeps the value the caller passed in.
        Return -1
    End Function
    Private Function IsContainsFlag(ByVal b As Byte(), ByVal f As EnumPlatFormFlag, ByVal startPos As Integer) As Integer
        Try

            Dim pos As Integer = startPos
            ' A startPos at or past the end returns -1 without reading any byte.
            While pos < b.Length
                If b(pos) = CType(f, Byte) Then
                    Return pos
                End If
                pos += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsFlag")

        End Try
        Return -1
    End Function
#End Region
End Class
End Namespace
