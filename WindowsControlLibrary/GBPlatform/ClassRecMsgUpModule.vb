' Extracts bracket-delimited frames from a received byte stream, decodes each frame's fixed header
' into a MsgContentPlatform and publishes it through the RecEntirePacket event. The public
' BatchRecEntirePacket scans the buffer for head and end flag bytes, strips the brackets and hands
' each frame to the private overload. That overload unescapes the frame, drops the two trailing
' check bytes and reads a 22-byte header followed by the body. Bytes after the last complete frame
' are returned through remainBytes so the caller can prepend them to the next read.
' MsgContentPlatform also converts the three version bytes to and from a "Vx.y.z" string.
Namespace GBPlatform
'' <summary>
'黑标处理消息（有缺陷，需要在第一步一直接收数据，每个能用的url加一个进程一直接收，能用的可以一直使用，
'当有报文丢失时，需要告知上级，要求重发
'2.4 文件头问题报文丢失或错误时，可加入如下策略（2014.4.14修改） 
'① 定时检查 
'② 收到正确报文后，如前面有错误或引起清空的头标识到正确报文之间的数据，只要是能够集成为一个完整的数据包、并且包头正确的（可通过包长来判断），就保留它，不
'作为错误数据处理 
'③ 收到正确报文后，收集该报文和前面保留的报文（如方案②）后，仍未构成完整报文（不能通过包长判断），就清空检索到的数据，因为已无法修复。然后从包头开始正常处理数据。
'如能构成完整报文，则保留它，从包尾开始正常处理数据。这里一定要注意校验，不能简单的把错误数据跟在该报文后，构成一个新报文，倘若错误数据足够多，还是有可能把它识
'别为一个包的。  
''</summary>


Public Class ClassRecMsgUpPlatForm
    ''' <summary>
    ''' 常量
    ''' </summary>
    Public Enum Flag
        platHeadFlag = &H5B '包头标识1字节
        platEndFlag = &H5D '包尾标识1字节
        platHeadReplaceFlag = &H5A '被[标识替换
        platEndReplaceFlag = &H5E '被]标志替换
    End Enum
    ''' <summary>
    ''' Raised once per decoded frame that has at least one body byte after the header, with this
    ''' parser as sender.
    ''' </summary>
    Public Delegate Sub RecEntirePacketEventHandler(ByVal sender As Object, ByVal mc As MsgContentPlatform)
    Public Event RecEntirePacket As RecEntirePacketEventHandler
    Public Delegate Sub RecErrorPacketEventHandler(ByVal sender As Object, ByVal recBytes() As Byte)
    Public Event RecErrorPacket As RecErrorPacketEventHandler
    ''' <summary>
    ''' 批量接收消息，可以处理多条消息，处理粘包，
    ''' </summary>
    ''' <param name="recBytes">收到的消息体</param>
    ''' <param name="remainBytes">处理完后，剩余的消息体</param>
    Public Sub BatchRecEntirePacket(recBytes() As Byte, ByRef remainBytes() As Byte, ByVal TITCP As TITCP)
        Try
            ' curStart is the index of the latest head flag, or -1 outside a frame; a head flag
            ' met before an end flag restarts the frame there, so bytes before the last '[' are
            ' dropped. curStop remembers the end flag of the last frame found.
            Dim curStart As Integer = -1
            Dim curStop As Integer = -1
            For i = 0 To recBytes.Length - 1
                If recBytes(i) = CByte(Flag.platHeadFlag) Then
                    curStart = i
                ElseIf curStart >= 0 Then
                    If recBytes(i) = CByte(Flag.platEndFlag) Then
                        '找到了完整的报文:148段头+消息体+校验码
                        Dim recEntireBytes(i - curStart) As Byte
                        System.Array.Copy(recBytes, curStart, recEntireBytes, 0, recEntireBytes.Length)
                        curStop = i
                        ' Only frames longer than three bytes, meaning the two flags plus at least
                        ' two inner bytes, are decoded.
                        If recEntireBytes.Length > 3 Then '头、尾、1-2字节
                            ' An upper bound of Length - 3 gives Length - 2 elements: the frame
                            ' without its two flag bytes.
                            Dim tmpBytes(recEntireBytes.Length - 3) As Byte '消息去[]
                            System.Array.Copy(recEntireBytes, 1, tmpBytes, 0, tmpBytes.Length)
                            '从包头到包尾
                            curStart = -1

                            ' Decoding is synchronous, so RecEntirePacket handlers run before the
                            ' scan moves on to the next byte.
                            BatchRecEntirePacket(tmpBytes, TITCP)
                            If recBytes.Length > i Then
                                '一个消息处理完后，复制剩余部分到一个新数组，处理剩余中可能存在的下条消息
                                Dim restBytes(recBytes.Length - i - 1) As Byte
                                System.Array.Copy(recBytes, i, restBytes, 0, restBytes.Length)

                            End If
                        End If
                    End If
                End If
            Next
            ' When no end flag was found, remainBytes is not assigned and keeps the caller's
            ' value. Otherwise it receives everything after curStop. For example, with bytes 5B 01
            ' 02 03 04 5D 5B 09, curStop is 5 and the bound 8-5-2 = 1 gives the two bytes 5B 09.
            ' An end flag in the last byte yields an empty array.
            If curStop <> -1 Then
                '有完整的消息条
                '消息处理完，把剩余的报文复制返回
                Dim restBytes(recBytes.Length - curStop - 1 - 1) As Byte
                System.Array.Copy(recBytes, curStop + 1, restBytes, 0, restBytes.Length)
                remainBytes = restBytes
            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller sees no exception.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEntirePacket")
        End Try
    End Sub


    ''' <summary>
    ''' Decodes one frame that has already been stripped of its brackets. After unescaping, the last
    ''' two bytes are treated as the check code and excluded. The rest is read as a fixed header
    ''' followed by the message body.
    ''' </summary>
    Private Sub BatchRecEntirePacket(tmpBytes() As Byte, ByVal TITCP As TITCP)
        Try
            '去掉]之后，所有消息包的长度
            tmpBytes = GetUnEscapPF(tmpBytes)

            ' An upper bound of Length - 3 keeps Length - 2 bytes. A frame shorter than the header
            ' makes the later reads fail, and the exception is logged.
            Dim UsefulBytes(tmpBytes.Length - 1 - 2) As Byte '除去校验字节
            System.Array.Copy(tmpBytes, 0, UsefulBytes, 0, UsefulBytes.Length)
            Dim curIndex As Integer = 0
            curIndex = 0
            ' Header layout by offset: 0 length (4 bytes), 4 serial number (4), 8 message ID (2),
            ' 10 center ID (4), 14 version (3), 17 encrypt flag (1), 18 encrypt key (4); the body
            ' starts at offset 22.
            Dim packetHeadLen As UInteger = ModulePacket.GetDWordFromByte(UsefulBytes, curIndex)
            curIndex += 4

            Dim SerialNo As UInteger = ModulePacket.GetDWordFromByte(UsefulBytes, curIndex)
            curIndex += 4

            Dim msgID As UShort = ModulePacket.GetWordFromByte(UsefulBytes, curIndex)
            curIndex += 2

            Dim centerID As UInteger = ModulePacket.GetDWordFromByte(UsefulBytes, curIndex)
            curIndex += 4


            Dim VersionFlag(2) As Byte
            System.Array.Copy(UsefulBytes, curIndex, VersionFlag, 0, VersionFlag.Length)
            curIndex += VersionFlag.Length

            Dim EncryptFlag As IsEncrypt = UsefulBytes(curIndex)
            curIndex += 1

            Dim EncryptKey As UInteger = ModulePacket.GetDWordFromByte(UsefulBytes, curIndex)
            curIndex += 4

            Dim mc As New MsgContentPlatform

            With mc
                .TITCP = TITCP
                .EnCryptFlag = EncryptFlag
                ' Reinterprets the unsigned key's bits as a signed Int32, for example &HFFFFFFFF
                ' becomes -1.
                .EncryptKey = BitConverter.ToInt32(BitConverter.GetBytes(EncryptKey), 0)
                .MsgID = msgID

                ' MsgLen holds the length read from the header, not the size of the received
                ' array.
                .MsgLen = packetHeadLen
                ' Only the low 16 bits of the serial number are kept, for example &H00012345
                ' becomes &H2345.
                .SerialNo = CUShort(SerialNo And &HFFFFUI)
                .centerID = centerID

                .SetVersionFlag(VersionFlag)
            End With
            ' A frame with nothing after the 22-byte header raises no event.
            If UsefulBytes.Length > curIndex Then
                Dim msgbody(UsefulBytes.Length - 1 - curIndex) As Byte
                System.Array.Copy(UsefulBytes, curIndex, msgbody, 0, msgbody.Length)
                mc.Msgbody = (msgbody)

                RaiseEvent RecEntirePacket(Me, mc)

            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchEntirePacket2")

        End Try
    End Sub
End Class

Public Class MsgContentPlatform

    ''' <summary>
    ''' The parser replaces this with the connection the frame arrived on.
    ''' </summary>
    Public Property TITCP As New TITCP("MsgContentPlatform")
    Public Property MsgID As ClassGBMsgDefineUpPlatForm.DataType
    Public Property EncryptKey As Integer
    Public Property EnCryptFlag As IsEncrypt
    Public Property MsgLen As UInteger
    Public Property SubPacketTotal As UShort
    Public Property SubPacketSerialNo As UShort

    Public Property centerID As UInteger
    Public Property SerialNo As UShort
    ''' <summary>
    ''' 消息体不包括头、长度、1(起始字节)、2-3(消息ID)字节、4(主副标识-子包数)-5(主副标-标子包序号)2个字节、(16(流水号+中心ID)-22=消息体开始
    ''' 版本标志不是消息头中的【版本号】397字段
    ''' GB28181 2016为1.0.2
    ''' 2011为 1.0.0
    ''' </summary>
    Public Property Msgbody As System.Array
    Private versionFlagValue As String
    Public ReadOnly Property VersionFlag As String
        Get
            Return versionFlagValue
        End Get
    End Property

    ''' <summary>
    ''' 版本标志1 替换 V1.0.0
    ''' </summary>
    Public Sub SetVersionFlag(ByVal vfArray() As Byte)
        ' Each byte is written in decimal, for example {1, 0, 2} becomes "V1.0.2".
        versionFlagValue = String.Format("V{0}.{1}.{2}", vfArray(0), vfArray(1), vfArray(2))
    End Sub
    ''' <summary>
    ''' 获取消息头的版本标识
    ''' </summary>
    Public Function GetVersionFlag() As Array
        ' Reverses SetVersionFlag. If SetVersionFlag was never called, the field is Nothing and
        ' Replace throws a NullReferenceException. Each part must be 0 to 255 or CByte throws, and
        ' fewer than three parts raise an IndexOutOfRangeException.
        Dim vfstring As String = versionFlagValue
        vfstring = vfstring.Replace("V", "")
        Dim parts() As String = vfstring.Split(".")
        Dim versionBytes(2) As Byte
        Dim ind As Integer = 0
        versionBytes(ind) = CByte(parts(ind))
        ind += 1
        versionBytes(ind) = CByte(parts(ind))
        ind += 1
        versionBytes(ind) = CByte(parts(ind))
        Return versionBytes
    End Function
    ''' <summary>
    ''' 获取消息头的版本标识
    ''' </summary>
    Public Function GetVersionFlag(ByVal ver As String) As Array
        ' Uses the same parsing as the parameterless overload but on a caller-supplied string, for
        ' example "V1.0.0" gives {1, 0, 0}.
        Dim vfstring As String = ver
        vfstring = vfstring.Replace("V", "")
        Dim parts() As String = vfstring.Split(".")
        Dim versionBytes(2) As Byte
        Dim ind As Integer = 0
        versionBytes(ind) = CByte(parts(ind))
        ind += 1
        versionBytes(ind) = CByte(parts(ind))
        ind += 1
        versionBytes(ind) = CByte(parts(ind))
        Return versionBytes
    End Function
End Class

End Namespace
