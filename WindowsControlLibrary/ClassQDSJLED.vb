' Builds command frames for an LED display and sends them through a TITCP connection. Each public
' sender packs a payload and passes it to Escape, which wraps it in header, command, length,
' checksum and tail bytes. Errors are logged, not thrown, and nothing is sent when framing fails.
Imports System.Text

Public Class ClassQDSJLED
    ''' <summary>
    ''' Only each member's name reaches the wire, as the ASCII code of its uppercased letter; the
    ''' numeric values are never written.
    ''' </summary>
    Private Enum EnumQDSJLEDCmd As Byte
        R = 0
        S
        D
        P
        T
        A
        I
        K
        W
        Q
        Z
        H
        V
    End Enum
    Public Enum EnumLedMsgType
        无
        立即信息
        一般信息
        公司类信息
        公众类信息
        报警类信息
    End Enum
    Public Enum EnumLEDOpenClose As Byte
        开启LED屏 = 0
        关闭LED屏 = 1
    End Enum
    Public Sub SendMsgCmd(ByVal msgBoxNo As UInt32, ByVal msgType As EnumLedMsgType, ByVal msg As String, ByVal itcp As TITCP)
        Try
            Dim data() As Byte = Encoding.ASCII.GetBytes(msg)
            ' Payload is 4 bytes for the box number, one type byte, the ASCII message and a zero
            ' terminator; message "AB" gives 8 bytes and a 15-byte frame.
            Dim fulldata(5 + data.Length + 1 - 1) As Byte
            Dim index = 0
            Dim temp = GetFixedArray(Hex(msgBoxNo), 4)
            Array.Copy(temp, 0, fulldata, index, temp.Length)
            index += temp.Length
            fulldata(index) = CByte(msgType)
            index += 1
            Array.Copy(data, 0, fulldata, index, data.Length)
            index += data.Length
            fulldata(index) = &H0
            Dim tdata = Escape(2, fulldata, EnumQDSJLEDCmd.S)
            If tdata IsNot Nothing Then
                itcp.Send(tdata)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendMsgCmd")
        End Try
    End Sub
    Public Sub SendLedOpenClose(ByVal itcp As TITCP, ByVal oc As EnumLEDOpenClose)
        Try
            Dim data(0) As Byte
            data(0) = oc
            ' One payload byte with a one-byte length field gives a 7-byte frame.
            Dim tdata = Escape(1, data, EnumQDSJLEDCmd.R)
            If tdata IsNot Nothing Then
                itcp.Send(tdata)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendLedOpenClose")
        End Try
    End Sub
    Private Function Escape(ByVal lenLen As Byte, ByVal data() As Byte, ByVal cmd As EnumQDSJLEDCmd) As Array
        Try
            ' Size is 2 header bytes, 1 command, lenLen length bytes, the data, 1 checksum and 1
            ' tail.
            Dim fulldata(4 + lenLen + data.Length + 1 - 1) As Byte
            Dim index = 0
            '头
            fulldata(index) = &H26
            index += 1
            fulldata(index) = &H26
            index += 1
            fulldata(index) = Asc(System.Enum.GetName(GetType(EnumQDSJLEDCmd), cmd).ToUpper())
            index += 1
            Dim tlen(lenLen - 1) As Byte
            Select Case lenLen '只可能是一个或两个字节的长度
                Case 1
                    ' The length field counts the whole frame; a frame over 255 bytes fails this
                    ' conversion, so Nothing is returned.
                    tlen(0) = fulldata.Length
                Case 2
                    ' High byte first: 15 becomes 00 0F.
                    tlen(0) = (fulldata.Length >> 8) And &HFF
                    tlen(1) = (fulldata.Length) And &HFF
            End Select
            '长度
            Array.Copy(tlen, 0, fulldata, index, tlen.Length)
            index += tlen.Length
            '数据
            Array.Copy(data, 0, fulldata, index, data.Length)
            index += data.Length
            '获取校验数据
            Dim tempdata(fulldata.Length - 2 - 2 - 1) As Byte
            Array.Copy(fulldata, 2, tempdata, 0, tempdata.Length)
            '校验
            fulldata(index) = GetXorCrcLastIsCrc(tempdata)
            index += 1
            '尾
            fulldata(index) = &H26
            Return fulldata
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Escape")
        End Try
        Return Nothing
    End Function
End Class
