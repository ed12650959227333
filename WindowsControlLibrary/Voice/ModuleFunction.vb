' Builds byte frames for voice terminals and sends acknowledgement frames over a TITCP link; every
' frame starts with headFlag and ends with endFlag. The login, heartbeat, logout and call-voice
' builders only prepare a content body and pass it to EscapeTerminalPack. That function adds the
' command, the terminal and user IDs converted by GetBCDArrayBf, the channel and a length field.
' The three call-voice builders share one body layout, and SendCallVoice also appends voice bytes.
' SendAckCmd and SendCmd instead write a shorter frame with a big-endian length and send it
' straight away.
Namespace Voice
    Public Module ModuleFunction

        Private Const headFlag As Byte = &H7E
        Private Const endFlag As Byte = &H7F

        Public Function EndSendCallVoice(ByVal userID As String, ByVal tid As String, ByVal channelID As Byte, ByVal callSrc As EnumAccessDeviceType, ByVal phoneChannel As Byte, ByVal callIndex As Int16, ByVal phone As String) As Byte()
            Try
                ' The body has five fixed bytes plus the phone: source type (1), phone channel
                ' (1), call index (the two slots left for it), phone length (1), then the ASCII
                ' phone. For phone "12345" that gives a 10-byte body.
                Dim content(5 + phone.Length - 1) As Byte
                Dim index As Integer = 0
                content(index) = CType(callSrc, Byte)
                index += 1

                content(index) = phoneChannel
                index += 1

                ' CUShort overflows on a negative callIndex, which lands in the Catch and makes
                ' the function return Nothing.
                Dim arr() As Byte = ConvertShortToArray(CUShort(callIndex))
                Array.Copy(arr, 0, content, index, arr.Length)
                index += arr.Length

                ' The phone length must fit in one byte; a phone longer than 255 characters
                ' overflows CByte and returns Nothing.
                content(index) = CByte(phone.Length)
                index += 1

                ' Encoding.ASCII writes one byte per character, replacing non-ASCII characters
                ' with '?', so the copy always fills exactly phone.Length slots.
                arr = System.Text.Encoding.ASCII.GetBytes(phone)
                Array.Copy(arr, 0, content, index, arr.Length)
                Return EscapeTerminalPack(EnumVoiceCmd.结束上传接车语音确认, tid, userID, channelID, content)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "EndSendCallVoice")
            End Try
            Return Nothing
        End Function

        Public Function SendHeart(ByVal userID As String, ByVal tid As String, ByVal channelID As Byte) As Byte()
            ' An empty body gives a frame of exactly 21 bytes, with zero in its length field.
            Return EscapeTerminalPack(EnumVoiceCmd.心跳包确认, tid, userID, channelID, New Byte() {})
        End Function

        Public Function SendLogin(ByVal userID As String, ByVal tid As String, ByVal channelID As Byte) As Byte()
            Return EscapeTerminalPack(EnumVoiceCmd.登陆确认, tid, userID, channelID, New Byte() {})
        End Function

        Public Function SendLogOut(ByVal userID As String, ByVal tid As String, ByVal channelID As Byte) As Byte()
            Return EscapeTerminalPack(EnumVoiceCmd.注销, tid, userID, channelID, New Byte() {})
        End Function

        ''' <summary>
        ''' 发送叫车语音
        ''' </summary>
        Public Function SendCallVoice(ByVal userID As String, ByVal tid As String, ByVal channelID As Byte, ByVal callSrc As EnumAccessDeviceType, ByVal phoneChannel As Byte, ByVal callIndex As Int16, ByVal phone As String, ByVal voiceData() As Byte) As Byte()
            Try
                ' Same layout as EndSendCallVoice with voiceData appended after the phone. Phone
                ' "12345" with 100 voice bytes gives 5 + 5 + 100 = 110 bytes.
                Dim content(5 + phone.Length + voiceData.Length - 1) As Byte
                Dim index As Integer = 0
                content(index) = CType(callSrc, Byte)
                index += 1

                content(index) = phoneChannel
                index += 1

                Dim arr() As Byte = ConvertShortToArray(CUShort(callIndex))
                Array.Copy(arr, 0, content, index, arr.Length)
                index += arr.Length

                content(index) = CByte(phone.Length)
                index += 1

                arr = System.Text.Encoding.ASCII.GetBytes(phone)
                Array.Copy(arr, 0, content, index, arr.Length)
                index += arr.Length

                Array.Copy(voiceData, 0, content, index, voiceData.Length)
                Return EscapeTerminalPack(EnumVoiceCmd.上传叫车语音确认, tid, userID, channelID, content)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCallVoice")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds the same body as EndSendCallVoice; the two frames differ only in the command
        ''' byte.
        ''' </summary>
        Public Function ReqSendCallVoice(ByVal userID As String, ByVal tid As String, ByVal channelID As Byte, ByVal callSrc As EnumAccessDeviceType, ByVal phoneChannel As Byte, ByVal callIndex As Int16, ByVal phone As String) As Byte()
            Try
                Dim content(5 + phone.Length - 1) As Byte
                Dim index As Integer = 0
                content(index) = CType(callSrc, Byte)
                index += 1

                content(index) = phoneChannel
                index += 1

                Dim arr() As Byte = ConvertShortToArray(CUShort(callIndex))
                Array.Copy(arr, 0, content, index, arr.Length)
                index += arr.Length

                content(index) = CByte(phone.Length)
                index += 1

                arr = System.Text.Encoding.ASCII.GetBytes(phone)
                Array.Copy(arr, 0, content, index, arr.Length)

                Return EscapeTerminalPack(EnumVoiceCmd.申请上传叫车语音确认, tid, userID, channelID, content)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReqSendCallVoice")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' 转码，并添加头和尾
        ''' </summary>
        Public Function EscapeTerminalPack(ByVal cmd As EnumVoiceCmd, ByVal srcID As String, ByVal userID As String, ByVal channelID As Byte, ByVal content() As Byte) As Byte()
            Try
                Dim arr() As Byte
                ' The frame holds content.Length + 21 bytes. After the head, command, channel and
                ' end bytes take 4, the two converted IDs and the length field must together fill
                ' exactly 17. Anything longer makes Array.Copy throw and the function return
                ' Nothing.
                Dim pack(20 + content.Length + 1 - 1) As Byte
                Dim index As Integer = 0

                pack(index) = headFlag
                index += 1

                pack(index) = CType(cmd, Byte)
                index += 1

                arr = GetBCDArrayBf(srcID, 20)
                Array.Copy(arr, 0, pack, index, arr.Length)
                index += arr.Length

                arr = GetBCDArrayBf(userID, 10)
                Array.Copy(arr, 0, pack, index, arr.Length)
                index += arr.Length

                pack(index) = channelID
                index += 1

                ' The length field counts only the content bytes, not the header or flags.
                arr = ConvertShortToArray(CType(content.Length, UShort))
                Array.Copy(arr, 0, pack, index, arr.Length)
                index += arr.Length

                Array.Copy(content, 0, pack, index, content.Length)
                index += content.Length

                pack(index) = endFlag

                Return pack
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapeTerminalPack")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Frame layout: head, command, result, length high byte, length low byte, data, end,
        ''' giving data.Length + 6 bytes. Three data bytes give a 9-byte frame.
        ''' </summary>
        Public Sub SendAckCmd(ByVal cmd As EnumVoiceCmd, ByVal result As EnumVoiceCmdResult, ByVal data() As Byte, ByVal itcp As TITCP, writeFile As Boolean, targetTid As String)
            Try
                Dim pack(0 + 5 + data.Length) As Byte
                Dim index As Integer = 0
                pack(index) = headFlag
                index += 1

                ' The enum values are narrowed straight to a byte, so cmd and result must stay
                ' within 0 to 255 or the assignment throws into the Catch.
                pack(index) = cmd
                index += 1

                pack(index) = result
                index += 1

                Dim tempUshort As UShort = data.Length
                ' The length is written high byte first; for 300 data bytes that is 0x01 then
                ' 0x2C. More than 65535 bytes overflows the UShort and ends in the Catch.
                pack(index) = (tempUshort >> 8S) And &HFF
                index += 1
                pack(index) = tempUshort And &HFF
                index += 1

                Array.Copy(data, 0, pack, index, data.Length)
                index += data.Length

                pack(index) = endFlag

                ' When itcp exists but is not connected, the frame is dropped and nothing is
                ' logged. When itcp is Nothing, only the log entry is written, and only if
                ' writeFile is set.
                If itcp IsNot Nothing Then
                    If itcp.Connected Then
                        itcp.Send(pack)
                        If writeFile Then
                            My.Application.Log.WriteEntry(String.Format(" SendAckCmd 向{0}发送命令{1}，结果{2}, hex:{3}", targetTid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), [Enum].GetName(GetType(EnumVoiceCmdResult), result), BitConverter.ToString(pack)))
                        End If
                    End If
                Else
                    If writeFile Then
                        My.Application.Log.WriteEntry(String.Format("SendAckCmd 向{0}发送命令{1}，但itcp is nothing,结果{2}, hex:{3}", targetTid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), [Enum].GetName(GetType(EnumVoiceCmdResult), result), BitConverter.ToString(pack)))
                    End If
                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, String.Format("ClassVoiceManager_SendAckCmd,cmd:{0}, result:{1},data:{2}, targetTid:{3},stack:{4}", cmd, result, BitConverter.ToString(data), targetTid, ex.StackTrace))
            End Try
        End Sub
        ''' <summary>
        ''' Same layout as SendAckCmd without the result byte, giving data.Length + 5 bytes.
        ''' </summary>
        Public Sub SendCmd(ByVal cmd As EnumVoiceCmd, ByVal data() As Byte, ByVal itcp As TITCP, writeFile As Boolean, targetTid As String)
            Try
                Dim pack(0 + 4 + data.Length) As Byte
                Dim index As Integer = 0
                pack(index) = headFlag
                index += 1

                pack(index) = cmd
                index += 1

                Dim tempUshort As UShort = data.Length
                pack(index) = (tempUshort >> 8S) And &HFF
                index += 1
                pack(index) = tempUshort And &HFF
                index += 1

                Array.Copy(data, 0, pack, index, data.Length)
                index += data.Length

                pack(index) = endFlag

                ' There is no Nothing check here, so a missing itcp throws inside the Try and is
                ' only logged; as in SendAckCmd, a disconnected link drops the frame silently.
                If itcp.Connected() Then
                    itcp.Send(pack)
                    If writeFile Then
                        My.Application.Log.WriteEntry(String.Format("向{0}发送命令{1} hex:{2}", targetTid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), BitConverter.ToString(pack)))
                    End If
                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceManager_SendAckCmd")
            End Try
        End Sub
    End Module
End Namespace
