' Builds and parses frames for a terminal-side TCP protocol. Outgoing messages are packed by
' EscapBasicPakcet into a frame of two header bytes, a command, a big-endian length, a reserved
' byte, the payload and a trailing checksum. Incoming bytes flow from itcp_DataArrival through
' BatchRec into the batchEntir reassembler, whose complete frames are parsed, checksum-checked and
' handed to a private event that dispatches on the command. A one-minute timer, started in the
' constructor before the connection is opened, pushes a sync frame and a position frame over itcp.
' Replies to received commands go back through the TITCP that delivered the data.
Namespace TordaTor
    Public Class ClassJetTerminalProtocol
        ''' <summary>
        ''' Copied into the registration payload by GenerateRegisterPacket each time a registration
        ''' command arrives.
        ''' </summary>
        Dim terminalID As String
        ''' <summary>
        ''' Its Elapsed handler sends the periodic sync and position frames; without a
        ''' SynchronizingObject it fires on a thread-pool thread.
        ''' </summary>
        WithEvents heartTimer As New Timers.Timer
        ''' <summary>
        ''' Outgoing connection; its DataArrival event is the entry point for all received bytes.
        ''' </summary>
        WithEvents itcp As New ClassTcpClient
        ''' <summary>
        ''' Header passed to the reassembler; it must be declared above batchEntir because VB runs
        ''' field initializers in textual order, so moving it below would pass Nothing.
        ''' </summary>
        Dim recHeader As Byte() = New Byte() {&HAA, &H75}

        ''' <summary>
        ''' Starts the timer before Connect, so the first heartbeat comes one minute after
        ''' construction whether or not the connection is up yet.
        ''' </summary>
        Public Sub New(ByVal tid As String, ByVal ip As String, ByVal port As Integer)
            terminalID = tid

            With heartTimer
                .Interval = 1000 * 60
                .Start()
            End With

            itcp.Connect(ip, port, True)
        End Sub

        ''' <summary>
        ''' 基本分组封装
        ''' </summary>
        Public Function EscapBasicPakcet(ByVal cmd As EnumCommand, ByVal data As Byte()) As Byte()
            ' The frame is payload length plus 7 bytes: offsets 0-1 header, 2 command, 3-4 length
            ' high and low, 5 left zero (the slot the receiver reads as the result byte), 6 onward
            ' payload, last byte checksum.
            Try
                Dim p As Byte() = New Byte(6 + data.Length + 1 - 1) {}
                Dim index As Integer

                p(index) = &H55
                index += 1
                p(index) = &H7A
                index += 1
                p(index) = cmd
                index += 1
                ' Shift binds tighter than And, so this is the high length byte; a 300-byte
                ' payload gives 0x01 here and 0x2C below.
                p(index) = data.Length >> 8 And &HFF
                index += 1
                p(index) = data.Length And &HFF

                index += 1
                ' Skips offset 5 without writing it, leaving the zero from allocation.
                index += 1
                Array.Copy(data, 0, p, index, data.Length)
                index += data.Length
                ' The checksum comes from the same helper the receive path uses to verify frames,
                ' so both sides stay consistent; it is written into the final byte of the array
                ' passed in.
                p(index) = ModuleFuctions.GetXorCrcLastIsCrc(p)

                Return p

            Catch ex As Exception
                ' On any exception, such as a null data array, the error is logged and Nothing is
                ' returned, so callers must handle a Nothing frame.
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapBasicPakcet")
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' 获取空报文
        ''' </summary>
        Public Function GetEmptyPacket(ByVal cmd As EnumCommand) As Byte()
            Try
                Dim data As Byte() = New Byte(0) {}

                ' Leaves a zero-length payload, giving a 7-byte frame with length bytes 0x00 0x00.
                Array.Resize(data, 0)

                Return EscapBasicPakcet(cmd, data)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEmptyPacket")
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' 发送短信
        ''' </summary>
        ''' <param name="txt">短信元素</param>
        Public Function SendTxt(ByVal txt As String) As Byte()
            ' Only builds the frame; the caller is responsible for sending it.
            Try
                Dim data() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes((txt))

                ' The UTF-16BE text is forced to exactly 140 bytes (70 characters): shorter text
                ' is padded with zero bytes, longer text is cut off.
                Array.Resize(data, 70 * 2)
                Return EscapBasicPakcet(EnumCommand.下发GPRS短信, data)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendTxt")
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' 发送电召命令
        ''' </summary>
        ''' <param name="srcStrPos">客户位置</param>
        ''' <param name="dstStrPos">目的地</param>
        Public Function SendDianZhao(ByVal srcStrPos As String, ByVal dstStrPos As String, ByVal serialNo As Byte) As Byte()
            Try
                Dim data As Byte()
                ' The receive handler for this same command reads six date bytes after the serial
                ' number, so both directions assume the BCD date occupies six bytes.
                Dim bcdDate As Byte() = ModulePacket.ConvertDateToBcd(Now)
                Dim strSrcLabel As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes("客户位置")
                Dim strDstLabel = System.Text.Encoding.BigEndianUnicode.GetBytes("目的地")
                Dim strSrcPos As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes(srcStrPos)
                Dim strDstPos As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes(dstStrPos)
                Dim index As Integer

                ' Size is serial byte, date, each label and value, plus three 2-byte separators;
                ' the two-byte values 0x00 0x3A and 0x00 0x3B are ':' and ';' in UTF-16BE,
                ' matching the text encoding.
                ReDim data(1 + bcdDate.Length + strSrcLabel.Length + 2 + strSrcPos.Length + 2 + strDstLabel.Length + 2 + strDstPos.Length - 1)
                index = 0
                data(index) = serialNo
                index += 1
                Array.Copy(bcdDate, 0, data, index, bcdDate.Length)
                index += bcdDate.Length

                Array.Copy(strSrcLabel, 0, data, index, strSrcLabel.Length)
                index += strSrcLabel.Length
                data(index) = 0
                index += 1
                data(index) = &H3A '":"
                index += 1
                Array.Copy(strSrcPos, 0, data, index, strSrcPos.Length)
                index += strSrcPos.Length
                data(index) = 0
                index += 1
                data(index) = &H3B '";"
                index += 1

                Array.Copy(strDstLabel, 0, data, index, strDstLabel.Length)
                index += strDstLabel.Length
                data(index) = 0
                index += 1
                data(index) = &H3A '":"
                index += 1
                Array.Copy(strDstPos, 0, data, index, strDstPos.Length)
                index += strDstPos.Length

                Return EscapBasicPakcet(EnumCommand.电召命令, data)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendDianZhao")
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Reassembles raw chunks into whole frames and raises RecEntirePacket for each one.
        ''' </summary>
        WithEvents batchEntir As New ClassBatchEntirePacket(recHeader, Nothing)

#Region "接收处理"

        ''' <summary>
        ''' Private so that parsing in batchEntir_RecEntirePacket stays separate from dispatch,
        ''' which this class handles itself.
        ''' </summary>
        Private Event recProtocolData(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal body As Byte())
        Public Event RecDianZhaoAckResult(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumDianZhaoResult, ByVal data As Byte(), ByVal serialNo As Byte, tid As String)

        ''' <summary>
        ''' 分包处理
        ''' </summary>
        Public Sub BatchRec(ByVal recBytes As Byte(), itcp As TITCP)
            Try
                ' The connection passed here must be what the reassembler raises as sender,
                ' because the dispatch handler casts sender to TITCP to send replies.
                batchEntir.BatchEntirePacketForTordaTor(recBytes, itcp)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRec")
            End Try
        End Sub

        Private Sub batchEntir_RecEntirePacket(ByVal sender As Object, ByVal entirePakcet As System.Array) Handles batchEntir.RecEntirePacket
            Try
                Dim cmd As EnumCommand
                Dim len As UInt16
                Dim result As EnumResult
                Dim head As Integer
                Dim data As Byte()
                Dim [xor] As Byte
                Dim cacuXor As Byte

                '命令类型
                head += 2
                ' Offsets 0-1 are the header, already matched by the reassembler.
                cmd = entirePakcet(head)
                head += 1
                '数据长度
                len = entirePakcet(head)
                len <<= 8
                head += 1
                len += entirePakcet(head)
                head += 1
                '执行结果
                result = entirePakcet(head)
                head += 1
                '具体数据
                ReDim data(len - 1)
                Array.Copy(entirePakcet, head, data, 0, len)
                head += len
                [xor] = entirePakcet(head)


                '校验是否正确
                cacuXor = ModuleFuctions.GetXorCrcLastIsCrc(entirePakcet)
                ' Frames with a bad checksum are dropped silently, with no log entry and no reply.
                If cacuXor <> [xor] Then
                    Return
                End If

                RaiseEvent recProtocolData(sender, cmd, result, data)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "batchEntir_RecEntirePacket")
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' 生成注册包
        ''' </summary>
        Public Function GenerateRegisterPacket() As Byte()
            Dim data As Byte() = New Byte(32 - 1) {}
            Dim d As Byte()
            Dim index As Integer

            d = ModulePacket.ConvertStringToArray(terminalID)
            index = 0
            Array.Copy(d, 0, data, index, d.Length)
            index += d.Length
            d = ModulePacket.ConvertStringToArray("jet01")
            Array.Copy(d, 0, data, index, d.Length)
            index += d.Length
            d = New Byte() {1, &H21, &H19}
            Array.Copy(d, 0, data, index, d.Length)
            index += d.Length
            d = New Byte() {&H1, &H1}
            Array.Copy(d, 0, data, index, d.Length)
            index += d.Length
            d = New Byte() {&H2, &H2}
            Array.Copy(d, 0, data, index, d.Length)
            index += d.Length

            Return data
        End Function

        Private Sub ClassJetTerminalProtocol_recProtocolData(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal body As Byte()) Handles Me.recProtocolData
            Try
                Dim tcp As TITCP = CType(sender, TITCP)
                Dim index As Integer

                Select Case cmd
                    Case EnumCommand.设备注册包
                        '同意把ack包发回
                        tcp.Send(EscapBasicPakcet(EnumCommand.设备注册包, GenerateRegisterPacket))

                    Case EnumCommand.电召命令
                        '解析序列号、时间、字符串
                        Dim serialNo As Byte
                        Dim dt As Date
                        Dim cntstr As String

                        serialNo = body(index)
                        index += 1
                        ' Each BCD byte is read through its hex text, so 0x23 becomes "23" and
                        ' then 23 rather than 35; adding the string to 2000 converts it to a
                        ' number, giving a four-digit year.
                        dt = New Date(Hex(body(index)) + 2000, Hex(body(index + 1)), Hex(body(index + 2)),
                                                Hex(body(index + 3)), Hex(body(index + 4)), Hex(body(index + 5)))
                        index += 6
                        ' Everything after the serial number and six date bytes is taken as
                        ' UTF-16BE text.
                        cntstr = System.Text.Encoding.BigEndianUnicode.GetString(body, index, body.Length - index)
                        My.Application.Log.WriteEntry(String.Format("收到电召命令：序号：{0},日期：{1},内容：{2}", serialNo, dt, cntstr))
                        ' The reply echoes the received serial number so the sender can match the
                        ' acknowledgement.
                        Dim d As Byte() = New Byte() {serialNo, 2}
                        tcp.Send(EscapBasicPakcet(EnumCommand.电召命令, d))
                    Case EnumCommand.下发GPRS短信
                        '打印信息
                        Dim txt As String = System.Text.Encoding.BigEndianUnicode.GetString(body)

                        My.Application.Log.WriteEntry("收到短信" + txt)
                    Case Else
                        ' BitConverter.ToString renders the payload as dash-separated hex for the
                        ' log.
                        My.Application.Log.WriteEntry("收到未知命令" + BitConverter.ToString(body))
                End Select
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassJetProtocol_recProtocolData")
            End Try

        End Sub

        ''' <summary>
        ''' 获取字符串，用.连接
        ''' </summary>
        Private Function GetStringFromBytesSplitWithDot(ByVal b As Byte(), ByVal index As Integer, ByVal len As Byte) As String
            ' Joins the decimal byte values with dots, e.g. bytes 1, 2, 3 give "1.2.3".
            Try
                Dim i As Integer = 0
                Dim s As String = String.Empty

                While i < len
                    s &= b(index + i) & "."
                    i += 1
                End While
                ' Drops the trailing dot; when len is 0 the string is empty, Left gets -1 and
                ' throws, so the method logs and returns an empty string.
                s = Left((s), s.Length - 1)
                Return s
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetStringFromBytesSplitWithDot")
            End Try

            Return String.Empty
        End Function

#Region "非通用阀值"
        ''' <summary>
        ''' 获取版本
        ''' </summary>
        Public Event RecQueryVer(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal model As String, ByVal hardVer As String, ByVal lcdVer As String, ByVal data As Byte(), tid As String)

        ''' <summary>
        ''' 位置上传
        ''' </summary>
        Public Event RecPosPacket(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal sm As ClassSendMsg, ByVal data As Byte())

        ''' <summary>
        ''' 解除断油电
        ''' </summary>
        Public Event RecCancelAlertCutOilResult(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal data As Byte(), tid As String)

#End Region

        Public Event RecNormalCommandResult(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal data As Byte(), tid As String)
        Private Sub heartTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles heartTimer.Elapsed
            ' Neither send is wrapped in Try, so an exception from itcp.Send or from building the
            ' frame escapes the timer handler.
            itcp.Send(GetEmptyPacket(EnumCommand.同步包))
            itcp.Send(GeneratePos(113.25, 36.5, 10, 10))

        End Sub

        ''' <param name="lng">经度</param>
        ''' <param name="lat">纬度</param>
        ''' <param name="angle">目的角度</param>
        ''' <param name="speed">速度</param>
        Public Function GeneratePos(ByVal lng As Double, ByVal lat As Double, ByVal angle As Short, ByVal speed As Short) As Byte()
            ' Fixed 30-byte payload; bytes not written by the fields below stay zero.
            Dim data As Byte() = New Byte(30 - 1) {}
            Dim d As Byte()
            Dim index As Integer

            '版本号
            d = New Byte() {1, 1, 1}
            index = 0
            Array.Copy(d, 0, data, index, d.Length)
            index += d.Length
            '经纬度
            d = ModulePacket.GetBCDArray(Int(lng) * 100000 + (lng - Int(lng)) * 60 * 1000, 8, "")
            Array.Copy(d, 0, data, index, d.Length)
            ' Advances by a fixed 4 bytes rather than d.Length, so the next field lands at offset
            ' 7 no matter how many bytes GetBCDArray returns.
            index += 4
            ' Same encoding for latitude: 36.5 gives 3600000 + 30000 = 3630000.
            d = ModulePacket.GetBCDArray(Int(lat) * 100000 + (lat - Int(lat)) * 60 * 1000, 8, "")
            Array.Copy(d, 0, data, index, d.Length)
            index += 4
            '东经，北纬
            data(index) = &HD1
            index += 1
            '方向角，速度
            d = ModulePacket.ConvertShortToArray(angle * 100)
            Array.Copy(d, 0, data, index, d.Length)
            index += d.Length
            d = ModulePacket.ConvertShortToArray(speed * 10)
            Array.Copy(d, 0, data, index, d.Length)
            index += d.Length
            'BCD时间
            d = ModulePacket.ConvertDateToBcd(Now)
            Array.Copy(d, 0, data, index, d.Length)
            index += d.Length
            '里程
            Dim mile As Integer = 0
            d = ModulePacket.ConvertInt32ToArray(mile)
            Array.Copy(d, 0, data, index, d.Length)
            index += d.Length

            Return EscapBasicPakcet(EnumCommand.经纬度包, data)
        End Function

        Private Sub itcp_ConnectedState(ByVal sender As Object, ByVal connectState As TcpClientConnState) Handles itcp.ConnectedState

        End Sub

        Private Sub itcp_DataArrival(ByVal sender As Object, ByVal ar As TcpClientConnState, ByVal data As Byte()) Handles itcp.DataArrival
            ' ar.Itcp, not the itcp field, becomes the connection used for replies in the dispatch
            ' handler.
            BatchRec(data, ar.Itcp)
        End Sub

    End Class
End Namespace
