' Builds and parses a frame with a one-byte length field, opened by 55 AA and closed by 55 CC.
' ToBytes first assembles a content block (two-byte serial number, one-byte command, body), then
' wraps it with the marker, length, checksum and end marker. FromBytes reads the byte after the
' length as the manual flag and everything up to the checksum as the body, then takes the serial
' number and command back out of that body's first three bytes. Device type is never written by
' ToBytes, and parsing always sets it to EnumExternalDeviceType.计价器.
Namespace GBPlatform

''' <summary>
''' The class GB e vice packet.
''' </summary>
Public Class ClassExternalDevicePacketGALTEVEX

    ''' <summary>
    ''' Opening marker; IsRightHead hard-codes the same pair.
    ''' </summary>
    Private externalDeviceHeader() As Byte = {&H55, &HAA}
    ''' <summary>
    ''' Closing marker written by ToBytes and checked by IsRightEnd; because it differs from the
    ''' opening marker, two back-to-back frames meet as 55 CC followed by 55 AA.
    ''' </summary>
    Private externalDeviceEnd() As Byte = {&H55, &HCC}
    ''' <summary>
    ''' 外设类型
    ''' </summary>
    ''' <remarks></remarks>
    Private deviceTypeValue As EnumExternalDeviceType
    ''' <summary>
    ''' 数据单元
    ''' </summary>
    ''' <remarks></remarks>
    Private dataValue() As Byte = {}
    ''' <summary>
    ''' 手动获取信息标志
    ''' </summary>
    ''' <remarks></remarks>
    Private manualFlagValue As Byte
    ''' <summary>
    ''' 命令字
    ''' </summary>
    ''' <remarks></remarks>
    Private cmdValue As EnumGBExternalDeviceCmdGALTEVEX
    ''' <summary>
    ''' 流水号
    ''' </summary>
    ''' <remarks></remarks>
    Private serialNoValue As Integer

    ''' <summary>
    ''' Body length plus one, while the length byte ToBytes writes is body length plus four.
    ''' </summary>
    ReadOnly Property packetLen As UShort
        Get
            Return data.Length + 1
        End Get
    End Property

    ''' <summary>
    ''' 外设类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property deviceType As EnumExternalDeviceType
        Get
            Return deviceTypeValue
        End Get
        Set(ByVal value As EnumExternalDeviceType)
            deviceTypeValue = value
        End Set
    End Property

    ''' <summary>
    ''' 数据单元
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property data() As Byte()
        Get
            Return dataValue
        End Get
        Set(ByVal value() As Byte)
            dataValue = value
        End Set
    End Property

    ''' <summary>
    ''' 手动获取信息标志
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property manualFlag() As Byte
        Get
            Return manualFlagValue
        End Get
        Set(ByVal value As Byte)
            manualFlagValue = value
        End Set
    End Property

    ''' <summary>
    ''' 命令字
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property cmd() As EnumGBExternalDeviceCmdGALTEVEX
        Get
            Return cmdValue
        End Get
        Set(ByVal value As EnumGBExternalDeviceCmdGALTEVEX)
            cmdValue = value
        End Set
    End Property

    ''' <summary>
    ''' 流水号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property serialNo() As Integer
        Get
            Return serialNoValue
        End Get
        Set(ByVal value As Integer)
            serialNoValue = value
        End Set
    End Property

    ''' <summary>
    ''' Any exception, such as a serial number outside 0 to 65535 failing CUShort, is logged and
    ''' turns into an empty array, so callers should check for a zero-length result.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim retBytes() As Byte = {}
            ' Content size is body length plus 3, two serial-number bytes and one command byte;
            ' with an empty body the upper bound is 2 and the array still holds those 3 bytes.
            Dim sendContentBytes(data.Length - 1 + 3) As Byte
            Dim currentIndex As Integer = 0
            '-----------发送内容部分开始-------------
            retBytes = ModulePacket.ConvertShortToArray(CUShort(serialNo))
            Array.Copy(retBytes, 0, sendContentBytes, currentIndex, retBytes.Length)
            ' The advance is fixed at 2, matching the two bytes reserved for the serial number in
            ' the allocation above.
            currentIndex = currentIndex + 2
            'sendLen
            sendContentBytes(currentIndex) = cmd
            currentIndex = currentIndex + 1
            '发送信息体
            Array.Copy(data, 0, sendContentBytes, currentIndex, data.Length)
            '-----------发送内容部分结束-------------

            '-----------发送数据帧压缩开始------------
            Dim sendFrameBytes(3 + sendContentBytes.Length + 1 + 2 - 1) As Byte
            currentIndex = 0
            '发送帧头
            Array.Copy(externalDeviceHeader, 0, sendFrameBytes, currentIndex, externalDeviceHeader.Length)
            currentIndex = currentIndex + externalDeviceHeader.Length
            '发送数据长度
            sendFrameBytes(currentIndex) = sendContentBytes.Length + 1
            currentIndex = currentIndex + 1
            '发送信息体
            Array.Copy(sendContentBytes, 0, sendFrameBytes, currentIndex, sendContentBytes.Length)
            currentIndex = currentIndex + sendContentBytes.Length

            'crc
            Array.Resize(retBytes, sendFrameBytes.Length - 3 - 2)
            Array.Copy(sendFrameBytes, 2, retBytes, 0, retBytes.Length)
            sendFrameBytes(currentIndex) = Modulefuctions.GetXorCrcBasic(retBytes)
            currentIndex = currentIndex + 1
            Array.Copy(externalDeviceEnd, 0, sendFrameBytes, currentIndex, externalDeviceEnd.Length)
            currentIndex = currentIndex + externalDeviceEnd.Length

            ToBytes = sendFrameBytes

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToBytes" & ex.StackTrace)
            Return New Byte() {}
        End Try

    End Function

    ''' <summary>
    ''' Received layout: marker, length, manual flag, body, checksum, end marker. As in the other
    ''' packet class, fields may already be assigned when a later check returns False.
    ''' </summary>
    Public Function FromBytes(ByVal recBytes() As Byte) As Boolean
        Dim isRightFrame As Boolean
        Dim crcActual As Byte
        Dim crcExpected As Byte
        Dim dataLen As Byte
        If recBytes.Length < 7 Then
            Return False
        Else
            Dim currentIndex As Integer = 0
            isRightFrame = IsRightHead(recBytes, 0)
            If isRightFrame = False Then
                Return False
            End If

            currentIndex = currentIndex + 2
            dataLen = recBytes(currentIndex)
            ' A length of at least 2 covers the length byte and the manual flag, leaving a body of
            ' length minus 2 bytes.
            If dataLen < 2 Then
                Return False
            End If
            ' Five adds the opening marker, checksum and end marker to the span the length counts,
            ' so a length of 5 needs at least 10 bytes.
            If recBytes.Length < dataLen + 5 Then
                Return False
            End If

            currentIndex = currentIndex + 1

            deviceType = EnumExternalDeviceType.计价器
            manualFlag = recBytes(currentIndex)
            currentIndex = currentIndex + 1

            ' The body starts at index 4; a length of 5 gives 3 body bytes at indices 4 to 6, the
            ' checksum at 7 and the end marker at 8 and 9. The property is resized through a ByRef
            ' temporary written back by the setter.
            Array.Resize(data, dataLen - 1 - 1)
            Array.Copy(recBytes, currentIndex, data, 0, data.Length)
            currentIndex = currentIndex + data.Length

            crcActual = recBytes(currentIndex)
            ' The expected checksum starts at the length byte, index 2, and its bound comes from
            ' the buffer length, so bytes after the frame change the range used.
            crcExpected = Modulefuctions.GetXorCrcLastIsCrc(recBytes, 2, recBytes.Length - 2 - 2)
            If crcActual <> crcExpected Then
                Return False
            End If
            currentIndex = currentIndex + 1

            ' The end marker must be the buffer's last two bytes, so the buffer has to end exactly
            ' where the frame does.
            isRightFrame = IsRightEnd(recBytes, recBytes.Length - 2)
            If isRightFrame = False Then
                Return False
            End If

            ' Serial number and command are set only when the body has at least 3 bytes; a shorter
            ' body still returns True and leaves both at their earlier values, zero for a new
            ' instance.
            If data.Length > 2 Then
                currentIndex = 0
                serialNo = ModulePacket.GetShortFromByteArray(data, currentIndex)
                currentIndex = currentIndex + 2
                cmd = data(currentIndex)
            End If

            Return True
        End If
    End Function

    Function IsRightHead(ByVal recBytes() As Byte, ByVal i As Integer) As Boolean
        If recBytes(i) = &H55 And recBytes(i + 1) = &HAA Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads i and i + 1 with a non-short-circuit And, so i must leave room for two bytes.
    ''' </summary>
    Function IsRightEnd(ByVal recBytes() As Byte, ByVal i As Integer) As Boolean
        If recBytes(i) = &H55 And recBytes(i + 1) = &HCC Then
            Return True
        Else
            Return False
        End If
    End Function

End Class

End Namespace
