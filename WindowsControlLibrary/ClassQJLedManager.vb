' Builds and parses the frames exchanged with LED servers. Each frame is 0x7E, a command byte, a
' big-endian length, the content, a check byte from GetXorCrcLastIsCrc and 0x7D. Outgoing messages
' build their content, usually the id from GetBCDArray plus one status byte or a batch of
' per-vehicle records, and GetEscape wraps it in a frame before it is sent on the given
' connection. Incoming bytes go through BatchRecPacket to pManager, which raises
' RecEntirePacketLog for each complete frame. The handler checks the length and then replies,
' raises one of the public events, or does both. The batch senders share their buffer and counter
' with private helpers by reference, and the helpers empty both after each send.
Imports System.Text

Public Class ClassQJLedManager

    ''' <summary>
    ''' Frame delimiters handed to the packet assembler; they are the same values GetEscape writes
    ''' as the first and last byte of every outgoing frame.
    ''' </summary>
    Private packetHead As Byte() = {&H7E}
    Private packetEnd As Byte() = {&H7D}
    ''' <summary>
    ''' Declared WithEvents so that the complete frames it reports arrive in
    ''' pManager_RecEntirePacketLog below.
    ''' </summary>
    Private WithEvents pManager As New ClassBatchEntirePacket(packetHead, packetEnd)

    ''' <summary>
    ''' Wraps content in a frame of content.Length + 6 bytes: head, command, length high and low,
    ''' content, check byte, end. Example: 5 content bytes give a length field of 7 and an 11-byte
    ''' frame, and the receive handler accepts a frame only when its size equals that field plus 4.
    ''' </summary>
    Private Function GetEscape(ByVal cmd As EnumQJLEDCmd, ByVal content As Byte()) As Array
        Dim cPacketHead As Byte = &H7E
        Dim cPacketEnd As Byte = &H7D
        Dim packet As Byte() = New Byte(4 + content.Length + 1 + 1 - 1) {}
        Try
            Dim index As Integer = 0
            packet(index) = cPacketHead
            index += 1
            ' The command enum value is stored as one byte, so each command code must fit in 0 to
            ' 255.
            packet(index) = cmd
            index += 1
            ' Content longer than 65533 bytes makes this conversion to UInt16 overflow; the
            ' exception is caught and logged below.
            Dim totalLength As UInt16 = (content.Length + 2)
            packet(index) = totalLength >> 8
            index += 1
            packet(index) = totalLength And 255
            index += 1
            Array.Copy(content, 0, packet, index, content.Length)
            index += content.Length
            ' The check byte is computed over the whole buffer while this slot and the end slot
            ' still hold zero, which is why the end byte is written only afterwards.
            packet(index) = GetXorCrcLastIsCrc(packet)
            index += 1
            packet(index) = cPacketEnd

            index = 0
            totalLength = 0

            Return packet
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEscape")
        End Try
        Return packet
    End Function

    ''' <summary>
    ''' Feeds raw received bytes to the assembler; each complete frame it finds comes back through
    ''' the RecEntirePacketLog handler, with isWriteLog carried along.
    ''' </summary>
    Public Sub BatchRecPacket(ByVal b As Byte(), ByVal itcp As TITCP, ByVal isWriteLog As Boolean)
        pManager.BatchEntirePacketForQJLed(b, itcp, isWriteLog)
    End Sub

    ''' <summary>
    ''' The acknowledgement senders share one pattern: the id from GetBCDArray with one extra byte
    ''' appended for the result code, then framing and sending on the given connection. Failures are
    ''' logged, not thrown.
    ''' </summary>
    Public Sub SendRecLedDataFromLedServerAck(ByVal itcp As TITCP, ByVal result As EnumQJLedResult, ByVal tid As String, ByVal isWriteLog As Boolean)
        Try
            Dim content As Byte() = GetBCDArray(tid, 8, "")
            ' ReDim Preserve with the old length as the upper bound grows the array by exactly one
            ' byte and keeps the id bytes; the next line fills that new last byte.
            ReDim Preserve content(content.Length)
            content(content.Length - 1) = result
            Dim sendContent As Byte() = GetEscape(EnumQJLEDCmd.LED平台发送透传命令给GPS确认, content)
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("LED平台发送透传命令给GPS确认{0}", BitConverter.ToString(sendContent)))
            End If

            itcp.Send(sendContent)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendRecLedDataFromLedServerAck")
        End Try
    End Sub

    Private Sub SendRecLedDataFromLedAck(ByVal itcp As TITCP, ByVal result As EnumQJLedResult, ByVal tid As String, ByVal isWriteLog As Boolean)
        Try
            Dim content As Byte() = GetBCDArray(tid, 8, "")
            ReDim Preserve content(content.Length)
            content(content.Length - 1) = result
            Dim sendContent As Byte() = GetEscape(EnumQJLEDCmd.GPS平台收到透传数据给LED平台的确认, content)
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("GPS平台收到透传数据给LED平台的确认{0}", BitConverter.ToString(sendContent)))
            End If

            itcp.Send(sendContent)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendRecLedDataFromLedAck")
        End Try
    End Sub

    Public Sub SendVehicleOnLineStateToLedServer(ByVal itcp As TITCP, ByVal result As EnumQJLedResult, ByVal tid As String, ByVal isWriteLog As Boolean)
        Try
            Dim content As Byte() = GetBCDArray(tid, 8, "")
            ReDim Preserve content(content.Length)
            content(content.Length - 1) = result
            Dim sendContent As Byte() = GetEscape(EnumQJLEDCmd.GPS平台发送车辆实时在线信息到LED平台, content)
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("GPS平台发送车辆实时在线信息到LED平台{0}", BitConverter.ToString(sendContent)))
            End If

            itcp.Send(sendContent)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendVehicleOnLineStateToLedServer")
        End Try
    End Sub

    ''' <summary>
    ''' Same layout as the other status messages, but the trailing byte is the power-on enum value
    ''' instead of a result code.
    ''' </summary>
    Public Sub SendVehicleAccStateUpdateToLedServer(ByVal itcp As TITCP, ByVal result As EnumIsPowerOn, ByVal tid As String, ByVal isWriteLog As Boolean)
        Try
            Dim content As Byte() = GetBCDArray(tid, 8, "")
            ReDim Preserve content(content.Length)
            content(content.Length - 1) = result
            Dim sendContent As Byte() = GetEscape(EnumQJLEDCmd.GPS平台发送车辆ACC状态更新到LED平台, content)
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("GPS平台发送车辆ACC状态更新到LED平台{0}", BitConverter.ToString(sendContent)))
            End If

            itcp.Send(sendContent)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendVehicleAccStateUpdateToLedServer")
        End Try
    End Sub

    ''' <summary>
    ''' Called from the receive handler when the LED server asks for the online list; the handler
    ''' passes an empty string as userName.
    ''' </summary>
    Private Sub SendRecGetOnlineFromLedServerAck(ByVal itcp As TITCP, ByVal result As EnumQJLedGetOnline, ByVal userName As String, ByVal isWriteLog As Boolean)
        Try
            Dim content As Byte() = GetBCDArray(userName, 8, "")
            ReDim Preserve content(content.Length)
            content(content.Length - 1) = result
            Dim sendContent As Byte() = GetEscape(EnumQJLEDCmd.LED平台获取在线车辆列表的回复, content)
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("LED平台获取在线车辆列表的回复{0}", BitConverter.ToString(sendContent)))
            End If

            itcp.Send(sendContent)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendRecGetOnlineFromLedServerAck")
        End Try
    End Sub

    ''' <summary>
    ''' Login reply content is five bytes: four zero bytes, then the result code at index 4, with no
    ''' id.
    ''' </summary>
    Public Sub SendRecLoginRequestFromLedServerAck(ByVal itcp As TITCP, ByVal result As EnumQJLedResult, ByVal isWriteLog As Boolean)
        Try
            Dim content As Byte() = New Byte(4) {}
            content(content.Length - 1) = result
            Dim sendContent As Byte() = GetEscape(EnumQJLEDCmd.LED平台申请登录回复, content)
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("LED平台申请登录回复{0},{1}", BitConverter.ToString(sendContent), result))
            End If

            itcp.Send(sendContent)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendRecLoginRequestFromLedServerAck")
        End Try
    End Sub

    ''' <summary>
    ''' Sends the vehicles in frames of at most ten 14-byte records, each holding the BCD id at
    ''' offset 0 and the plate number in GB2312 at offset 4, padded with spaces. Example: 23
    ''' vehicles produce frames carrying 10, 10 and then 3 records.
    ''' </summary>
    Public Sub SendGetOnlineListToLedServer(ByVal itcp As TITCP, ByVal vehicleList As List(Of ClassVehicleInfo), ByVal isOnline As EnumQJLedGetOnline, ByVal isWriteLog As Boolean)
        Try
            Dim index As Integer = 0
            Dim terminalCount As Integer = 0
            Dim baryCount As Byte() = New Byte(0) {}
            Array.Resize(baryCount, 0)

            While index < vehicleList.Count
                '----拼装一个车辆信息,车牌号用空格补齐
                Dim fillBlank As Byte() = New Byte(13) {}
                ' Spaces (32) fill any bytes that the id and a plate shorter than ten bytes leave
                ' unused.
                For i As Integer = 0 To fillBlank.Length - 1
                    fillBlank(i) = 32
                Next
                Dim barytid As Byte() = GetBCDArray(vehicleList(index).TId, 8, "")
                Array.Copy(barytid, 0, fillBlank, 0, barytid.Length)
                barytid = Encoding.GetEncoding("gb2312").GetBytes(vehicleList(index).VehicleNO)
                ' A plate longer than ten bytes keeps only its last ten bytes. For a 12-byte plate
                ' the copy starts at byte 2, which drops its first two bytes, such as a leading
                ' Chinese character.
                If barytid.Length > 10 Then
                    Array.Copy(barytid, barytid.Length - 10, fillBlank, 4, 10)
                Else
                    Array.Copy(barytid, 0, fillBlank, 4, barytid.Length)
                End If

                '----将一个车辆信息拼装到一批待向LED Server发送缓存
                Array.Resize(baryCount, baryCount.Length + fillBlank.Length)
                ' The batch was just grown by one record length, so the new record is copied into
                ' the tail it opened.
                Array.Copy(fillBlank, 0, baryCount, baryCount.Length - fillBlank.Length, fillBlank.Length)
                terminalCount += 1

                '----如果一批到10时向LED Server发送一次
                If terminalCount Mod 10 = 0 And terminalCount <> 0 Then
                    SendGetOnLineList(isOnline, baryCount, terminalCount, itcp, isWriteLog)
                End If

                index += 1
            End While

            '----如果还有不满10个车辆的状态仍未发送,此时需要发送一次
            If terminalCount > 0 Then
                ' Sends the records left over after the last full batch of ten.
                SendGetOnLineList(isOnline, baryCount, terminalCount, itcp, isWriteLog)
            End If

            SendGetOnLineList(isOnline, baryCount, terminalCount, itcp, isWriteLog)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendGetOnlineListToLedServer")
        End Try
    End Sub

    ''' <summary>
    ''' Payload is the online-selector byte, a big-endian two-byte record count, then the records.
    ''' Example: 3 records give 1 + 2 + 42 = 45 content bytes and a 51-byte frame.
    ''' </summary>
    Private Sub SendGetOnLineList(ByVal isOnline As EnumQJLedGetOnline, ByRef viList As Byte(), ByRef terminalCount As Integer, ByVal itcp As TITCP, ByVal isWriteLog As Boolean)
        Try
            Dim baryState As Byte() = New Byte(0) {}
            baryState(0) = CType(isOnline, Byte)

            ' Array.Resize keeps the selector already stored in byte 0 while making room for the
            ' count and the records.
            Array.Resize(baryState, 1 + viList.Length + 2)
            baryState(1) = terminalCount >> 8 And 255
            baryState(2) = terminalCount And 255
            Array.Copy(viList, 0, baryState, 3, viList.Length)

            Dim sendContent As Byte() = GetEscape(EnumQJLEDCmd.GPS平台返回在线车辆列表给LED平台, baryState)
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("GPS平台返回在线车辆列表给LED平台{0}", BitConverter.ToString(sendContent)))
            End If

            itcp.Send(sendContent)

            ' Clearing the caller's count and buffer through ByRef is what lets the caller's
            ' batching loop reuse them for the next ten records.
            terminalCount = 0

            Array.Resize(viList, 0)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendGetOnLineList")
        End Try
    End Sub

    ''' <summary>
    ''' Same batching as the online list, but with 5-byte records of the id followed by the power-on
    ''' value. Example: 15 vehicles give frames of 10 and then 5 records.
    ''' </summary>
    Public Sub SendAccStatusListToLedServer(ByVal itcp As TITCP, ByVal vehicleList As List(Of ClassTerminalLoginInfo), ByVal isWriteLog As Boolean)
        Try
            Dim index As Integer = 0
            Dim terminalCount As Integer = 0
            Dim baryCount As Byte() = New Byte(0) {}
            Array.Resize(baryCount, 0)

            While index < vehicleList.Count
                '----拼装一个车辆状态
                '前4个字节为ID 最后一个字节为ACC状态
                Dim baryAccStatus As Byte() = New Byte(4) {}

                Dim bary As Byte() = GetBCDArray(vehicleList(index).terminalID, 8, "")
                Array.Copy(bary, 0, baryAccStatus, 0, bary.Length)
                baryAccStatus(4) = vehicleList(index).IsPowerOn

                '----将一个车辆状态拼装到一批待向LED Server发送缓存
                Array.Resize(baryCount, baryCount.Length + baryAccStatus.Length)
                Array.Copy(baryAccStatus, 0, baryCount, baryCount.Length - baryAccStatus.Length, baryAccStatus.Length)
                terminalCount += 1

                '----如果一批到10时向LED Server发送一次
                If terminalCount Mod 10 = 0 And terminalCount <> 0 Then
                    ' Resolves to the private overload through its ByRef byte-array signature;
                    ' that overload sends the batch and clears both values.
                    SendAccStatusListToLedServer(baryCount, terminalCount, itcp, isWriteLog)
                End If

                index += 1
            End While

            '----如果还有不满10个车辆的状态仍未发送,此时需要发送一次
            If terminalCount > 0 Then
                SendAccStatusListToLedServer(baryCount, terminalCount, itcp, isWriteLog)
            End If

            SendAccStatusListToLedServer(baryCount, terminalCount, itcp, isWriteLog)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendAccStatusListToLedServer")
        End Try
    End Sub

    ''' <summary>
    ''' Payload is only the two-byte big-endian record count followed by the records; unlike the
    ''' online list, there is no leading selector byte. Example: 10 records give 52 content bytes
    ''' and a 58-byte frame.
    ''' </summary>
    Private Sub SendAccStatusListToLedServer(ByRef viList As Byte(), ByRef terminalCount As Integer, ByVal itcp As TITCP, ByVal isWriteLog As Boolean)
        Try
            Dim baryState As Byte() = New Byte(1) {}
            Array.Resize(baryState, 2 + viList.Length)
            ' In Visual Basic the shift binds tighter than And, so this keeps bits 8 to 15 of the
            ' count.
            baryState(0) = terminalCount >> 8 And 255
            baryState(1) = terminalCount And 255
            Array.Copy(viList, 0, baryState, 2, viList.Length)

            Dim sendContent As Byte() = GetEscape(EnumQJLEDCmd.GPS平台发送车辆ACC状态列表到LED平台, baryState)
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("GPS平台发送车辆ACC状态列表到LED平台{0}", BitConverter.ToString(sendContent)))
            End If

            itcp.Send(sendContent)

            terminalCount = 0

            Array.Resize(viList, 0)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendAccStatusListToLedServer")
        End Try
    End Sub

    ''' <summary>
    ''' Reply sent from the receive handler when an ACC-on list request arrives, before the request
    ''' event is raised.
    ''' </summary>
    Private Sub SendGetAccOnListRequestFromLedServerAck(ByVal itcp As TITCP, ByVal result As EnumQJLedResult, ByVal userName As String, ByVal isWriteLog As Boolean)
        Try
            Dim content As Byte() = GetBCDArray(userName, 8, "")
            ReDim Preserve content(content.Length)
            content(content.Length - 1) = result
            Dim sendContent As Byte() = GetEscape(EnumQJLEDCmd.LED平台发送ACCON请求的回复, content)
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("LED平台发送ACCON请求的回复{0}", BitConverter.ToString(sendContent)))
            End If

            itcp.Send(sendContent)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendGetAccOnListRequestFromLedServerAck")
        End Try
    End Sub

    ''' <summary>
    ''' Sends the same frame to every LED server. An exception on one server is logged, and the loop
    ''' goes on to the servers after it.
    ''' </summary>
    Public Sub SendDataToLedServer(ByVal b As Byte(), ByVal ledServerManager As ClassLedServerManager, ByVal isWriteLog As Boolean)
        Try
            Dim LEDServerList As List(Of ClassLedServer) = ledServerManager.GetLEDServerList
            ' The manager's idle timer removes servers under the same lock.
            SyncLock LEDServerList
                For Each Led As ClassLedServer In LEDServerList
                    Try
                        Led.ItcpLed.Send(b)
                        If isWriteLog Then My.Application.Log.WriteEntry(String.Format("GPS平台收到透传数据并发送到LED Server{0}", BitConverter.ToString(b)))
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendDataToLedServer")
                    End Try
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendDataToLedServer")
        End Try
    End Sub

    ''' <summary>
    ''' Content is the id from GetBCDArray followed by the raw data b. It is framed once, and the
    ''' same frame goes to every LED server. The buffer is sized as b plus four bytes, so it expects
    ''' a four-byte id.
    ''' </summary>
    Public Sub SendTransDataToLedServer(ByVal b As Byte(), ByVal tid As String, ByVal ledServerManager As ClassLedServerManager, ByVal isWriteLog As Boolean)
        Try
            Dim baryText As Byte() = New Byte(b.Length + 4 - 1) {}
            Dim index As Integer = 0

            Dim bary As Byte() = GetBCDArray(tid, 8, "")
            Array.Copy(bary, 0, baryText, index, bary.Length)

            index += bary.Length
            Array.Copy(b, 0, baryText, index, b.Length)

            Dim baryB As Byte() = GetEscape(EnumQJLEDCmd.GPS平台收到透传数据给LED平台, baryText)
            SendDataToLedServer(baryB, ledServerManager, isWriteLog)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendTransDataToLedServer")
        End Try
    End Sub

#Region "收到LED Server数据"

    ''' <summary>
    ''' Events raised from the receive handler; each one carries the connection the frame came in
    ''' on, so subscribers can reply on it.
    ''' </summary>
    Public Event QJLed_TransLedDataToLEDSERVERACK(ByVal o As Object, ByVal tid As String, ByVal LedData As Byte(), ByVal itcp As TITCP)
    Public Event QJLed_RecLedDataFromLedServer(ByVal o As Object, ByVal tid As String, ByVal LedData As Byte(), ByVal itcp As TITCP)
    Public Event QJLed_RecGetOnLineVehicleFromLedServer(ByVal o As Object, ByVal username As String, ByVal isAll As EnumQJLedGetOnline, ByVal itcp As TITCP)
    Public Event QJLed_RecSendOnLineVehicleToLedServerAck(ByVal o As Object, ByVal username As String, ByVal isAll As EnumQJLedGetOnline, ByVal itcp As TITCP)
    Public Event QJled_RecLoginRequestFromLedServer(ByVal o As Object, ByVal username As String, ByVal pass As String, ByVal itcp As TITCP, ByVal userNameBytes As Byte(), ByVal passBytes As Byte())
    Public Event QJled_RecHeartFromLedServer(ByVal o As Object, ByVal itcp As TITCP)
    Public Event QJled_RecGetAccOnListFromLedServer(ByVal o As Object, ByVal itcp As TITCP)

    ''' <summary>
    ''' sender is the connection object that the assembler passes back, cast to TITCP. The frame is
    ''' read as byte 0 head (skipped), byte 1 command, bytes 2 and 3 big-endian length, and content
    ''' from byte 4. The content length is the length field minus 2.
    ''' </summary>
    Private Sub pManager_RecEntirePacketLog(ByVal sender As Object, ByVal entirePakcet As Array, ByVal isWriteLog As Boolean) Handles pManager.RecEntirePacketLog
        Dim pContent As Byte()
        Try
            Dim itcp As TITCP = CType(sender, TITCP)
            Dim pByte As Byte() = CType(entirePakcet, Byte())
            Dim index As Integer = 0

            '命令
            index += 1
            Dim cmdType As EnumQJLEDCmd = pByte(index)

            '指令长度
            index += 1
            Dim totalLength As UInt16 = pByte(index)
            totalLength <<= 8
            index += 1
            totalLength += pByte(index)

            index += 1

            ' A frame whose size is not the length field plus 4 is dropped without logging.
            ' Example: an 11-byte frame with length 7 passes and yields 5 content bytes; a 12-byte
            ' frame with the same field is ignored.
            If pByte.Length <> totalLength + 4 Then
                Exit Try
            End If

            pContent = New Byte(totalLength - 2 - 1) {}
            Array.Copy(pByte, index, pContent, 0, pContent.Length)
            index += pContent.Length

            ' Commands with an empty Case are accepted and ignored. Content shorter than what a
            ' case reads makes Array.Copy throw, and the outer Catch logs it.
            Select Case cmdType
                Case EnumQJLEDCmd.LED平台申请登录回复

                Case EnumQJLEDCmd.GPS平台发送登录结果到LED平台的ACK

                Case EnumQJLEDCmd.GPS平台返回在线车辆列表给LED平台

                Case EnumQJLEDCmd.GPS平台收到透传数据给LED平台

                Case EnumQJLEDCmd.GPS平台收到透传数据给LED平台的确认
                    ' Splits the content into a 4-byte BCD id and the remaining payload. The id
                    ' array is resized to the payload length and reused as the data passed to
                    ' subscribers.
                    index = 0
                    Dim tbaryId As Byte() = New Byte(3) {}
                    Array.Copy(pContent, index, tbaryId, 0, tbaryId.Length)
                    index += tbaryId.Length
                    Dim tId As String = GetBCDStr(tbaryId, 8)
                    Array.Resize(tbaryId, pContent.Length - tbaryId.Length)
                    Array.Copy(pContent, index, tbaryId, 0, tbaryId.Length)
                    RaiseEvent QJLed_TransLedDataToLEDSERVERACK(sender, tId, tbaryId, itcp)
                Case EnumQJLEDCmd.GPS平台收到透传数据给LED平台的确认

                Case EnumQJLEDCmd.GPS平台返回在线车辆列表给LED平台的回复
                    index = 0
                    Dim username As Byte() = New Byte(3) {}
                    Array.Copy(pContent, index, username, 0, username.Length)
                    index += username.Length
                    Dim name As String = String.Empty
                    ' The name bytes are read but not decoded, so the event gets an empty name;
                    ' content byte 4 is the online selector.
                    Dim isOnline As EnumQJLedGetOnline = pContent(index)
                    RaiseEvent QJLed_RecSendOnLineVehicleToLedServerAck(sender, name, isOnline, itcp)
                Case EnumQJLEDCmd.LED平台发送ACCON请求
                    index = 0
                    Dim username As Byte() = New Byte(3) {}
                    Array.Copy(pContent, index, username, 0, username.Length)
                    ' The four name bytes are decoded as a BCD id.
                    Dim uname As String = GetBCDStr(username, 8)
                    ' The acknowledgement goes out before subscribers see the request, so it is
                    ' sent even if a handler then throws.
                    SendGetAccOnListRequestFromLedServerAck(itcp, EnumQJLedResult.成功, uname, isWriteLog)
                    RaiseEvent QJled_RecGetAccOnListFromLedServer(sender, itcp)
                Case EnumQJLEDCmd.LED平台发送ACCON请求的回复

                Case EnumQJLEDCmd.LED平台发送的心跳包
                    index = 0
                    Dim username As Byte() = New Byte(3) {}
                    Array.Copy(pContent, index, username, 0, username.Length)
                    ' Only the first four content bytes are required; with fewer, Array.Copy
                    ' throws and no event is raised. Subscribers receive just the connection.
                    RaiseEvent QJled_RecHeartFromLedServer(sender, itcp)
                Case EnumQJLEDCmd.LED平台发送透传命令给GPS
                    index = 0
                    Dim tbaryId As Byte() = New Byte(3) {}
                    Array.Copy(pContent, index, tbaryId, 0, tbaryId.Length)
                    index += tbaryId.Length
                    Dim tId As String = GetBCDStr(tbaryId, 8)
                    ' Same split as the transparent-data acknowledgement: id first, then the rest
                    ' of the content as the payload for subscribers.
                    Array.Resize(tbaryId, pContent.Length - tbaryId.Length)
                    Array.Copy(pContent, index, tbaryId, 0, tbaryId.Length)
                    RaiseEvent QJLed_RecLedDataFromLedServer(sender, tId, tbaryId, itcp)
                Case EnumQJLEDCmd.LED平台发送透传命令给GPS确认

                Case EnumQJLEDCmd.LED平台获取在线车辆列表
                    index = 0
                    Dim tbaryId As Byte() = New Byte(3) {}
                    Array.Copy(pContent, index, tbaryId, 0, tbaryId.Length)
                    index += tbaryId.Length
                    Dim tId As String = String.Empty
                    ' Content byte 4 is the online selector. It is echoed in the reply and passed
                    ' to subscribers, and the id goes out as an empty string.
                    SendRecGetOnlineFromLedServerAck(itcp, pContent(index), tId, isWriteLog)
                    RaiseEvent QJLed_RecGetOnLineVehicleFromLedServer(sender, tId, pContent(index), itcp)
                Case EnumQJLEDCmd.LED平台获取在线车辆列表的回复

                Case EnumQJLEDCmd.LED平台申请登录
                    index = 0
                    ' Login content holds a 10-byte user name and then a 10-byte password, each
                    ' decoded as GBK after RemoveEndEmptyBytes. The untrimmed 10-byte arrays are
                    ' passed too, so subscribers get the exact bytes. Fewer than 20 content bytes
                    ' makes a copy throw.
                    Dim ub As Byte() = New Byte(9) {}
                    Array.Copy(pContent, index, ub, 0, ub.Length)
                    Dim username As String = System.Text.Encoding.GetEncoding("gbk").GetString(ModulePublicFunction.RemoveEndEmptyBytes(ub))
                    Dim pb As Byte() = New Byte(9) {}
                    index += pb.Length
                    Array.Copy(pContent, index, pb, 0, pb.Length)
                    Dim pass As String = System.Text.Encoding.GetEncoding("gbk").GetString(ModulePublicFunction.RemoveEndEmptyBytes(pb))
                    RaiseEvent QJled_RecLoginRequestFromLedServer(sender, username, pass, itcp, ub, pb)
                Case EnumQJLEDCmd.LED平台申请登录回复

            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "pManager_RecEntirePacket")
        End Try
    End Sub

#End Region

End Class
