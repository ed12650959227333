' Decodes location packets received over UDP and builds the packets sent back, turning decoded
' records into ClassLocInfo objects for listeners. BatchUdpLocInfo checks the 0xAA start byte and
' switches on the type byte. A type 1 packet is cut out by its length field and passed to
' BatchEntirePacket, which raises recEntirePacket once per record. A type 2 request raises
' recLocRequest with the sender's ip and port so a handler can reply. Errors are logged, not
' thrown.
Imports System.Threading.Thread
Imports System.Management

Imports System.Data.SqlClient

Public Class ClassBatchUdpLocinfo

    Public Event recEntirePacket(ByVal o As Object, ByVal locInfo As ClassLocInfo)

    Public Event recLocRequest(ByVal o As Object, ByVal locInfo As ClassLocInfo, ByVal ip As String, ByVal port As Integer)
    ''' <summary>
    ''' Builds a 12-byte reply: 0xAA, 1, 9, the result code, then longitude and latitude scaled by
    ''' 1,000,000 into four bytes each, so 121.5 becomes 121500000. CUInt rounds and throws on a
    ''' negative coordinate; that is logged and Nothing is returned.
    ''' </summary>
    Public Function GetSendResultBytes(ByVal hasResult As EnumAddrResult, ByVal lng As Double, ByVal lat As Double) As Byte()
        Try
            Dim rtn(11) As Byte
            Dim x As Byte
            Dim bt() As Byte

            x = 0

            rtn(x) = &HAA
            x += 1
            rtn(x) = 1
            x += 1
            rtn(x) = 9
            x += 1

            rtn(x) = hasResult
            x += 1

            bt = ConvertInt32ToArray(CUInt(lng * 1000000))
            Array.Copy(bt, 0, rtn, x, bt.Length)
            x += bt.Length

            bt = ConvertInt32ToArray(CUInt(lat * 1000000))
            Array.Copy(bt, 0, rtn, x, bt.Length)

            Return rtn
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendResultBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a 10-byte type 2 request: 0xAA, 2, 6, the value 460 in two bytes, a zero byte, then
    ''' cell and mac in two bytes each. BatchUdpLocInfo reads these offsets back, so cell lands in
    ''' ILocSub and mac in ILocCell.
    ''' </summary>
    Public Function GetSendBytes(ByVal cell As Short, ByVal mac As Short) As Byte()

        Dim rtn(9) As Byte
        Dim x As Integer
        Dim bt() As Byte

        x = 0

        rtn(x) = &HAA
        x += 1
        rtn(x) = 2
        x += 1
        rtn(x) = 6
        x += 1

        bt = ConvertShortToArray(460)
        Array.Copy(bt, 0, rtn, x, bt.Length)
        x += bt.Length

        rtn(x) = 0
        x += 1

        bt = ConvertShortToArray(cell)
        Array.Copy(bt, 0, rtn, x, bt.Length)
        x += bt.Length

        bt = ConvertShortToArray(mac)
        Array.Copy(bt, 0, rtn, x, bt.Length)
        x += bt.Length

        Return rtn

    End Function
    Public Sub BatchUdpLocInfo(ByVal recBytes As Byte(), ByVal ip As String, ByVal port As Integer)
        Try
            If Not recBytes(0) = &HAA Then
                Return
            Else

                Dim index As Integer = 2

                Select Case recBytes(1)
                    Case &H1
                        ' The whole packet spans 2 + length bytes starting at offset 0, so a
                        ' length of 30 covers bytes 0 to 31, including the length field itself.
                        Dim entirePacketLength As UInt16 = GetShortFromByteArray(recBytes, index)
                        ' A buffer holding fewer than 2 + length bytes is dropped, so a truncated
                        ' packet is never decoded.
                        If Not recBytes.Length >= entirePacketLength + index Then Return

                        index += 2
                        Dim entirePacket(2 + entirePacketLength - 1) As Byte
                        Array.Copy(recBytes, 0, entirePacket, 0, entirePacket.Length)

                        index += entirePacketLength
                        BatchEntirePacket(entirePacket, ip, port)

                        ' Any bytes after the first packet are decoded recursively as another
                        ' packet, so one datagram can carry several; an empty remainder ends the
                        ' recursion.
                        Dim subRecBytes(recBytes.Length - entirePacket.Length - 1) As Byte
                        Array.Copy(recBytes, entirePacket.Length, subRecBytes, 0, subRecBytes.Length)
                        If subRecBytes.Length > 0 Then BatchUdpLocInfo(subRecBytes, ip, port)
                    Case &H2
                        ' Type 2 layout: offset 2 type, 3-4 MCC, 5 channel, 6-7 sub, 8-9 cell.
                        Dim locType As Byte = recBytes(index)
                        index += 1

                        Dim mcc As Integer = GetShortFromByteArray(recBytes, index)
                        index += 2
                        Dim channel As Byte = recBytes(index)
                        index += 1
                        Dim irbs_sub As UInt16 = GetShortFromByteArray(recBytes, index)
                        index += 2
                        Dim irbs As UInt16 = GetShortFromByteArray(recBytes, index)
                        index += 2
                        Dim q As New ClassLocInfo
                        With q
                            .mnc = channel
                            .CurrentTime = Now
                            .ILocCell = irbs
                            .ILocSub = irbs_sub
                            .LocOpr = EnumLocOpr.查询基站信息
                            .MCC = mcc
                        End With
                        RaiseEvent recLocRequest(recBytes, q, ip, port)
                    Case Else
                        My.Application.Log.WriteEntry("收到未知数据：" & BitConverter.ToString(recBytes))
                End Select

            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchUdpLocInfo")
        End Try
    End Sub


    ''' <summary>
    ''' Header: offsets 2-3 length, 4 record count, 5-6 MCC, 7 channel. Fixed 12-byte records
    ''' follow, so record m begins at 8 + 12m. A count of zero raises no event. A record running
    ''' past the buffer is logged, and events already raised stay raised.
    ''' </summary>
    Public Sub BatchEntirePacket(ByVal entirePacket As Byte(), ByVal ip As String, ByVal port As Integer)
        Try
            '桶报文，传入长度等于recpacket的length-4,
            Dim index As Integer = 2
            Dim entirePacketLength As Integer = GetShortFromByteArray(entirePacket, index)

            index += 2
            Dim lacCount As Byte = entirePacket(index)
            index += 1
            Dim mcc As UInt16 = GetShortFromByteArray(entirePacket, index)
            index += 2
            Dim channel As EnumChinaTelcom = entirePacket(index)
            index += 1
            Dim sectorCount As Int32 = 0

            For m = 0 To lacCount - 1
                Dim irbs_sub As UInt16 = GetShortFromByteArray(entirePacket, index)
                index += 2
                Dim irbs As UInt16 = GetShortFromByteArray(entirePacket, index)
                index += 2
                ' Coordinates come as millionths of a degree, so 31230000 gives 31.23.
                Dim lat As Single = GetInt32FromByteArray(entirePacket, index) / 1000000
                index += 4
                Dim lon As Single = GetInt32FromByteArray(entirePacket, index) / 1000000
                index += 4



                Dim q As New ClassLocInfo
                With q
                    .mnc = channel
                    .CurrentTime = Now
                    .ILocCell = irbs
                    .ILocSub = irbs_sub
                    .Lat = lat
                    .Lng = lon
                    .LocOpr = EnumLocOpr.无
                    .MCC = mcc
                End With


                RaiseEvent recEntirePacket(entirePacket, q)


            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchEntirePacket")
        End Try

    End Sub

End Class
