' Builds and parses serial frames made of a command byte, a sequence byte, a two-byte content
' length, the content and a one-byte checksum. ToBytes writes the headless form that
' FromBytesNoHead reads back. FromBytes expects one extra head byte before the frame and one end
' byte after it.
Imports WindowsControlLibrary 
Public Class ClassSerialProtocol
    Public Property pEnd As Byte    ''结束符
    Public Property crc As Byte ''crc校验
    Public Property phead As Byte   ''包头
    Public Property cmd As EnumCmd ''命令
    Public Property sn As Byte     ''序列号
    ''' <summary>
    ''' Narrows content.Length to a Byte, so content must be set before this is read.
    ''' </summary>
    Public ReadOnly Property contentLen As Byte ''长度
        Get
            Return content.Length
        End Get

    End Property
    Public Property content As Byte() ''内容
    Public Function ToBytes() As Byte()
        ' The size is 4 header bytes plus the content plus 1 checksum byte, so 600 content bytes
        ' make a 605-byte frame.
        Dim rst(4 + content.Length + 1 - 1) As Byte
        Dim tmpIndex As Integer = 0
        rst(tmpIndex) = cmd
        tmpIndex = tmpIndex + 1
        rst(tmpIndex) = sn
        tmpIndex = tmpIndex + 1
        Dim byteLen As Byte() = WindowsControlLibrary.ModulePacket.ConvertShortToArray(content.Length)
        Array.Copy(byteLen, 0, rst, tmpIndex, byteLen.Length)
        tmpIndex = tmpIndex + byteLen.Length

        Array.Copy(content, 0, rst, tmpIndex, content.Length)
        tmpIndex = tmpIndex + content.Length
        ' The checksum goes into the last slot; it is computed from index 0 with rst.Length - 1 as
        ' its range argument.
        rst(tmpIndex) = WindowsControlLibrary.ModuleFuctions.GetXorCrcLastIsCrc(rst, 0, rst.Length - 1)
        Return rst
    End Function
    Public Function FromBytes(ByVal b As Byte()) As EnumErrorCode
        If b.Length < 6 Then
            Return EnumErrorCode.长度不够
        End If
        Dim tmpcontentlen As Short
        Try
            Dim tmpIndex As Integer = 0
            phead = b(tmpIndex)
            tmpIndex = tmpIndex + 1
            cmd = b(tmpIndex)
            tmpIndex = tmpIndex + 1
            sn = b(tmpIndex)
            tmpIndex = tmpIndex + 1
            ' A frame with 3 content bytes lays out as head 0, cmd 1, sn 2, length 3–4, content
            ' 5–7, checksum 8 and end 9.
            tmpcontentlen = WindowsControlLibrary.ModulePacket.GetShortFromByteArray(b, tmpIndex)
            tmpIndex = tmpIndex + 2
            Array.Resize(content, tmpcontentlen)
            Array.Copy(b, tmpIndex, content, 0, tmpcontentlen)
            tmpIndex = tmpIndex + tmpcontentlen
            crc = b(tmpIndex)
            ' The checksum starts at index 1 and skips the head byte; a mismatch returns before
            ' the end byte is read.
            Dim crctmp As Byte = WindowsControlLibrary.ModuleFuctions.GetXorCrcLastIsCrc(b, 1, tmpIndex - 1)
            If crctmp <> crc Then
                Return EnumErrorCode.CRC校验错误
            End If
            tmpIndex = tmpIndex + 1
            pEnd = b(tmpIndex)
            Return EnumErrorCode.正确
        Catch ex As Exception
            My.Log.WriteException(ex, TraceEventType.Critical, "FromBytes")
        End Try
        Return EnumErrorCode.异常错误

    End Function
    ''' <summary>
    ''' 无包头
    ''' </summary>
    Public Function FromBytesNoHead(ByVal b As Byte()) As EnumErrorCode
        If b.Length < 5 Then
            Return EnumErrorCode.长度不够
        End If
        Dim tmpcontentlen As Short
        Try
            Dim tmpIndex As Integer = 0
            cmd = b(tmpIndex)
            tmpIndex = tmpIndex + 1
            sn = b(tmpIndex)
            tmpIndex = tmpIndex + 1
            tmpcontentlen = WindowsControlLibrary.ModulePacket.GetShortFromByteArray(b, tmpIndex)
            tmpIndex = tmpIndex + 2
            Array.Resize(content, tmpcontentlen)
            Array.Copy(b, tmpIndex, content, 0, tmpcontentlen)
            ' The layout is the same without head or end byte, so 3 content bytes give cmd 0, sn
            ' 1, length 2–3, content 4–6 and checksum 7.
            tmpIndex = tmpIndex + tmpcontentlen
            crc = b(tmpIndex)
            ' The checksum starts at index 0 here, the same way ToBytes computes it.
            Dim crctmp As Byte = WindowsControlLibrary.ModuleFuctions.GetXorCrcLastIsCrc(b, 0, tmpIndex - 1)
            If crctmp <> crc Then
                Return EnumErrorCode.CRC校验错误
            End If
            Return EnumErrorCode.正确
        Catch ex As Exception
            My.Log.WriteException(ex, TraceEventType.Critical, "FromBytes")
        End Try
        Return EnumErrorCode.异常错误

    End Function
End Class
