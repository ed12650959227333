' Splits raw bytes received from a connection into whole packets and hands each one to subscribers
' through RecEntirePacket or RecEntirePacketLog. Three splitters find the header with
' GetArrayIndex and then cut the packet using a big-endian two-byte length field, each reading
' that field at its own offset. BatchEntirePacket instead cuts from the header to the next end
' marker. Each splitter calls itself on the bytes after the cut, so one read can raise several
' events. Only the MC8000 splitter keeps an unfinished packet between calls, so calls on one
' instance must come in arrival order and not overlap. Exceptions are caught and dropped
' throughout, so failing input raises no event and no error.
Imports System.Runtime.InteropServices.Marshal
Public Class ClassBatchEntirePacket
    Public Event RecEntirePacket(ByVal sender As Object, ByVal entirePakcet As System.Array)
    Public Event RecEntirePacketLog(ByVal sender As Object, ByVal entirePakcet As System.Array, ByVal isWriteLog As Boolean)
    ''' <summary>
    ''' Every splitter indexes from the first match of this marker; it is set only by a constructor.
    ''' </summary>
    Dim PacketHeader As Byte()
    ''' <summary>
    ''' Only BatchEntirePacket uses the end marker; the length-based splitters ignore it.
    ''' </summary>
    Dim PacketEnd As Byte()
    ' A packet that BatchEntirePacketForMC8000 finds cut off at the end of one read waits here and
    ' goes in front of the next read. ClassMC8000 gives each channel its own instance.
    Dim remainBytes As Byte() = New Byte() {}


    ''' <summary>
    ''' 短连接不使用该构造函数
    ''' </summary>
    ''' <param name="pHeader"></param>
    ''' <param name="pEnd"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal pHeader As System.Array, ByVal pEnd As System.Array)

        Try
            ' PacketHeader is assigned second, so a failed cast of either argument leaves it
            ' Nothing, and then no splitter raises any event.
            PacketEnd = CType(pEnd, Byte())
            PacketHeader = CType(pHeader, Byte())
        Catch ex As Exception

        End Try
    End Sub

    Public Sub New(ByVal pHeader As String, ByVal pEnd As String)
        Try
            ' Encoding.Default is the system ANSI code page, so for non-ASCII text the marker
            ' bytes depend on the machine's settings.
            PacketEnd = System.Text.Encoding.Default.GetBytes(pEnd)
            PacketHeader = System.Text.Encoding.Default.GetBytes(pHeader)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 拼成整包
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BatchEntirePacketForMC8000(ByVal packet As System.Array, ByVal itcp As TITCP)
        ' If the buffer ends before the length field or the declared packet, the packet from its
        ' header on is kept in remainBytes for the next read.
        Try
            ' Bytes held back by the previous call are put in front and then cleared. If no header
            ' is found below, these combined bytes are dropped.
            packet = remainBytes.Concat(CType(packet, Byte())).ToArray()
            remainBytes = New Byte() {}
            Dim pkStartIndex = GetArrayIndex(CType(packet, Byte()), PacketHeader, 0)
            If pkStartIndex = -1 Then
                Exit Sub
            End If
            Dim indexForward As Integer = pkStartIndex
            indexForward += PacketHeader.Length
            If packet.Length < indexForward + 2 Then
                remainBytes = CType(packet, Byte()).Skip(pkStartIndex).ToArray()
                Exit Sub
            End If

            ' The length is big-endian, high byte first. With a two-byte header at index 0 and
            ' length bytes 00 0A, indexForward is 4, endIndex is 4+10-1-4 = 9, and the packet
            ' raised is 10 bytes, header and length field included.
            Dim pkLenth As UShort = packet(indexForward)
            pkLenth = pkLenth << 8
            indexForward += 1
            pkLenth += packet(indexForward)
            indexForward += 1
            Dim endIndex As Integer = indexForward + pkLenth - 1 - 4
            If endIndex >= packet.Length Then
                remainBytes = CType(packet, Byte()).Skip(pkStartIndex).ToArray()
                Exit Sub
            End If
            Dim p As Byte() = New Byte(endIndex - pkStartIndex + 1 - 1) {}
            Array.Copy(packet, pkStartIndex, p, 0, p.Length)
            RaiseEvent RecEntirePacket(itcp, p)
            ' Bytes after endIndex go back through this method, so each packet in one read raises
            ' its own event. For a 25-byte buffer with endIndex 9, p2 holds 14 bytes starting at
            ' index 10.
            If packet.Length > endIndex + 1 Then
                Dim p2 As Byte() = New Byte(packet.Length - endIndex - 2 + 1 - 1) {}
                Array.Copy(packet, endIndex + 1, p2, 0, p2.Length)
                BatchEntirePacketForMC8000(p2, itcp)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 拼成整包
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BatchEntirePacketForQJLed(ByVal packet As System.Array, ByVal itcp As TITCP, ByVal isWriteLog As Boolean)
        Try
            ' Nothing is carried over here: on a truncated packet the length read or Array.Copy
            ' throws, the Catch swallows it, and those bytes are lost.
            Dim pkStartIndex = GetArrayIndex(CType(packet, Byte()), PacketHeader, 0)
            If pkStartIndex = -1 Then
                Exit Sub
            End If
            ' The length field is read two bytes past the header start, whatever
            ' PacketHeader.Length is.
            Dim indexForward As Integer = pkStartIndex
            indexForward += 1
            indexForward += 1

            Dim pkLenth As UShort = packet(indexForward)
            pkLenth = pkLenth << 8
            indexForward += 1
            pkLenth += packet(indexForward)
            indexForward += 1
            ' The packet is four leading bytes plus the declared length. A start of 0 with length
            ' 6 gives endIndex 9 and a 10-byte packet.
            Dim endIndex As Integer = indexForward + pkLenth - 1
            Dim p As Byte() = New Byte(endIndex - pkStartIndex + 1 - 1) {}
            Array.Copy(packet, pkStartIndex, p, 0, p.Length)
            ' isWriteLog passes unchanged to subscribers and to each recursive call.
            RaiseEvent RecEntirePacketLog(itcp, p, isWriteLog)
            If packet.Length > endIndex + 1 Then
                Dim p2 As Byte() = New Byte(packet.Length - endIndex - 2 + 1 - 1) {}
                Array.Copy(packet, endIndex + 1, p2, 0, p2.Length)
                BatchEntirePacketForQJLed(p2, itcp, isWriteLog)
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' 拼成整包
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BatchEntirePacketForTordaTor(ByVal packet As System.Array, ByVal itcp As TITCP)
        Try
            Dim pkStartIndex = GetArrayIndex(CType(packet, Byte()), PacketHeader, 0)
            If pkStartIndex = -1 Then
                Exit Sub
            End If
            ' One byte between the header and the length field is skipped.
            Dim indexForward As Integer = pkStartIndex
            indexForward += PacketHeader.Length
            indexForward += 1

            Dim pkLenth As UShort = packet(indexForward)
            pkLenth = pkLenth << 8
            indexForward += 1
            pkLenth += packet(indexForward)
            indexForward += 1
            ' Two bytes follow the declared payload. With a two-byte header at 0 and a length of 5
            ' at indexes 3 and 4, indexForward is 5, endIndex is 11, and the packet is 12 bytes
            ' (2+1+2+5+2).
            Dim endIndex As Integer = indexForward + 1 + pkLenth + 1 - 1
            Dim p As Byte() = New Byte(endIndex - pkStartIndex + 1 - 1) {}
            Array.Copy(packet, pkStartIndex, p, 0, p.Length)
            RaiseEvent RecEntirePacket(itcp, p)
            If packet.Length > endIndex + 1 Then
                Dim p2 As Byte() = New Byte(packet.Length - endIndex - 2 + 1 - 1) {}
                Array.Copy(packet, endIndex + 1, p2, 0, p2.Length)
                BatchEntirePacketForTordaTor(p2, itcp)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 拼成整包
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BatchEntirePacket(ByVal packet As Byte(), Optional ByVal transAction As Object = Nothing)
        Try
            If packet.Length = 0 Then Exit Sub
            Dim phStartIndex As Integer = GetArrayIndex(packet, PacketHeader, 0)
            ' The end marker is searched for only after the header, so header bytes are never
            ' taken as the end.
            Dim pkEndIndex As Integer = GetArrayIndex(packet, PacketEnd, phStartIndex + PacketHeader.Length)


            If phStartIndex = -1 Then Exit Sub
            If pkEndIndex = -1 Then Exit Sub
            If pkEndIndex < phStartIndex Then Exit Sub
            ' A later header decides the branch. With none, only the first header-to-end span is
            ' raised and any bytes after the end marker are discarded. A packet without its end
            ' marker is dropped, since nothing is kept between calls.
            Dim pkLastHeadIndex As Integer = GetArrayIndex(packet, PacketHeader, pkEndIndex)
            If pkLastHeadIndex = -1 Then
                Dim p As Byte() = New Byte(pkEndIndex + PacketEnd.Length - 1 - phStartIndex + 1 - 1) {}
                Array.Copy(packet, phStartIndex, p, 0, p.Length)
                RaiseEvent RecEntirePacket(transAction, p)

            Else
                Dim p1 As Byte() = New Byte(packet.Length - pkEndIndex - 2 + 1 - 1) {}
                Array.Resize(p1, packet.Length - pkEndIndex - PacketEnd.Length)
                Array.Copy(packet, pkEndIndex + PacketEnd.Length, p1, 0, p1.Length)

                ' The length runs from the header through the last byte of the end marker. A
                ' header at 0 and a two-byte end marker at 5 give a 7-byte packet.
                Dim p As Byte() = New Byte(pkEndIndex - phStartIndex - 1 + PacketEnd.Length + 1 - 1) {}
                Array.Copy(packet, phStartIndex, p, 0, p.Length)
                RaiseEvent RecEntirePacket(transAction, p)

                ' The bytes after the end marker, which hold the later header, are split by a
                ' recursive call.
                If packet.Length > pkEndIndex + PacketEnd.Length Then
                    Dim p2 As Byte() = New Byte(packet.Length - pkEndIndex - PacketEnd.Length - 1 + 1 - 1) {}
                    Array.Copy(packet, pkEndIndex + PacketEnd.Length, p2, 0, p2.Length)
                    BatchEntirePacket(p2, transAction)
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' 在字节数组中查找子数组出现的开始位置
    ''' </summary>
    ''' <param name="packet">数据字节数组</param>
    ''' <param name="ph">字节数组</param>
    ''' <param name="startIndex">开始搜寻ph在数组中出现的起始位置。封包起始时必须为0</param>
    ''' <returns>返回数组中出现的位置, 返回 -1 表示没有找到匹配或封包不完整</returns>
    ''' <remarks></remarks>
    Public Function GetArrayIndex(ByVal packet As Byte(), ByVal ph As Byte(), ByVal startIndex As Integer) As Integer
        Try
            ' An empty pattern or an empty packet both return 0, so callers see a match at index 0
            ' even though no bytes were compared.
            If ph.Length = 0 Then
                Return 0
            End If
            If packet.Length = 0 Then
                Return 0
            End If
            If startIndex >= packet.Length Then
                Return -1
            End If
            ' Array.IndexOf finds a candidate by its first byte, and IsContainsArray checks the
            ' rest. For packet 01 02 01 03 and pattern 01 03, the candidate at 0 fails, the search
            ' restarts at 1, and 2 is returned.
            Dim startPosition As Integer = Array.IndexOf(packet, ph(0), startIndex)
            If startPosition = -1 Then
                Return -1
            End If
            If IsContainsArray(packet, ph, startPosition) Then
                Return startPosition
            End If
            ' Recursion continues only while a full pattern could still fit after the candidate,
            ' and each false candidate adds one call level.
            If startPosition + ph.Length <= packet.Length Then
                Return GetArrayIndex(packet, ph, startPosition + 1)
            End If
        Catch ex As Exception

        End Try
        ' A negative startIndex makes Array.IndexOf throw, which also ends here with -1.
        Return -1

    End Function

    Public Function IsContainsArray(ByVal packet As Byte(), ByVal ph As Byte(), ByVal startIndex As Integer) As Boolean
        Try
            Dim loct As Integer = 0
            ' A position past the end of packet counts as no match, and an empty ph matches at
            ' once.
            While loct < ph.Length
                If startIndex + loct < packet.Length Then
                    If Not packet(startIndex + loct) = ph(loct) Then
                        Return False
                    End If
                Else
                    Return False
                End If
                loct += 1
            End While
            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function

End Class

''' <summary>
'''     Led传输信息的结构,操作数据传输亦有所不同
''' </summary>
''' <remarks></remarks>
<System.Serializable()> _
Public Structure StruLedTransInfo

    ''' <summary>
    ''' 每笔传输的事务编号
    ''' </summary>
    ''' <remarks></remarks>
    Public tid As String

    ''' <summary>
    ''' 软件版本号
    ''' </summary>
    ''' <remarks></remarks>
    Public vsn As Integer

    ''' <summary>
    ''' 在数据库中对应的数据id
    ''' </summary>
    ''' <remarks></remarks>
    Public data As Byte()

    ''' <summary>
    ''' 传输对象
    ''' </summary>
    ''' <remarks></remarks>
    Public itcp As TITCP

    ''' <summary>
    ''' 命令
    ''' </summary>
    ''' <remarks></remarks>
    Public command As Short

    ''' <summary>
    ''' 二级命令
    ''' </summary>
    ''' <remarks></remarks>
    Public subCmd As Short
    ''' <summary>
    ''' 命令序列号
    ''' </summary>
    ''' <remarks></remarks>
    Public cmdSn As Integer

    ''' <summary>
    ''' 此数据的传送失败次数
    ''' </summary>
    ''' <remarks></remarks>
    Public tryCount As Integer

    ''' <summary>
    ''' 命令名称
    ''' </summary>
    ''' <remarks></remarks>
    Public cmdName As String
    ''' <summary>
    ''' data is written as dash-separated hex pairs by BitConverter, or as an empty last field when
    ''' it is Nothing. itcp, cmdSn, tryCount and cmdName are left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return tid & "," & vsn & "," & command & "," & subCmd & "," & If(data Is Nothing, "", BitConverter.ToString(data))
    End Function
End Structure
