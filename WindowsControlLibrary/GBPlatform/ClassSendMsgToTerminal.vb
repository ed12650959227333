Namespace GBPlatform
''' <summary>
''' 向终端发送消息：按1000字节分包，加消息头和异或校验码，转义后以0x7E包头包尾成帧，
''' 流水号取自调用方的ClassCrcSendByte。需要确认的消息交给crcList发送并等待应答。
''' </summary>
Public Class ClassSendMsgToTerminal
    ''' <summary>
    ''' Every frame starts and ends with this byte, and any 0x7E inside the header, body or check
    ''' byte is escaped so it cannot be taken for a frame edge.
    ''' </summary>
    Private Const headFlag As Byte = &H7E
    Private Const replaceFlag As Byte = &H7D
    ''' <summary>
    ''' This is the largest body slice one sub-packet carries, so a longer body is split and each
    ''' slice gets its own header.
    ''' </summary>
    Private blockSize As UInt16 = 1000

    ''' <summary>
    ''' 平台通用应答：应答流水号2、应答ID 2、结果1
    ''' </summary>
    Public Sub SendNormalACKToTerminal(ByVal simCard As String, ByVal itcp As TITCP, ByVal crcList As ClassCrcSendByte, ByVal terminalSerialNo As UInt16, ByVal terminalCmdID As EnumGBMsgDefine, ByVal result As EnumACKResult)
        Try
            ' For example, terminal serial 0x1234 answering command 0x0200 gives 12 34 02 00,
            ' followed by the result byte.
            Dim p(0 To 4) As Byte
            p(0) = (terminalSerialNo >> 8) And &HFF
            p(1) = terminalSerialNo And &HFF
            p(2) = (terminalCmdID >> 8) And &HFF
            p(3) = terminalCmdID And &HFF
            p(4) = result
            BatchSendMsg(EnumGBMsgDefine.平台通用应答, simCard, p, itcp, crcList, EnumGBIsNeedAck.不用确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassSendMsgToTerminal_SendNormalACKToTerminal")
        End Try
    End Sub

    ''' <summary>
    ''' 提问下发：记下第一包的流水号，以便按流水号匹配提问应答
    ''' </summary>
    Public Sub BatchSendMsg(ByVal msgId As EnumGBMsgDefine, ByVal simCard As String, ByVal msgBody() As Byte, ByVal itcp As TITCP, ByVal crcList As ClassCrcSendByte, ByVal isNeedACK As EnumGBIsNeedAck, ByVal qd As ClassQuestionDownload)
        ' The overload below does the sending, and only the first sub-packet's serial is kept, so
        ' a multi-packet question is matched by its first serial.
        Dim serialNo As UInt16 = BatchSendMsg(msgId, simCard, msgBody, itcp, crcList, isNeedACK)
        If Not qd Is Nothing Then
            qd.SerialNoForAck = serialNo
        End If
    End Sub

    ''' <summary>
    ''' 返回第一包的流水号
    ''' </summary>
    Public Function BatchSendMsg(ByVal msgId As EnumGBMsgDefine, ByVal simCard As String, ByVal msgBody() As Byte, ByVal itcp As TITCP, ByVal crcList As ClassCrcSendByte, ByVal isNeedACK As EnumGBIsNeedAck) As UInt16
        Dim firstSerialNo As UInt16 = 0
        Try
            Dim isPacketSplit As IsPacketSplit = IsPacketSplit.短消息不需分包
            Dim msgBodyLength As Integer = msgBody.Length
            If msgBodyLength > blockSize Then
                isPacketSplit = IsPacketSplit.长消息需分包
            End If
            ' The sub-packet count is the quotient plus one for any remainder, and it is never
            ' below one. For example, 2500 bytes gives 2 + 1 = 3, 2000 gives 2, 1000 gives 1 and
            ' is not flagged as split, and an empty body still gives 1.
            Dim totalSubMsg As UInt16 = CUShort(msgBodyLength \ blockSize)
            If totalSubMsg = 0 Or Not (msgBodyLength Mod blockSize = 0) Then
                totalSubMsg += 1
            End If
            For i As Integer = 1 To totalSubMsg
                ' The last slice takes what is left, so for 2500 bytes slice 3 is Min(1000, 2500 -
                ' 2000) = 500 bytes. An empty body gives len 0 and an empty array, so no copy is
                ' made.
                Dim len As Integer = Math.Min(blockSize, msgBodyLength - (i - 1) * blockSize)
                Dim tmpMsg(0 To len - 1) As Byte
                If len > 0 Then
                    Array.Copy(msgBody, (i - 1) * blockSize, tmpMsg, 0, len)
                End If
                ' Each sub-packet draws a fresh serial number from crcList, so one call may use up
                ' several.
                Dim serialNo As UInt16 = crcList.GetSerialNo(tmpMsg, itcp)
                If i = 1 Then firstSerialNo = serialNo
                Dim header() As Byte = ModuleGB.BatchMsgHeadCombin(msgId, isPacketSplit, IsEncrypt.无加密, simCard, serialNo, tmpMsg.Length, totalSubMsg, i)
                Dim p() As Byte = GetEscapeBasicPacket(header, tmpMsg)
                ' Messages that need an acknowledgement go to crcList instead of being written to
                ' the link here.
                If isNeedACK = EnumGBIsNeedAck.需要确认 Then
                    crcList.Add(p, itcp, msgId)
                Else
                    itcp.Send(p)
                End If
            Next
        Catch ex As Exception
            ' A failure stops the remaining sub-packets, and the returned value is 0 if it happens
            ' before the first serial is taken.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassSendMsgToTerminal_BatchSendMsg")
        End Try
        Return firstSerialNo
    End Function

    ''' <summary>
    ''' 消息头+消息体+异或校验码，转义0x7E、0x7D后首尾加0x7E
    ''' </summary>
    Private Function GetEscapeBasicPacket(ByVal packetHeader() As Byte, ByVal packetBody() As Byte) As Byte()
        ' One extra slot at the end holds the XOR of every header and body byte.
        Dim p(0 To packetHeader.Length + packetBody.Length) As Byte
        Array.Copy(packetHeader, 0, p, 0, packetHeader.Length)
        Array.Copy(packetBody, 0, p, packetHeader.Length, packetBody.Length)
        Dim crc As Byte = 0
        For i As Integer = 0 To p.Length - 2
            crc = crc Xor p(i)
        Next
        p(p.Length - 1) = crc
        Dim s As New List(Of Byte)
        s.Add(headFlag)
        For Each b As Byte In p
            ' Escaping runs after the check byte is computed, so the check byte is escaped as
            ' well, and only the two outer 0x7E bytes stay raw. For example, 7E becomes 7D 02 and
            ' 7D becomes 7D 01.
            If b = headFlag Then
                s.Add(replaceFlag) : s.Add(2)
            ElseIf b = replaceFlag Then
                s.Add(replaceFlag) : s.Add(1)
            Else
                s.Add(b)
            End If
        Next
        s.Add(headFlag)
        Return s.ToArray()
    End Function
End Class
End Namespace
