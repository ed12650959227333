Imports System.Threading
Imports System.Runtime.CompilerServices

Namespace TELVILIN
Public Class ClassTELVILIN
    ''' <summary>
    ''' Compared with the trimmed 8-byte username field of a login request; a match marks that
    ''' connection as logged in.
    ''' </summary>
    Private loginUserName As String
    Private loginPassword As String
    ''' <summary>
    ''' Ticks every 1000 ms once constructed; BatchRec starts it again after queuing an order, and
    ''' the Elapsed handler stops it when no orders are pending.
    ''' </summary>
    Private WithEvents timeOutTimer As New Timers.Timer
    ''' <summary>
    ''' Seconds an order may stay pending before the timer answers it with a no-vehicle reply; the
    ''' constructor overwrites this default of 60.
    ''' </summary>
    Private timeOut As Integer = 60
    ''' <summary>
    ''' Next local key to try for a pending order. The allocation in BatchRec keeps keys in 0 to
    ''' 254, so they fit the Byte dzSeq parameter of recDianZhao.
    ''' </summary>
    Private dzSeq As Integer = 0
    ''' <summary>
    ''' Connections that passed login. A ConditionalWeakTable does not keep its keys alive, so an
    ''' entry disappears once its connection object is collected.
    ''' </summary>
    Private loggedIn As New ConditionalWeakTable(Of TITCP, Object)
    ''' <summary>
    ''' The timer starts here before timeOut is assigned, but its first tick comes a second later.
    ''' </summary>
    Public Sub New(ByVal username As String, ByVal password As String, ByVal tOut As Integer)
        loginUserName = username
        loginPassword = password
        With timeOutTimer
            .Interval = 1000
            .Start()
        End With
        timeOut = tOut
    End Sub
    ''' <summary>
    ''' Builds a general communication packet with a 16-byte header (magic, message id, sequence,
    ''' content length) followed by the content.
    ''' </summary>
    Private Function EscapNormalPacket(ByVal msgID As EnumMsgID, ByVal seq As Integer, ByVal packetContent As Byte()) As Byte()
        Try
            Dim respAckPacket As Byte()
            Dim counter As Integer
            Dim magicCommand As EnumMagicCommand = EnumMagicCommand.一般通讯包
            ' Sized for the four 4-byte header fields plus the content. For example, 36 content
            ' bytes give a 52-byte packet.
            ReDim respAckPacket(16 + packetContent.Length - 1)
            counter = 0
            Dim temp As Byte() = ModulePacket.ConvertInt32ToArray(magicCommand)
            Array.Copy(temp, 0, respAckPacket, counter, temp.Length)
            counter = counter + temp.Length
            temp = ModulePacket.ConvertInt32ToArray(msgID)
            Array.Copy(temp, 0, respAckPacket, counter, temp.Length)
            counter = counter + temp.Length
            temp = ModulePacket.ConvertInt32ToArray(seq)
            Array.Copy(temp, 0, respAckPacket, counter, temp.Length)
            counter = counter + temp.Length
            temp = ModulePacket.ConvertInt32ToArray(packetContent.Length)
            Array.Copy(temp, 0, respAckPacket, counter, temp.Length)
            counter = counter + temp.Length
            Array.Copy(packetContent, 0, respAckPacket, counter, packetContent.Length)
            ' A heartbeat drops the last 4 bytes. With empty content that removes the length
            ' field, leaving a 12-byte packet of magic, id and sequence.
            If msgID = EnumMsgID.心跳消息 Then
                Array.Resize(respAckPacket, respAckPacket.Length - 4)
            End If
            Return respAckPacket
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapBasicPacket")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a response packet. It is 12 bytes (magic, message id, sequence) for success, and the
    ''' failure case appends a 4-byte errorCode for 16 bytes.
    ''' </summary>
    Private Function EscapeACKPacket(ByVal msgID As EnumMsgID, ByVal seq As Integer, ByVal result As EnumErrorCode, Optional ByVal errorCode As EnumErrorCode = EnumErrorCode.成功) As Byte()
        Try
            Dim respAckPacket As Byte()
            Dim counter As Integer
            Dim magicCommand As EnumMagicCommand
            ' Only the success and query-failure results choose a magic value here.
            Select Case result
                Case EnumErrorCode.成功
                    magicCommand = EnumMagicCommand.成功响应包
                Case EnumErrorCode.查询失败
                    magicCommand = EnumMagicCommand.失败响应包
            End Select
            ReDim respAckPacket(11)
            counter = 0
            Dim temp As Byte() = ModulePacket.ConvertInt32ToArray(magicCommand)
            Array.Copy(temp, 0, respAckPacket, counter, temp.Length)
            counter = counter + temp.Length
            temp = ModulePacket.ConvertInt32ToArray(msgID)
            Array.Copy(temp, 0, respAckPacket, counter, temp.Length)
            counter = counter + temp.Length
            temp = ModulePacket.ConvertInt32ToArray(seq)
            Array.Copy(temp, 0, respAckPacket, counter, temp.Length)
            counter = counter + temp.Length
            If result = EnumErrorCode.查询失败 Then
                ' Grows the buffer to 16 bytes so the error code can follow the sequence at offset
                ' 12.
                Array.Resize(respAckPacket, respAckPacket.Length + 4)
                temp = ModulePacket.ConvertInt32ToArray(errorCode)
                Array.Copy(temp, 0, respAckPacket, counter, temp.Length)
                counter = counter + temp.Length
            End If
            Return respAckPacket
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapeACKPacket")
        End Try
        Return Nothing
    End Function

#Region "登陆"
    ''' <summary>
    ''' Sends the login reply as a general packet whose 4-byte content is the result code, echoing
    ''' the request's sequence number.
    ''' </summary>
    Public Function GetLoginResult(ByVal seq As Integer, ByVal result As EnumErrorCode) As Byte()
        Try
            Return EscapNormalPacket(EnumMsgID.登陆回应, seq, ModulePacket.ConvertInt32ToArray(result))
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
#End Region

#Region "有车点召"

    ''' <summary>
    ''' Pending orders keyed by the local dzSeq value. Hashtable.Synchronized makes single calls
    ''' thread-safe, and the multi-step sections also lock SyncRoot.
    ''' </summary>
    Private dianZhaoHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Answers a pending order with the chosen vehicle's details. dzSerialNo is the local key
    ''' handed out through recDianZhao, and unknown keys are ignored.
    ''' </summary>
    Public Sub BatchDianZhaoResult(vi As ClassVehicleInfo, dzSerialNo As Integer, terminalItcp As TITCP)
        Try
            Dim dzInfo As ClassDianZhaoInfo
            Dim result() As Byte
            If Not dianZhaoHash.ContainsKey(dzSerialNo) Then
                Exit Sub
            Else
                dzInfo = dianZhaoHash(dzSerialNo)
            End If
            Dim packetContent() As Byte

            ' The fields total 228 bytes, and each one is padded with spaces or truncated by
            ' GetBytesFix to its fixed width.
            ReDim packetContent(20 + 16 + 16 + 48 + 64 + 16 + 16 + 32 - 1)
            Dim temp() As Byte
            Dim counter As Integer


            counter = 0
            ' The 20-byte vehicle field joins the last 16 characters of TId with the last 4
            ' characters of VehicleNO.
            temp = GetBytesFix(ModulePacket.ConvertStringToArray(Right(vi.TId, 16) + Right(vi.VehicleNO, 4)), 20)
            Array.Copy(temp, 0, packetContent, counter, temp.Length)
            counter = counter + temp.Length

            temp = GetBytesFix(System.Text.Encoding.ASCII.GetBytes(dzInfo.scheduleId), 16)
            Array.Copy(temp, 0, packetContent, counter, temp.Length)
            counter = counter + temp.Length

            temp = GetBytesFix(ModulePacket.ConvertStringToArray(vi.VehicleNO), 16)
            Array.Copy(temp, 0, packetContent, counter, temp.Length)
            counter = counter + temp.Length

            temp = GetBytesFix(ModulePacket.ConvertStringToArray(vi.OwnerMobileTelephone), 48)
            Array.Copy(temp, 0, packetContent, counter, temp.Length)
            counter = counter + temp.Length

            temp = GetBytesFix(ModulePacket.ConvertStringToArray(vi.Owner), 64)
            Array.Copy(temp, 0, packetContent, counter, temp.Length)
            counter = counter + temp.Length

            temp = GetBytesFix(ModulePacket.ConvertStringToArray(vi.CarModel), 16)
            Array.Copy(temp, 0, packetContent, counter, temp.Length)
            counter = counter + temp.Length

            temp = GetBytesFix(ModulePacket.ConvertStringToArray(vi.CarColor), 16)
            Array.Copy(temp, 0, packetContent, counter, temp.Length)
            counter = counter + temp.Length

            temp = GetBytesFix(ModulePacket.ConvertStringToArray(vi.groupName), 32)
            Array.Copy(temp, 0, packetContent, counter, temp.Length)
            counter = counter + temp.Length

            ' The reply carries the requester's original sequence number (DianZhaoSerialNo), not
            ' the local key, and goes back on the connection the order arrived on.
            result = EscapNormalPacket(EnumMsgID.有车订单响应, dzInfo.DianZhaoSerialNo, packetContent)

            If result IsNot Nothing Then
                dzInfo.Itcp.Send(result)
            End If
            Dim v As String = String.Format("用户电话：{0}姓名：{1}性别：{2}", dzInfo.USERphone, dzInfo.passengerName, System.Enum.GetName(GetType(EnumSex), dzInfo.passengerSex))
            ' Passes the passenger's phone, name and sex text to handlers, with terminalItcp as
            ' the sender argument.
            RaiseEvent needSendMsgToTerminal(terminalItcp, v)
            SyncLock dianZhaoHash.SyncRoot
                ' Removing the entry keeps the timeout handler from also sending a no-vehicle
                ' reply for this order.
                dianZhaoHash.Remove(dzSerialNo)
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDianZhaoResult")
        End Try

    End Sub
    Public Event needSendMsgToTerminal(sender As Object, msg As String)
    ''' <summary>
    ''' Builds the 36-byte no-vehicle reply (20-byte tid, 16-byte order id). The sequence is only a
    ''' Byte here, so the timeout handler overwrites it afterwards with the full serial number.
    ''' </summary>
    Public Function GetDianZhaoResult(ByVal tid As String, ByVal dzSerialNo As Byte, ByVal dingDanId As String) As Byte()
        Try

            Dim packetContent() As Byte
            ReDim packetContent(20 + 16 - 1)
            Dim temp() As Byte
            Dim counter As Integer
            counter = 0
            temp = GetBytesFix(ModulePacket.ConvertStringToArray(tid), 20)
            Array.Copy(temp, 0, packetContent, counter, temp.Length)
            counter = counter + temp.Length
            temp = GetBytesFix(ModulePacket.ConvertStringToArray(dingDanId), 16)
            Array.Copy(temp, 0, packetContent, counter, temp.Length)
            counter = counter + temp.Length
            Return EscapNormalPacket(EnumMsgID.无车抢答, dzSerialNo, packetContent)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDianZhaoResult1")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Fits a byte array to exactly len bytes, padding with ASCII spaces (32) or truncating. For
    ''' example, 3 bytes with len 5 become the 3 bytes plus two spaces. A 7-byte array with len 5
    ''' keeps its first 5 bytes.
    ''' </summary>
    Public Function GetBytesFix(ByVal b() As Byte, ByVal len As Integer) As Byte()
        Try
            Dim lenb As Integer = b.Length
            If b.Length <= len Then
                ' Array.Resize hands back a resized copy in b, so the caller's own array keeps its
                ' original length.
                Array.Resize(b, len)
                For i As Integer = lenb To len - 1
                    b(i) = 32
                Next
            Else
                Array.Resize(b, len)
            End If
            Return b
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Parses one received packet and handles heartbeat, login and order requests. Exceptions,
    ''' including those from packets shorter than a branch's fixed layout, are logged together with
    ''' the packet bytes in hex.
    ''' </summary>
    Public Sub BatchRec(ByVal packet() As Byte, ByVal itcp As TITCP)
        Try
            Dim pointer As Integer = 0

            ' Packets under 12 bytes cannot hold magic, message id and sequence, so they are
            ' dropped.
            If packet.Length < 12 Then
                Exit Sub
            End If
            Dim magicCommand As EnumMagicCommand = ModulePacket.GetInt32FromByteArray(packet, pointer)
            pointer += 4
            Dim msgId As EnumMsgID = ModulePacket.GetInt32FromByteArray(packet, pointer)
            pointer += 4

            Dim seq As Integer = ModulePacket.GetInt32FromByteArray(packet, pointer)
            pointer += 4
            Select Case magicCommand
                ' Response packets from the peer need no handling.
                Case EnumMagicCommand.成功响应包
                Case EnumMagicCommand.失败响应包
                Case EnumMagicCommand.一般通讯包
                    ' Skips the 4-byte length field, so content starts at offset 16.
                    pointer = pointer + 4 '结果
                    '包内容
                    Select Case msgId
                        Case EnumMsgID.心跳消息
                            Dim b1(0) As Byte
                            Array.Resize(b1, 0)
                            ' Answers a heartbeat with a 12-byte success response that echoes its
                            ' sequence.
                            itcp.Send(EscapeACKPacket(EnumMsgID.心跳消息, seq, EnumErrorCode.成功, EnumErrorCode.成功))
                        Case EnumMsgID.登陆请求


                            Dim mqc As String = ModulePacket.GetStringFromByteArray(packet, 8, pointer)
                            pointer += 8
                            Dim mqp As String = ModulePacket.GetStringFromByteArray(packet, 8, pointer)
                            pointer += 8

                            ' Credentials are two 8-byte string fields starting at offset 16.
                            If Trim(mqc) = loginUserName And Trim(mqp) = loginPassword Then
                                loggedIn.GetValue(itcp, Function(k) New Object())
                                itcp.Send(GetLoginResult(seq, EnumErrorCode.成功))
                            Else
                                ' A failed login also revokes any earlier login on the same
                                ' connection.
                                loggedIn.Remove(itcp)
                                itcp.Send(GetLoginResult(seq, EnumErrorCode.查询失败))
                            End If
                        Case EnumMsgID.订单请求下发
                            Dim loginState As Object = Nothing
                            ' Order requests from connections that have not logged in are ignored
                            ' without a reply.
                            If Not loggedIn.TryGetValue(itcp, loginState) Then
                                Exit Sub
                            End If
                            Dim dz As New ClassDianZhaoInfo
                            With dz
                                ' The fixed part of the order is 655 bytes from offset 16, so
                                ' taxiSize is read at offset 667 and the taxi list starts at 671.
                                .scheduleId = System.Text.Encoding.ASCII.GetString(packet, pointer, 16)
                                pointer += 16

                                .useTime = ModulePacket.ConvertDateStringToDate(System.Text.Encoding.ASCII.GetString(packet, pointer, 14))
                                pointer += 14
                                .replyTime = ModulePacket.ConvertDateStringToDate(System.Text.Encoding.ASCII.GetString(packet, pointer, 14))
                                pointer += 14

                                .Signed = ModulePacket.GetInt32FromByteArray(packet, pointer)
                                pointer += 4

                                .Vip = System.Text.Encoding.ASCII.GetString(packet, pointer, 16)
                                pointer += 16

                                .CallType = ModulePacket.GetInt32FromByteArray(packet, pointer)
                                pointer += 4

                                .Level = ModulePacket.GetInt32FromByteArray(packet, pointer)
                                pointer += 4

                                .passengerStartLongitude = ModulePacket.GetInt32FromByteArray(packet, pointer)

                                pointer += 4
                                .passengerStartLatitude = ModulePacket.GetInt32FromByteArray(packet, pointer)

                                pointer += 4
                                .passengerEndLongitude = ModulePacket.GetInt32FromByteArray(packet, pointer)

                                pointer += 4
                                .passengerEndLatitude = ModulePacket.GetInt32FromByteArray(packet, pointer)

                                pointer += 4
                                .passengerStartAddress = Trim(ModulePacket.GetStringFromByteArray(packet, 128, pointer))

                                pointer += 128
                                .passengerEndAddress = Trim(ModulePacket.GetStringFromByteArray(packet, 128, pointer))
                                pointer += 128

                                .passengerName = Trim(ModulePacket.GetStringFromByteArray(packet, 32, pointer))

                                pointer += 32
                                .passengerSex = ModulePacket.GetInt32FromByteArray(packet, pointer)

                                pointer += 4
                                .USERphone = System.Text.Encoding.ASCII.GetString(packet, pointer, 15)
                                pointer += 15

                                .Boardcast = Trim(ModulePacket.GetStringFromByteArray(packet, 256, pointer))
                                pointer += 256
                                .taxiSize = ModulePacket.GetInt32FromByteArray(packet, pointer)
                                pointer += 4
                                ' Rejects a taxi count that is negative or larger than the
                                ' remaining bytes can hold. For example, a 711-byte packet has
                                ' (711 - 671) \ 20 = 2 slots, so taxiSize 3 is dropped.
                                If .taxiSize < 0 OrElse .taxiSize > (packet.Length - pointer) \ 20 Then
                                    Exit Sub
                                End If
                                Dim b(.taxiSize * 20 - 1) As Byte
                                Array.Copy(packet, pointer, b, 0, b.Length)
                                pointer += b.Length

                                Dim taxiId(.taxiSize - 1) As String
                                Dim pointerb As Integer = 0
                                For i As Integer = 0 To taxiId.Length - 1
                                    ' Each taxi entry takes 20 bytes, of which only the first 16
                                    ' characters are kept as the id.
                                    taxiId(i) = Left(System.Text.Encoding.ASCII.GetString(b, pointerb, 20), 16)
                                    pointerb += 20
                                Next
                                .taxiId = taxiId
                                ' Keeps the requester's sequence and connection so the answer or
                                ' the timeout reply can be sent back to it.
                                .DianZhaoSerialNo = seq
                                .Itcp = itcp
                                .CreateDate = Now

                            End With
                            ' Wraps the key to 0 when it reaches 255.
                            Interlocked.CompareExchange(dzSeq, 0, &HFF)
                            SyncLock dianZhaoHash.SyncRoot
                                ' Probes upward for a free key while fewer than 255 orders are
                                ' pending. With 255 pending entries the loop stops, and Add throws
                                ' on the existing key, which the catch logs.
                                Do While dianZhaoHash.ContainsKey(dzSeq) AndAlso dianZhaoHash.Count < &HFF
                                    Interlocked.Increment(dzSeq)
                                    Interlocked.CompareExchange(dzSeq, 0, &HFF)
                                Loop
                                dianZhaoHash.Add(dzSeq, dz)
                            End SyncLock


                            ' Restarts the timer in case it stopped because the table was empty.
                            timeOutTimer.Start()
                            ' Handlers receive the local key, which is the dzSerialNo that
                            ' BatchDianZhaoResult later expects.
                            RaiseEvent recDianZhao(packet, dz, itcp, dzSeq)
                            ' Advances the key so the next order starts probing from the following
                            ' number.
                            Interlocked.Increment(dzSeq)
                    End Select
            End Select

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRec" + BitConverter.ToString(packet))
        End Try
    End Sub
    Public Event recDianZhao(sender As Object, ByVal dianZhaoInfo As ClassDianZhaoInfo, itcp As TITCP, ByVal dzSeq As Byte)
    ''' <summary>
    ''' Returns the live synchronized table rather than a copy, so callers see and can change the
    ''' pending orders.
    ''' </summary>
    Public Function GetDianZhao() As Hashtable
        Return dianZhaoHash
    End Function
    ''' <summary>
    ''' Once a second, answers every order older than timeOut seconds with a no-vehicle reply and
    ''' drops it. For example, with timeOut 60 an order goes on the first tick after more than 60
    ''' whole seconds have passed.
    ''' </summary>
    Private Sub timeOutTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles timeOutTimer.Elapsed
        Try
            SyncLock dianZhaoHash.SyncRoot
                Dim h = New Hashtable()
                For Each de As DictionaryEntry In dianZhaoHash
                    ' de.Value is typed Object, so CreateDate, scheduleId, DianZhaoSerialNo and
                    ' Itcp are reached through late binding.
                    If DateDiff(DateInterval.Second, CDate(de.Value.CreateDate), Now) > timeOut Then
                        Dim r() As Byte = GetDianZhaoResult(0, 0, de.Value.scheduleId)
                        If r IsNot Nothing Then
                            ' Overwrites bytes 8 to 11 (the header sequence) with the requester's
                            ' full Integer serial number, which the Byte parameter of
                            ' GetDianZhaoResult could not carry.
                            Array.Copy(ModulePacket.ConvertInt32ToArray(de.Value.DianZhaoSerialNo), 0, r, 8, 4)
                            de.Value.Itcp.Send(r)
                        End If
                        ' Expired keys are gathered first, because removing from a Hashtable while
                        ' enumerating it throws.
                        h.Add(de.Key, de.Value)
                    End If
                Next
                For Each de As DictionaryEntry In h
                    dianZhaoHash.Remove(de.Key)
                Next
                If dianZhaoHash.Count = 0 Then
                    ' Stops ticking while nothing is pending, and BatchRec starts the timer again
                    ' on the next order.
                    timeOutTimer.Stop()
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "timeOutTimer_Elapsed")
        End Try

    End Sub
#End Region
End Class
''' <summary>
''' Holds one parsed order request together with the connection and sequence needed to answer it.
''' CreateDate drives the timeout check.
''' </summary>
Public Class ClassDianZhaoInfo
    Public Property CreateDate As DateTime = Nothing
    ''' <summary>
    ''' Replaced by the receiving connection in BatchRec, so the default instance is only used if an
    ''' object is built elsewhere.
    ''' </summary>
    Public Property Itcp As TITCP = New TITCP("TELVILINInfo")
    Public Property DianZhaoSerialNo As Integer
    Public Property scheduleId As String
    Public Property useTime As DateTime = Nothing
    Public Property replyTime As DateTime
    Public Property Signed As EnumErrorCode
    Public Property Vip As String
    Public Property CallType As EnumCallType
    Public Property Level As Integer
    Public Property passengerStartLongitude As Integer
    Public Property passengerStartLatitude As Integer
    Public Property passengerEndLongitude As Integer
    Public Property passengerEndLatitude As Integer
    Public Property passengerStartAddress As String
    Public Property passengerEndAddress As String
    Public Property passengerName As String
    Public Property passengerSex As EnumSex
    Public Property USERphone As String
    Public Property Boardcast As String
    Public Property taxiSize As Integer
    ''' <summary>
    ''' Holds the String array of taxi ids taken from the request, each cut to 16 characters.
    ''' </summary>
    Public Property taxiId As Array
End Class
End Namespace
