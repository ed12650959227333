' Builds and parses one device frame: a 55 AA marker, a two-byte length, device type, manual flag,
' a two-byte command, a body, a one-byte checksum and a closing 55 AA marker. ToBytes writes the
' four properties into a new array. FromBytes checks a received buffer and fills the same
' properties, so one instance can be used in either direction. The checksum comes from
' Modulefuctions helpers, and two-byte fields go through ConvertShortToArray and
' ModulePacket.GetShortFromByteArray, so byte order is whatever those helpers use.
Namespace GBPlatform

''' <summary>
''' The class GB e vice packet.
''' </summary>
Public Class ClassExternalDevicePacket

    ''' <summary>
    ''' Used as both the opening and the closing marker in ToBytes; IsRightHead checks the same pair
    ''' at either end when parsing.
    ''' </summary>
    Private externalDeviceHeader() As Byte = {&H55, &HAA}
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
    Private cmdValue As EnumGBExternalDeviceCmd

    ''' <summary>
    ''' Body length plus one, e.g. 3 for a two-byte body; this differs from the length field ToBytes
    ''' writes, which is body length plus four.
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
    Property cmd() As EnumGBExternalDeviceCmd
        Get
            Return cmdValue
        End Get
        Set(ByVal value As EnumGBExternalDeviceCmd)
            cmdValue = value
        End Set
    End Property

    ''' <summary>
    ''' Frame size is 11 plus the body length, so a one-byte body gives 12 bytes: marker 2, length
    ''' 2, type 1, flag 1, command 2, body 1, checksum 1, marker 2.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Dim sendFramesBytes(8 + data.Length + 1 + 2 - 1) As Byte
        Dim currentIndex As Integer = 0
        '发送帧头
        Array.Copy(externalDeviceHeader, 0, sendFramesBytes, currentIndex, externalDeviceHeader.Length)
        currentIndex = currentIndex + externalDeviceHeader.Length
        '发送数据长度
        Dim retBytes() As Byte = {}
        ' Total minus 7 counts type, flag, command and body, e.g. 12 - 7 = 5 for a one-byte body.
        retBytes = ConvertShortToArray(CUShort(sendFramesBytes.Length - 2 - 2 - 1 - 2))
        Array.Copy(retBytes, 0, sendFramesBytes, currentIndex, retBytes.Length)
        currentIndex = currentIndex + retBytes.Length
        '外部设备类型
        sendFramesBytes(currentIndex) = deviceType
        currentIndex = currentIndex + 1
        '手动获取信息
        sendFramesBytes(currentIndex) = manualFlag
        currentIndex = currentIndex + 1
        ''命令
        retBytes = ConvertShortToArray(cmd)
        Array.Copy(retBytes, 0, sendFramesBytes, currentIndex, retBytes.Length)
        currentIndex = currentIndex + retBytes.Length
        '外部消息体
        Array.Copy(data, 0, sendFramesBytes, currentIndex, data.Length)
        currentIndex = currentIndex + data.Length


        'crc
        Array.Resize(retBytes, sendFramesBytes.Length - 3 - 2)
        Array.Copy(sendFramesBytes, 2, retBytes, 0, retBytes.Length)
        sendFramesBytes(currentIndex) = Modulefuctions.GetXorCrcBasic(retBytes)
        currentIndex = currentIndex + 1

        '发送帧尾
        Array.Copy(externalDeviceHeader, 0, sendFramesBytes, currentIndex, externalDeviceHeader.Length)
        currentIndex = currentIndex + externalDeviceHeader.Length

        Return sendFramesBytes
    End Function

    ''' <summary>
    ''' Returns False on any failed check without clearing state; type, flag, command and body are
    ''' assigned before the checksum and trailer checks, so a rejected buffer can still leave them
    ''' changed.
    ''' </summary>
    Public Function FromBytes(ByVal recBytes() As Byte) As Boolean
        Dim isRightFrame As Boolean
        Dim crcActual As Byte
        Dim crcExpected As Byte

        ''长度至少=2头 2 长度  1类型  1手动号码  2号码   2msg crc n尾
        If recBytes.Length < 8 Then
            Return False
        Else
            Dim currentIndex As Integer = 0
            '判断帧头
            isRightFrame = IsRightHead(recBytes, 0)
            If isRightFrame = False Then
                Return False
            End If

            currentIndex = currentIndex + 2
            Dim recDeviceDataLen As UInt16 = ModulePacket.GetShortFromByteArray(recBytes, currentIndex)
            If recDeviceDataLen = 0 Then
                Return False
            End If

            ' Seven covers the two markers, the two length bytes and the checksum, so a length of
            ' 5 needs at least 12 bytes.
            If recBytes.Length < recDeviceDataLen + 7 Then
                Return False
            End If

            ''（1外设类型 1手动 2cmd）
            If recDeviceDataLen < 4 Then
                Return False
            End If

            currentIndex = currentIndex + 2
            deviceType = recBytes(currentIndex)
            currentIndex = currentIndex + 1
            manualFlag = recBytes(currentIndex)
            currentIndex = currentIndex + 1
            cmd = ModulePacket.GetShortFromByteArray(recBytes, currentIndex)
            currentIndex = currentIndex + 2

            ' data is a property passed ByRef, so Visual Basic resizes a temporary and writes it
            ' back through the setter; the body is length minus 4 bytes starting at index 8.
            Array.Resize(data, recDeviceDataLen - 1 - 1 - 2)
            Array.Copy(recBytes, currentIndex, data, 0, data.Length)

            currentIndex = currentIndex + data.Length

            '对信息体校验
            crcActual = recBytes(currentIndex)
            ' The checksum byte is read at index length + 4, right after the body, while the
            ' expected value is computed from index 2 with a bound taken from the buffer length,
            ' not from the length field.
            crcExpected = Modulefuctions.GetXorCrcLastIsCrc(recBytes, 2, recBytes.Length - 1 - 2 - 1)
            If crcActual <> crcExpected Then
                Return False
            End If
            currentIndex = currentIndex + 1
            ' The closing marker is taken from the buffer's last two bytes rather than the
            ' position after the checksum, so the buffer has to end where the frame ends.
            isRightFrame = IsRightHead(recBytes, recBytes.Length - 2)
            If isRightFrame = False Then
                Return False
            End If

            Return True
        End If
    End Function

    ''' <summary>
    ''' Both i and i + 1 are read because And does not short-circuit, so the caller must leave room
    ''' for two bytes.
    ''' </summary>
    Function IsRightHead(ByVal recBytes() As Byte, ByVal i As Integer) As Boolean
        If recBytes(i) = &H55 And recBytes(i + 1) = &HAA Then
            Return True
        Else
            Return False
        End If
    End Function

End Class

End Namespace
