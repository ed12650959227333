' 处理整包粘包
Namespace SolnetroProtocol
''' <summary>
''' Splits a received byte buffer that may hold several packets joined together. Each packet starts
''' with the flag byte and is either basicLen or extendLen bytes long, and each one found is handed
''' out through an event.
''' </summary>
Public Class ClassBatchEntirePacket
    ' 事件：分离一包
    Public Event recEntirePacket(ByVal sender As Object, ByVal entirePacket() As Byte, ByVal flag As Byte, ByVal itcp As TITCP)
    Public Event recHQEntirePacket(ByVal sender As Object, ByVal entirePacket() As Byte, ByVal flag As Byte, ByVal itcp As TITCP)

    ' 长度
    Dim basicLen As Integer = 32 '8 + 24
    ''' <summary>
    ''' The two packet lengths the splitter recognises, both counted from the flag byte.
    ''' </summary>
    Dim extendLen As Integer = 46 '8 + 38

    ' 分离数据包
    Public Sub BatchEntirePacket(ByVal myrecBytes() As Byte, ByVal flag As Byte, ByVal itcp As TITCP)
        Try
            ' A buffer shorter than basicLen raises nothing. No bytes are kept between calls, so a
            ' short buffer is never joined with the next one.
            If myrecBytes.Length >= basicLen Then
                Dim startIndex As Integer
                ' Any bytes before the first flag byte are skipped.
                startIndex = GetFlagPos24(myrecBytes, 0, flag)
                If startIndex = -1 Then
                    ' 未找到包头
                    Exit Sub
                Else
                    ' Fewer than basicLen bytes from the flag onward means nothing is raised.
                    If startIndex + basicLen <= myrecBytes.Length Then
                        ' 还有包可分
                        If myrecBytes.Length > startIndex + basicLen Then
                            ' 还有更多的数据
                            If startIndex + extendLen = myrecBytes.Length Then
                                ' Exactly extendLen bytes from the flag to the end are taken as
                                ' one extended packet. Example: flag at 0 in a 46-byte buffer
                                ' gives one 46-byte packet.
                                Dim newpack(extendLen - 1) As Byte
                                Array.Copy(myrecBytes, startIndex, newpack, 0, newpack.Length)
                                ' The sender argument is the whole incoming buffer, not this
                                ' object.
                                RaiseEvent recEntirePacket(myrecBytes, newpack, flag, itcp)
                                startIndex = startIndex + extendLen
                                If myrecBytes.Length > startIndex Then
                                    ' Array.Resize allocates a new array, so the packet already
                                    ' passed to the handlers is not overwritten by the remainder.
                                    Array.Resize(newpack, myrecBytes.Length - startIndex)
                                    Array.Copy(myrecBytes, startIndex, newpack, 0, newpack.Length)
                                    ' Recursion handles the rest of the buffer, one call per
                                    ' packet, so call depth grows with the number of joined
                                    ' packets.
                                    BatchEntirePacket(newpack, flag, itcp)
                                End If
                            Else
                                ' Otherwise the length is chosen by where the next flag sits. A
                                ' flag right after basicLen bytes means a basic packet. Example:
                                ' flags at 0 and 32 in a 64-byte buffer give a 32-byte packet,
                                ' then recursion on the other 32 bytes.
                                If myrecBytes(startIndex + basicLen) = flag Then
                                    Dim newpack(basicLen - 1) As Byte
                                    Array.Copy(myrecBytes, startIndex, newpack, 0, newpack.Length)
                                    RaiseEvent recEntirePacket(myrecBytes, newpack, flag, itcp)
                                    startIndex = startIndex + basicLen
                                    If myrecBytes.Length > startIndex Then
                                        Array.Resize(newpack, myrecBytes.Length - startIndex)
                                        Array.Copy(myrecBytes, startIndex, newpack, 0, newpack.Length)
                                        BatchEntirePacket(newpack, flag, itcp)
                                    End If

                                Else
                                    ' A flag right after extendLen bytes means an extended packet.
                                    ' The bounds test runs first because AndAlso stops before the
                                    ' index is read.
                                    If startIndex + extendLen < myrecBytes.Length AndAlso myrecBytes(startIndex + extendLen) = flag Then
                                        Dim newpack(extendLen - 1) As Byte
                                        Array.Copy(myrecBytes, startIndex, newpack, 0, newpack.Length)
                                        RaiseEvent recEntirePacket(myrecBytes, newpack, flag, itcp)
                                        startIndex = startIndex + extendLen
                                        If myrecBytes.Length > startIndex Then
                                            Array.Resize(newpack, myrecBytes.Length - startIndex)
                                            Array.Copy(myrecBytes, startIndex, newpack, 0, newpack.Length)
                                            BatchEntirePacket(newpack, flag, itcp)
                                        End If
                                    Else
                                        ' Neither position holds a flag, so a basic packet is
                                        ' assumed. The remainder is not split further: it is
                                        ' raised whole as recHQEntirePacket only when its first
                                        ' byte is &H2A, and is otherwise dropped.
                                        Dim newpack(basicLen - 1) As Byte
                                        Array.Copy(myrecBytes, startIndex, newpack, 0, newpack.Length)
                                        RaiseEvent recEntirePacket(myrecBytes, newpack, flag, itcp)
                                        startIndex = startIndex + basicLen
                                        If myrecBytes.Length > startIndex Then
                                            Array.Resize(newpack, myrecBytes.Length - startIndex)
                                            Array.Copy(myrecBytes, startIndex, newpack, 0, newpack.Length)
                                            If newpack(0) = &H2A Then
                                                RaiseEvent recHQEntirePacket(myrecBytes, newpack, flag, itcp)
                                            End If
                                        End If
                                    End If

                                End If
                            End If


                        Else
                            ' 无更多数据
                            Dim newpack(basicLen - 1) As Byte
                            ' Reached when exactly basicLen bytes remain from the flag, so this is
                            ' the last packet in the buffer.
                            Array.Copy(myrecBytes, startIndex, newpack, 0, newpack.Length)
                            RaiseEvent recEntirePacket(myrecBytes, newpack, flag, itcp)
                            startIndex = startIndex + basicLen
                            If myrecBytes.Length > startIndex Then
                                Array.Resize(newpack, myrecBytes.Length - startIndex)
                                Array.Copy(myrecBytes, startIndex, newpack, 0, newpack.Length)
                                BatchEntirePacket(newpack, flag, itcp)
                            End If
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            ' Handlers run inside RaiseEvent, so an exception thrown by a handler also lands here
            ' and stops the splitting of any remaining bytes.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchEntirePacket")
        End Try
    End Sub

    ''' <summary>
    ''' Scans forward from startIndex and returns the index of the first byte equal to flag. It
    ''' returns -1 when no such byte exists, when startIndex is at or past the end, or when an
    ''' exception occurs, such as a null buffer.
    ''' </summary>
    Public Function GetFlagPos24(ByVal myrecBytes() As Byte, ByVal startIndex As Integer, ByVal flag As Byte) As Integer
        Try
            Dim i As Integer
            i = startIndex
            While i < myrecBytes.Length
                If myrecBytes(i) = flag Then
                    Return i
                End If
                i = i + 1
            End While
        Catch ex As Exception
        End Try
        Return -1
    End Function
End Class
End Namespace
