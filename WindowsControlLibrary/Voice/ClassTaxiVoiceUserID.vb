' Keeps the in-memory voice state of one user account: talk channels keyed by Byte channel ID, the
' latest GPS position of each terminal, and taxi-call voice recordings keyed by a UInt16 call
' index. BatchEndUpLoadVoice queues an uploaded call and BatchFirstVoice broadcasts it. For 文本叫车终端
' and 普通热线 calls only segment 0 goes out, and each terminal acknowledgement drives
' BatchSendNextVoice to send the next segment, until an end notice. Queued calls advance when
' delaySendTimer sees the head's time window expire or when BatchSendQueueOnAck fires. Driver bids
' enter a three-second window per call through SetCallVoiceAcked, after which DoCallDelay picks
' one winner, raises success and failure notices as events and purges the call from the send
' queue. Speak, barge-in and listen requests route voice through the channel objects, and
' listeners are always served through channel 0.
Imports System.Xml.Linq
Imports System.Data.SqlClient
Imports System.Text
Imports WindowsControlLibrary.Mapx

Namespace Voice

''' <summary>
''' One instance serves one user account, whose UserId also acts as its company ID. The shared
''' tables are mostly Hashtable.Synchronized wrappers, so each single Hashtable call is locked, but
''' a check followed by an add, or a For Each over a table, is not locked as a whole. sendQueue is
''' guarded separately by sendQueueLock.
''' </summary>
<Serializable()> _
Public Class ClassTaxiVoiceUserID

    ''' <summary>
    ''' Zones are loaded per user by InitZones. Every position update in the GPS overload of
    ''' ChannelUpdate is passed to BatchZoneJudge. The manager is also handed to each channel when
    ''' SendVoiceMsgToAll broadcasts a call.
    ''' </summary>
    Dim zonesTerminalsManager As New ClassZonesTerminalsManager
    ''' <summary>
    ''' Reloads the zones for this user from dbStr. Only the GPS constructor loads them otherwise,
    ''' so an instance built with the short constructor needs this call for InitZones to run at all.
    ''' </summary>
    Public Sub ReinitZonesTerminals(ByVal dbStr As String)
        zonesTerminalsManager.InitZones(dbStr, Me.UserId)
    End Sub
    ''' <summary>
    ''' Maps a terminal ID to its latest ClassSendMsg position. Each update replaces an entry whole,
    ''' and this class never removes entries. GetVehicleListInDistance reads a clone, while
    ''' SendVoiceMsgToAll hands the live table to the channels.
    ''' </summary>
    Dim positionHash As Hashtable = Hashtable.Synchronized(New Hashtable())

    ''' <summary>
    ''' Copies the current values into a new list, in the Hashtable's internal order rather than
    ''' arrival order.
    ''' </summary>
    Public Function GetPositionList() As List(Of ClassSendMsg)
        Return positionHash.Values.Cast(Of ClassSendMsg)().ToList()
    End Function
    ''' <summary>
    ''' Concatenates each position's ToShortStr with no separator between entries, in table order.
    ''' </summary>
    Public Function GetPositionListStr() As String
        Dim sb As New StringBuilder()
        For Each csm As ClassSendMsg In positionHash.Values

            sb.Append(csm.ToShortStr)
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Returns Nothing for an unknown terminal ID, since the Hashtable indexer does not throw on a
    ''' missing key.
    ''' </summary>
    Public Function GetPosition(ByVal tid As String) As ClassSendMsg
        Return positionHash(tid)
    End Function

    ''' <summary>
    ''' 批量接车语音发送,用于用户端接车的回复,client端设计为接到5条发一个确认,所以确认包中包含单号,起始条数和必须的数据
    ''' </summary>
    ''' <param name="writeFile"></param>
    ''' <param name="srcIndex"></param>
    ''' <param name="tid"></param>
    ''' <param name="channelID"></param>
    ''' <param name="data"></param>
    ''' <param name="isSingleTest"></param>
    ''' <param name="emptyData"></param>
    ''' <param name="itcp"></param>
    ''' <param name="voiceMsgIndex"></param>
    ''' <param name="callSrc"></param>
    ''' <remarks></remarks>
    Public Sub BatchSendNextVoice(ByVal writeFile As Boolean, ByVal srcIndex As UInt16, ByVal tid As String, ByVal channelID As Byte, ByVal data() As Byte, ByVal isSingleTest As Boolean, ByVal emptyData() As Byte, ByVal itcp As TITCP, ByVal voiceMsgIndex As UInt16, ByVal callSrc As Byte)
        ' Handles a terminal's acknowledgement of segment voiceMsgIndex by sending segment
        ' voiceMsgIndex + 1 to that terminal alone, or an end-of-send notice once the last segment
        ' has been acknowledged. Example: a call with 5 segments (0 to 4). An ack for 2 sends
        ' segment 3. An ack for 4 finds 5 < 5 false, so it sends the end notice and marks the call
        ' IsSendOver. A missing call, a Nothing list or an empty list each get a 失败_叫车语音不存在 ack
        ' carrying emptyData.
        Try
            Dim cvc As ClassTaxiCallVoiceChannel = Me.GetCallVoice(srcIndex)
            If Not cvc Is Nothing Then
                Dim index As Integer = 0
                If Not cvc.CallVoiceData Is Nothing Then
                    If cvc.CallVoiceData.Count > 0 Then
                        'As the big data supports 65535 lists, UInt16 replaces Byte.
                        If voiceMsgIndex + 1 < cvc.CallVoiceData.Count Then
                            Dim tmpData() As Byte = cvc.CallVoiceData(voiceMsgIndex + 1)
                            ' Packet layout: byte 0 is callSrc as passed in, then the converted
                            ' cvc.CallIndex, then the one-byte segment number, then the segment
                            ' bytes. The four spare bytes fit that header only when
                            ' ConvertShortToArray yields two bytes.
                            Dim voiceData(4 + tmpData.Length - 1) As Byte
                            voiceData(index) = callSrc
                            index += 1
                            Dim buf() As Byte = ConvertShortToArray(cvc.CallIndex)
                            Array.Copy(buf, 0, voiceData, index, buf.Length)
                            index += buf.Length

                            voiceData(index) = voiceMsgIndex + 1
                            index += 1

                            Array.Copy(tmpData, 0, voiceData, index, tmpData.Length)

                            ' tid is both source and destination, so SendVoiceMsgToSingle delivers
                            ' through channel channelID to the acknowledging terminal only. The
                            ' send is refused while that tid is barging in, and its result is not
                            ' checked here.
                            SendVoiceMsgToSingle(tid, channelID, voiceData, isSingleTest, writeFile, data, EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.成功, itcp, tid)
                            If writeFile Then
                                My.Application.Log.WriteEntry(String.Format("叫车语音下发,tid:{0}, channelID:{1}, voiceMsgIndex:{2},收到确认:{3}", tid, channelID, voiceMsgIndex + 1, voiceMsgIndex))
                            End If
                        Else
                            'End send 
                            Dim emptyData1(2) As Byte
                            ' The end notice is sized for callSrc plus a two-byte converted
                            ' srcIndex. srcIndex is the key the call was found under, so for calls
                            ' made by AddCallVoice it equals cvc.CallIndex.
                            emptyData1(index) = callSrc
                            index += 1
                            Dim buf() As Byte = ConvertShortToArray(srcIndex)
                            Array.Copy(buf, 0, emptyData1, index, buf.Length)
                            SendAckCmd(EnumVoiceCmd.叫车语音下发结束, EnumVoiceCmdResult.成功, emptyData1, itcp, writeFile, tid)
                            ' IsSendOver stays True once set. BatchFirstVoice sets it the same way
                            ' for the sources that are sent without voice segments.
                            If cvc.IsSendOver = False Then cvc.IsSendOver = True
                            If writeFile Then
                                My.Application.Log.WriteEntry(String.Format("叫车语音下发结束,tid:{0}, channelID:{1},收到确认:{2}", tid, channelID, voiceMsgIndex))
                            End If
                        End If


                    Else
                        SendAckCmd(EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                    End If
                Else
                    SendAckCmd(EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                End If

            Else
                SendAckCmd(EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
            End If
        Catch ex As Exception
            ' Any exception, including one thrown while sending, is only logged, and no failure
            ' ack reaches the terminal in that case.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchSendNextVoice1")
        End Try
    End Sub

    ''' <summary>
    ''' BatchFirstVoice raises this with the outcome of a broadcast attempt: success with the call's
    ''' full voice data from GetVoiceEntireData, or 失败_叫车语音不存在 with emptyData. UserId is passed as
    ''' companyID. When a timer started the broadcast, handlers run on the timer thread while
    ''' sendQueueLock is held.
    ''' </summary>
    Public Event TaxiCallVoiceRcvEnd(ByVal o As Object, ByVal phoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal callChannel As Byte, ByVal result As EnumVoiceCmdResult, ByVal callId As UInt16, ByVal companyID As String, ByVal callData() As Byte, ByVal dbSn As Integer)

    ''' <summary>
    ''' Fires every three seconds while started, because AutoReset is on by default.
    ''' BatchEndUpLoadVoice starts it when a request meets a non-empty queue. It is stopped when
    ''' delaySendTimer_Elapsed or BatchSendQueueOnAckTimer finds the queue empty.
    ''' </summary>
    Private WithEvents delaySendTimer As New Timers.Timer(3000)
    ''' <summary>
    ''' Holds calls waiting for broadcast, in upload order. The head is treated as the call being
    ''' broadcast: the timers drop it and then pass the new head to BatchFirstVoice.
    ''' </summary>
    Private sendQueue As New Queue(Of ClassDelaySendPara)
    ' sendQueue is replaced when a call is awarded, so every use of it locks this object instead.
    Private sendQueueLock As New Object

    ''' <summary>
    ''' Snapshot of the arguments given to BatchEndUpLoadVoice, kept so BatchFirstVoice can later be
    ''' called with them unchanged. sendDate marks the start of the entry's time window. It is
    ''' either the creation time or, for an entry queued behind others, a time pushed past the
    ''' previous entry's expected broadcast length.
    ''' </summary>
    Private Class ClassDelaySendPara
        Public Overrides Function ToString() As String
            With Me
                Return String.Format("callChannel:{0}, callSrc:{1},channelID:{2}, phoneNum:{3}, srcIndex:{4}, tid:{5}", .callChannel, .callSrc, .channelID, .phoneNum, .srcIndex, .tid)
            End With
        End Function
        Public Property depLat As Double
        Public Property depLng As Double
        ''' <summary>
        ''' BatchEndUpLoadVoice replaces this with the caller's manager, so the instance created
        ''' here only serves as a default.
        ''' </summary>
        Public Property companyInfoManager As New ClassTaxiCompanyInfoManager
        Public Property dbsn As Integer
        ''' <summary>
        ''' Evaluated when the object is created. BatchEndUpLoadVoice may move it later.
        ''' </summary>
        Public Property sendDate As Date = Now
        Public Property writeFile As Boolean
        Public Property srcIndex As UInt16
        Public Property tid As String
        Public Property channelID As Byte
        Public Property data As Byte()
        Public Property isSingleTest As Boolean
        Public Property emptyData As Byte()
        Public Property itcp As TITCP
        Public Property gbSendCache As ClassTaxiVoiceSendCache
        Public Property phoneNum As String
        Public Property callSrc As EnumAccessDeviceType
        Public Property callChannel As Byte
    End Class
    ''' <summary>
    ''' Queues an uploaded call for broadcast. It returns True only when the queue was empty and the
    ''' entry became the head, and it does not start delaySendTimer in that case. False means the
    ''' request is waiting or was not queued at all. If the same phone number is already queued, the
    ''' new request is discarded and only the timer is started. Any exception also gives False.
    ''' </summary>
    Public Function BatchEndUpLoadVoice(ByVal writeFile As Boolean, ByVal srcIndex As UInt16, ByVal tid As String, ByVal channelID As Byte, ByVal voiceData() As Byte, ByVal isSingleTest As Boolean, ByVal emptyData() As Byte, ByVal itcp As TITCP, ByVal gbSendCache As ClassTaxiVoiceSendCache, ByVal phoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal callChannel As Byte, ByVal dbSn As Integer, ByVal depLng As Double, ByVal depLat As Double, ByVal companyInfoManager As ClassTaxiCompanyInfoManager) As Boolean
        Try
            '放在发送队列
            Dim csp As New ClassDelaySendPara
            With csp
                .callChannel = callChannel
                .callSrc = callSrc
                .channelID = channelID
                .data = voiceData
                .emptyData = emptyData
                .gbSendCache = gbSendCache
                .isSingleTest = isSingleTest
                .itcp = itcp
                .phoneNum = phoneNum
                .srcIndex = srcIndex
                .tid = tid
                .writeFile = writeFile
                .dbsn = dbSn
                .depLat = depLat
                .depLng = depLng
                .companyInfoManager = companyInfoManager
            End With
            ' The emptiness check, the duplicate search and the enqueue all run under one lock, so
            ' a timer cannot dequeue between them.
            SyncLock sendQueueLock
                ' With an empty queue the request becomes the head at once, and sendDate stays at
                ' its creation time.
                If sendQueue.Count = 0 Then
                    sendQueue.Enqueue(csp)
                    Return True
                End If
                ' Phone numbers are compared as strings with =. A second upload from an already
                ' queued number is dropped rather than merged.
                Dim ContainsPhoneNum As ClassDelaySendPara = IsContainsPhoneNum(phoneNum)
                If Not ContainsPhoneNum Is Nothing Then

                    delaySendTimer.Start()
                Else

                    Dim tmpArr As ClassDelaySendPara() = sendQueue.ToArray
                    If tmpArr.Length > 0 Then
                        ' The last queued entry sets the start. The new entry's sendDate is pushed
                        ' past that entry's expected broadcast length, which is measured from that
                        ' entry's own segment count.
                        Dim pre As ClassDelaySendPara = tmpArr(tmpArr.Length - 1)

                        Dim cvc As ClassTaxiCallVoiceChannel = Me.GetCallVoice(pre.srcIndex)
                        ' The delay rule follows the previous entry's source, not the source of
                        ' the new request.
                        Select Case pre.callSrc

                            Case EnumAccessDeviceType.车载台, EnumAccessDeviceType.正式热线, EnumAccessDeviceType.网络电话, EnumAccessDeviceType.微信叫车
                                If Not cvc Is Nothing Then
                                    ' For the 车载台, 正式热线, 网络电话 and 微信叫车 sources the delay is one
                                    ' second per eight segments, rounded down, plus five. Example:
                                    ' a previous call with 20 segments and sendDate 10:00:00 gives
                                    ' 20 \ 8 + 5 = 7, so the new entry starts at 10:00:07.
                                    csp.sendDate = DateAdd(DateInterval.Second, (cvc.CallVoiceData.Count \ 8) + 5, pre.sendDate)
                                Else
                                    ' When the previous call is gone, sendDate keeps its creation
                                    ' time and the entry is still queued.
                                    My.Application.Log.WriteEntry(String.Format("文本叫车cvc is nothing "))
                                End If
                            Case Else

                                If Not cvc Is Nothing Then
                                    If Not cvc.CallVoiceData Is Nothing Then
                                        ' Other sources get three seconds per segment plus five,
                                        ' the same window delaySendTimer_Elapsed applies to 文本叫车终端
                                        ' and 普通热线 heads. Example: 4 segments and a previous
                                        ' sendDate of 10:00:00 give 10:00:17.
                                        csp.sendDate = DateAdd(DateInterval.Second, (cvc.CallVoiceData.Count * 3) + 5, pre.sendDate)
                                    Else
                                        My.Application.Log.WriteEntry(String.Format("cvc.CallVoiceData is nothing"))
                                    End If

                                Else
                                    My.Application.Log.WriteEntry(String.Format("cvc is nothing "))
                                End If

                        End Select

                    Else
                        My.Application.Log.WriteEntry(String.Format("tmpArr.len=0 "))
                    End If

                    ' The entry goes to the tail, and the timer is started so the head's window
                    ' gets checked.
                    sendQueue.Enqueue(csp)
                    delaySendTimer.Start()
                    Return False
                End If
            End SyncLock

            ' Reached after the duplicate-phone branch, which leaves the SyncLock without
            ' returning.
            Return False
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, String.Format("BatchEndUpLoadVoice,srcIndex:{0}, tid:{1}, channelID:{2}, voiceData:{3}, phoneNum:{4}, callSrc:{5}, callChannel:{6},stackTrace:{7}", srcIndex, tid, channelID, BitConverter.ToString(voiceData), phoneNum, callSrc, callChannel, ex.StackTrace))
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Scans a snapshot in queue order for the first entry with this phone number and returns
    ''' Nothing if none matches. The only caller holds sendQueueLock.
    ''' </summary>
    Private Function IsContainsPhoneNum(ByVal callPhone As String) As ClassDelaySendPara
        Dim tmpArr As ClassDelaySendPara() = sendQueue.ToArray
        For Each csp As ClassDelaySendPara In tmpArr
            If csp.phoneNum = callPhone Then
                Return csp
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Each tick checks only the head. Once its window has passed, the head is dequeued and the
    ''' next entry, if any, is broadcast at once by BatchFirstVoice while the lock is still held.
    ''' SyncLock is reentrant, so BatchFirstVoice can take sendQueueLock again on the same thread,
    ''' which it does to drop a 车载台-type head after sending it.
    ''' </summary>
    Private Sub delaySendTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles delaySendTimer.Elapsed
        Try
            SyncLock sendQueueLock
                If sendQueue.Count > 0 Then
                    ' Peek leaves the head queued, and it is dequeued only when its window has
                    ' passed.
                    Dim csp As ClassDelaySendPara = sendQueue.Peek

                    Select Case csp.callSrc

                        Case EnumAccessDeviceType.文本叫车终端, EnumAccessDeviceType.普通热线
                            Dim cvc As ClassTaxiCallVoiceChannel = Me.GetCallVoice(csp.srcIndex)
                            ' For these sources the head's window is three seconds per voice
                            ' segment plus five, counted from its sendDate. Example: with 4
                            ' segments the head is dropped once more than 17 seconds have passed. A head
                            ' whose call was removed is dropped at once.
                            If cvc Is Nothing OrElse DateDiff(DateInterval.Second, csp.sendDate, Now) > cvc.CallVoiceData.Count * 3 + 5 Then

                                sendQueue.Dequeue()

                                If sendQueue.Count > 0 Then
                                    Dim pcsp = sendQueue.Peek
                                    If Not pcsp Is Nothing Then
                                        With pcsp
                                            BatchFirstVoice(.writeFile, .srcIndex, .tid, .channelID, .data, .isSingleTest, .emptyData, .itcp, .gbSendCache, .phoneNum, .callSrc, .callChannel, .dbsn, .depLng, .depLat, .companyInfoManager)
                                        End With

                                    Else
                                        ' A Nothing entry at the head is discarded without
                                        ' broadcasting anything.
                                        sendQueue.Dequeue()
                                    End If
                                Else
                                End If
                            Else
                            End If
                        Case EnumAccessDeviceType.车载台, EnumAccessDeviceType.正式热线, EnumAccessDeviceType.网络电话, EnumAccessDeviceType.微信叫车
                            ' These sources get a flat window regardless of segment count.
                            ' Example: an entry with sendDate 10:00:00 stays until a tick sees
                            ' more than 60 whole seconds, at 10:01:01 or later.
                            If DateDiff(DateInterval.Second, csp.sendDate, Now) > 60 Then
                                sendQueue.Dequeue()

                                If sendQueue.Count > 0 Then
                                    Dim pcsp = sendQueue.Peek
                                    If Not pcsp Is Nothing Then
                                        With pcsp
                                            BatchFirstVoice(.writeFile, .srcIndex, .tid, .channelID, .data, .isSingleTest, .emptyData, .itcp, .gbSendCache, .phoneNum, .callSrc, .callChannel, .dbsn, .depLng, .depLat, .companyInfoManager)
                                        End With

                                    Else
                                        sendQueue.Dequeue()
                                    End If
                                Else
                                End If
                            Else
                            End If
                        ' Any other callSrc leaves the head in place. The timer keeps ticking on
                        ' it until BatchSendQueueOnAckTimer or BatchDoCallDelaySub removes it.
                        Case Else
                            '不可能搜索到
                    End Select

                Else
                    ' An empty queue stops the timer, and only BatchEndUpLoadVoice starts it
                    ' again.
                    delaySendTimer.Stop()
                End If
            End SyncLock

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "delaySendTimer_Elapsed " + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the delay between an acknowledgement and advancing the queue. BatchSendQueueOnAck
    ''' starts it, and each run stops it first, so one start gives one run.
    ''' </summary>
    Private WithEvents ackQueueTimer As New Timers.Timer(5000)


    Public Sub BatchSendQueueOnAck()
        ackQueueTimer.Start()
    End Sub
    Private Sub ackQueueTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles ackQueueTimer.Elapsed
        BatchSendQueueOnAckTimer()
    End Sub
    ''' <summary>
    ''' Drops the head and broadcasts the next entry, but only while the head's call still exists in
    ''' callVoiceHash. If the call was removed, the head stays where it is. It can also be called
    ''' directly to advance without the five-second wait.
    ''' </summary>
    Public Sub BatchSendQueueOnAckTimer()
        Try
            ackQueueTimer.Stop()
            SyncLock sendQueueLock
                If sendQueue.Count > 0 Then
                    Dim csp As ClassDelaySendPara = sendQueue.Peek
                    ' Unlike the delaySendTimer path, no time window is checked here: an existing
                    ' call is enough for the head to be dropped.
                    Dim cvc As ClassTaxiCallVoiceChannel = Me.GetCallVoice(csp.srcIndex)
                    If Not cvc Is Nothing Then

                        sendQueue.Dequeue()
                        If sendQueue.Count > 0 Then
                            Dim pcsp As ClassDelaySendPara = sendQueue.Peek
                            If Not pcsp Is Nothing Then
                                With pcsp
                                    BatchFirstVoice(.writeFile, .srcIndex, .tid, .channelID, .data, .isSingleTest, .emptyData, .itcp, .gbSendCache, .phoneNum, .callSrc, .callChannel, .dbsn, .depLng, .depLat, .companyInfoManager)
                                End With

                            Else
                                sendQueue.Dequeue()
                            End If
                        Else
                            My.Application.Log.WriteEntry("sendQueue 为空：")
                        End If


                    End If

                Else
                    ' With nothing queued, the periodic head check is stopped as well.
                    delaySendTimer.Stop()
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchSendQueueOnAck " + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' 批量群发叫车语音,用于自动抢单,客户端收到立刻自动回复标准确认序列号0515,不需二次确认,根据设计,在发送收到确认序列号后立刻调用本接口,故source ID自动生成为0
    ''' </summary>
    ''' <param name="srcIndex"></param>
    ''' <param name="tid"></param>
    ''' <param name="channelID"></param>
    ''' <param name="srcData"></param>
    ''' <param name="isSingleTest"></param>
    ''' <param name="emptyData"></param>
    ''' <param name="itcp"></param>
    ''' <remarks></remarks>
    Public Sub BatchFirstVoice(ByVal writeFile As Boolean, ByVal srcIndex As UInt16, ByVal tid As String, ByVal channelID As Byte, ByVal srcData() As Byte, ByVal isSingleTest As Boolean, ByVal emptyData() As Byte, ByVal itcp As TITCP, ByVal gbSendCache As ClassTaxiVoiceSendCache, ByVal phoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal callChannel As Byte, ByVal dbSn As Integer, ByVal depLng As Double, ByVal depLat As Double, ByVal companyInfoManager As ClassTaxiCompanyInfoManager)
        ' Starts the broadcast of call srcIndex in one of two ways chosen by callSrc, then raises
        ' TaxiCallVoiceRcvEnd. For 文本叫车终端 and 普通热线, segment 0 goes to every channel except
        ' channelID, terminals acknowledge it, and BatchSendNextVoice takes over from there. The
        ' four other listed sources send srcData once to nearby vehicles. Any other callSrc sends
        ' nothing and raises no event. A missing call gets a 结束上传接车语音确认 failure ack and the
        ' failure event.
        Try
            Dim cvc As ClassTaxiCallVoiceChannel = Me.GetCallVoice(srcIndex)
            If Not cvc Is Nothing Then
                Dim index As Integer = 0
                Select Case callSrc

                    Case EnumAccessDeviceType.文本叫车终端, EnumAccessDeviceType.普通热线
                        If Not cvc.CallVoiceData Is Nothing Then

                            If cvc.CallVoiceData.Count > 0 Then

                                Dim tmpData() As Byte = cvc.CallVoiceData(0)
                                ' Set before the send is attempted, so it marks that segment 0 was
                                ' handed to the broadcast.
                                cvc.isBeginSend = True
                                ' Uses the same header as BatchSendNextVoice, except that byte 0
                                ' is the stored cvc.CallSrc and the segment number is 0.
                                Dim voiceData(4 + tmpData.Length - 1) As Byte
                                voiceData(index) = cvc.CallSrc

                                index += 1
                                Dim buf() As Byte = ConvertShortToArray(cvc.CallIndex)
                                Array.Copy(buf, 0, voiceData, index, buf.Length)
                                index += buf.Length

                                voiceData(index) = 0
                                index += 1

                                Array.Copy(tmpData, 0, voiceData, index, tmpData.Length)

                                ' An empty tid list is passed here, unlike the nearby-vehicle list
                                ' in the other branch. If tid is barging in, the broadcast returns
                                ' 失败_当前有人在强插, and the success event below is raised regardless of
                                ' that result.
                                SendVoiceMsgToAll(tid, channelID, voiceData, isSingleTest, writeFile, srcData, EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.成功, gbSendCache, New List(Of String), companyInfoManager, cvc)
                                RaiseEvent TaxiCallVoiceRcvEnd(srcData, phoneNum, callSrc, callChannel, EnumVoiceCmdResult.成功, srcIndex, Me.UserId, cvc.GetVoiceEntireData, dbSn)
                                If writeFile Then
                                    My.Application.Log.WriteEntry("叫车语音下发,成功:0")
                                End If

                            Else
                                SendAckCmd(EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                                RaiseEvent TaxiCallVoiceRcvEnd(srcData, phoneNum, callSrc, callChannel, EnumVoiceCmdResult.失败_叫车语音不存在, srcIndex, Me.UserId, emptyData, dbSn)
                                If writeFile Then
                                    My.Application.Log.WriteEntry("结束上传接车语音确认,失败_叫车语音不存在3")
                                End If
                            End If
                        Else
                            ' A Nothing list is answered with the 结束上传接车语音确认 command, while an
                            ' empty list above uses 叫车语音下发.
                            SendAckCmd(EnumVoiceCmd.结束上传接车语音确认, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                            RaiseEvent TaxiCallVoiceRcvEnd(srcData, phoneNum, callSrc, callChannel, EnumVoiceCmdResult.失败_叫车语音不存在, srcIndex, Me.UserId, emptyData, dbSn)
                            If writeFile Then
                                My.Application.Log.WriteEntry("结束上传接车语音确认,失败_叫车语音不存在2")
                            End If
                        End If
                    Case EnumAccessDeviceType.车载台, EnumAccessDeviceType.正式热线, EnumAccessDeviceType.网络电话, EnumAccessDeviceType.微信叫车
                        My.Application.Log.WriteEntry(CByte(callSrc) & "叫车下发,开始:0")
                        ' These sources send srcData as one 非语音叫车下发 message to the vehicles found
                        ' by GetVehicleListNearby, not as voice segments. That is why the call is
                        ' marked as fully sent straight away.
                        Dim result As List(Of String) = GetVehicleListNearby(depLng, depLat)
                        ' srcData serves both as the payload and as the source data.
                        SendVoiceMsgToAll(tid, channelID, srcData, isSingleTest, writeFile, srcData, EnumVoiceCmd.非语音叫车下发, EnumVoiceCmdResult.成功, gbSendCache, result, companyInfoManager, cvc)
                        If cvc.IsSendOver = False Then cvc.IsSendOver = True
                        RaiseEvent TaxiCallVoiceRcvEnd(srcData, phoneNum, callSrc, callChannel, EnumVoiceCmdResult.成功, srcIndex, Me.UserId, cvc.GetVoiceEntireData, dbSn)
                        ' The call is dequeued only if it is the current head. An entry for it
                        ' further back is left in place.
                        SyncLock sendQueueLock
                            Dim csp As ClassDelaySendPara = sendQueue.Peek

                            If Not csp Is Nothing Then
                                If csp.srcIndex = srcIndex Then

                                    sendQueue.Dequeue()
                                End If

                            End If
                        End SyncLock

                End Select
            Else
                ' For a missing call no nearby vehicles are looked up and the queue is not
                ' touched.
                SendAckCmd(EnumVoiceCmd.结束上传接车语音确认, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                RaiseEvent TaxiCallVoiceRcvEnd(srcData, phoneNum, callSrc, callChannel, EnumVoiceCmdResult.失败_叫车语音不存在, srcIndex, Me.UserId, emptyData, dbSn)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchFirstVoice")
        End Try
    End Sub
    ''' <summary>
    ''' 获取附近的车辆
    ''' </summary>
    ''' <param name="depLng"></param>
    ''' <param name="depLat"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVehicleListNearby(ByVal depLng As Double, ByVal depLat As Double) As List(Of String)
        ' Widens the search radius in steps of 1, 2, 3 and 6, in the units GetDistance returns,
        ' around the departure point after DeCorrectLngLat has been applied. It stops at the first
        ' radius holding at least ten vehicles. Example: 4 vehicles within 1 and 12 within 2
        ' returns the 12. If radius 6 holds only 7, those 7 are returned. Each step rescans the
        ' whole position table, and an exception gives an empty list.
        Try


            Dim res As New List(Of String)
            DeCorrectLngLat(EnumIsGoogleMap.notGoogleSate, depLng, depLat)
            res = GetVehicleListInDistance(depLng, depLat, 1)
            If res.Count >= 10 Then
                Return res
            End If


            res = GetVehicleListInDistance(depLng, depLat, 2)
            If res.Count >= 10 Then
                Return res
            End If

            res = GetVehicleListInDistance(depLng, depLat, 3)
            If res.Count >= 10 Then
                Return res
            End If

            res = GetVehicleListInDistance(depLng, depLat, 6)
            Return res
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListNearby")
        End Try
        Return New List(Of String)
    End Function
    Public Function GetVehicleListInDistance(ByVal depLng As Double, ByVal depLat As Double, ByVal distance As Double) As List(Of String)
        Dim res As New List(Of String)
        Try
            ' Iterates over a shallow copy, so concurrent ChannelUpdate calls cannot change the
            ' table while it is enumerated.
            Dim tmpPositionHash As Hashtable = positionHash.Clone()

            For Each csm As ClassSendMsg In tmpPositionHash.Values
                ' Only high-precision GPS fixes count, so other entries never appear in the
                ' result. The boundary is included (<=).
                If csm.IsValideGpsInfo = EnumIsValideGps.高精度 Then
                    Dim myDistance As Double = GetDistance(depLng, depLat, csm.MyRecLongtitude, csm.MyRecLatitude)
                    If myDistance <= distance Then
                        ' Terminal IDs are returned in the copy's table order, not sorted by
                        ' distance.
                        res.Add(csm.MyTerminalID)
                    End If

                Else
                    'invaldate gps no in list
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListInDistance")
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Holds the last issued call index. GetNextCallIndex advances it, and init or SetCallIndex can
    ''' restore it.
    ''' </summary>
    Dim callIndex As UInt16 = 0

    Public Function GetCallIndex() As UInt16
        Return callIndex
    End Function
    Public Sub SetCallIndex(ByVal ci As UInt16)
        callIndex = ci
    End Sub
    Public Sub init(ByVal cIndex As UInt16)
        Me.callIndex = cIndex
    End Sub
    ''' <summary>
    ''' Wraps before the top of the UInt16 range. Above 65530 it resets to 0 and then increments, so
    ''' issued indexes run from 1 to 65531 and 0 is never issued. Example: 65530 becomes 65531, and
    ''' the next call sees 65531 &gt; 65530 and returns 1.
    ''' </summary>
    Private Function GetNextCallIndex() As UInt16
        If callIndex > UInt16.MaxValue - 5 Then
            callIndex = 0
        End If
        callIndex += 1
        Return callIndex
    End Function
    ''' <summary>
    ''' Maps a call index, boxed as UInt16, to its ClassTaxiCallVoiceChannel. Lookups must use
    ''' UInt16 keys, because a boxed Integer with the same value does not equal a boxed UInt16 and
    ''' would miss.
    ''' </summary>
    Dim callVoiceHash As Hashtable = Hashtable.Synchronized(New Hashtable())

    Public Function GetCallVoiceHashCount() As Integer
        Return callVoiceHash.Count
    End Function
    Public Function GetCallVoice(ByVal callIndex As UInt16) As ClassTaxiCallVoiceChannel
        ' Returns Nothing for an unknown or removed index.
        Return callVoiceHash(callIndex)
    End Function

    ''' <summary>
    ''' Creates a call under the next index and returns that index. The new channel's
    ''' userCallAckEvent is routed through userCallAck, so subscribers listen to this object only.
    ''' Removing the handler before adding it keeps it to one subscription. Hashtable.Add throws if
    ''' the index is still in use, which can happen after the counter wraps while old calls remain.
    ''' </summary>
    Public Function AddCallVoice(ByVal phoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal srcChannel As Byte, ByVal userID As String, ByVal pressKey As Integer) As UInt16
        Dim ci As UInt16 = GetNextCallIndex()
        Dim cvc As New ClassTaxiCallVoiceChannel(userID)
        RemoveHandler cvc.userCallAckEvent, AddressOf userCallAck
        AddHandler cvc.userCallAckEvent, AddressOf userCallAck
        With cvc
            .CallIndex = ci
            .callPhoneNum = phoneNum
            .CallSrc = callSrc
            .Channel = srcChannel
            .pressKey = pressKey
        End With

        callVoiceHash.Add(ci, cvc)
        Return ci
    End Function
    ''' <summary>
    ''' Detaches the ack handler before dropping the call. An unknown index finds Nothing, and
    ''' Remove then does nothing.
    ''' </summary>
    Public Sub RemoveCallVoice(ByVal callID As UInt16)
        Try
            Dim cvc As ClassTaxiCallVoiceChannel = callVoiceHash(callID)
            If Not cvc Is Nothing Then
                RemoveHandler cvc.userCallAckEvent, AddressOf userCallAck

            End If
            callVoiceHash.Remove(callID)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveCallVoice")
        End Try
    End Sub
    ''' <summary>
    ''' Re-raises a call channel's acknowledgement unchanged, keeping the channel as sender.
    ''' </summary>
    Public Sub userCallAck(ByVal o As Object, ByVal callDate As Date, ByVal callIndex As UInt16, ByVal callPhoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal userID As String, ByVal acked As EnumTaxiCallAckResult)
        RaiseEvent userCallAckEvent(o, callDate, callIndex, callPhoneNum, callSrc, userID, acked)
    End Sub
    Public Event userCallAckEvent(ByVal o As Object, ByVal callDate As Date, ByVal callIndex As UInt16, ByVal callPhoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal userID As String, ByVal acked As EnumTaxiCallAckResult)


    ''' <summary>
    ''' Appends one segment, and its position in the list becomes its segment number in the packets
    ''' sent by BatchFirstVoice and BatchSendNextVoice. Returns False for an unknown call or Nothing
    ''' data. And evaluates both tests, which only read values here.
    ''' </summary>
    Public Function AddCallVoice(ByVal callIndex As UInt16, ByVal callData() As Byte) As Boolean
        Dim cvc As ClassTaxiCallVoiceChannel = Me.GetCallVoice(callIndex)
        If Not cvc Is Nothing And callData Is Nothing = False Then
            cvc.CallVoiceData.Add(callData)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Maps a driver terminal ID to the time of its most recent award. BatchDoCallDelaySub writes
    ''' it and DoCallDelay reads it to rank bidders.
    ''' </summary>
    Dim driverAckRecordHash As New SortedDictionary(Of String, Date)
    ''' <summary>
    ''' Returns the live dictionary, so a caller's changes affect later rankings.
    ''' </summary>
    Public Function GetdriverAckRecordHash() As SortedDictionary(Of String, Date)
        Return Me.driverAckRecordHash
    End Function
    ''' <summary>
    ''' Replaces the whole table. Nothing resets it to empty, so the later ContainsKey calls never
    ''' meet a Nothing table.
    ''' </summary>
    Public Sub SetdriverAckRecordHash(ByVal dah As SortedDictionary(Of String, Date))
        If dah Is Nothing = False Then
            Me.driverAckRecordHash = dah
        Else
            Me.driverAckRecordHash = New SortedDictionary(Of String, Date)
        End If
    End Sub

    ''' <summary>
    ''' Entries come in terminal-ID order, since this is a SortedDictionary, and are joined as
    ''' ID--time with no separator between entries.
    ''' </summary>
    Public Function GetDriverAckList() As String
        Dim sb As New System.Text.StringBuilder()
        For Each kvp As KeyValuePair(Of String, Date) In driverAckRecordHash
            sb.AppendFormat("{0}--{1}", kvp.Key, kvp.Value)
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Runs when the three-second bid window opened by SetCallVoiceAcked closes. The timer is
    ''' stopped and disposed first, so each window is settled once. name carries the call index,
    ''' flag chooses voice or non-voice notices (1 or 2), and tag is the sender object passed on to
    ''' the events.
    ''' </summary>
    Sub DoCallDelay(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try


            Dim timer As ClassMyTimer = CType(sender, ClassMyTimer)
            Dim callIndex As UInt16 = CType(timer.name, UInt16)
            Dim CT As Integer = timer.flag
            Dim tag As Object = timer.tag

            Try
                timer.Stop()
                timer.Dispose()
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "DoCallDelay_timer" + ex.StackTrace)
            End Try
            ' tidList maps each terminal that accepted this call during the collection window to
            ' its ack record. The winner is chosen in tiers. Drivers with no entry in
            ' driverAckRecordHash come first, and of them the earliest acceptor wins. Only when
            ' every bidder already has a recorded award are their last award times compared, and
            ' the oldest award wins.
            Dim tidList As SortedList(Of String, ClassCallAckVehicle) = CType(callAckVehicleTmpHash(callIndex), SortedList(Of String, ClassCallAckVehicle))
            If Not tidList Is Nothing Then
                Dim aHash As New List(Of ClassCallAckVehicle)
                For Each tid As String In tidList.Keys
                    If Not driverAckRecordHash.ContainsKey(tid) Then

                        aHash.Add(tidList(tid))
                    End If
                Next
                ' Example: A bid at 10:00:01 and has no award on record, while B bid at 10:00:00
                ' but has won a call before. A wins despite bidding later.
                If aHash.Count > 0 Then
                    aHash.Sort(AddressOf Comparison)
                    Dim tid As String = aHash(0).tid
                    BatchDoCallDelaySub(tid, tidList, tag, CT, aHash(0).vno, "DoCallDelay444444")
                Else
                    Dim aHash2 As New List(Of KeyValuePair(Of String, Date))
                    For Each tid As String In tidList.Keys
                        If driverAckRecordHash.ContainsKey(tid) Then
                            Dim distDate As Date = driverAckRecordHash(tid)
                            Dim kvp As New KeyValuePair(Of String, Date)(tid, distDate)
                            aHash2.Add(kvp)
                        End If
                    Next

                    ' Example: A last won at 09:00 and B at 09:30. The ascending sort puts A
                    ' first, so the driver whose last award is oldest wins.
                    If aHash2.Count > 0 Then
                        aHash2.Sort(AddressOf Comparison)
                        Dim kvp As KeyValuePair(Of String, Date) = aHash2(0)
                        Dim tid As String = kvp.Key
                        BatchDoCallDelaySub(tid, tidList, tag, CT, tidList(tid).vno, "DoCallDelay22222")
                    Else
                        Dim tid As String = tidList.Keys(0)
                        BatchDoCallDelaySub(tid, tidList, tag, CT, tidList(tid).vno, "DoCallDelay11111")
                    End If
                End If
            Else
                My.Application.Log.WriteEntry(String.Format("没有找到单号:{0}", callIndex))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DoCallDelay" + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Awards the call to tid at once for a forced accept. It overwrites any earlier winner without
    ''' checking IsAcked and raises only the success event for this bidder. The bid window stays
    ''' open. When DoCallDelay fires, BatchDoCallDelaySub finds IsAcked set, sends failure notices
    ''' naming this winner to the other bidders, and records this winner's award time.
    ''' </summary>
    Public Sub BatchDoCallDelaySubForceAck(ByVal tid As String, ByVal tag As Object, ByVal flag As Integer, ByVal ackVno As String, ByVal subFunction As String, ByVal cav As ClassCallAckVehicle)
        Try
            ' An empty plate number is only logged and does not stop the award. subFunction only
            ' tags log lines so callers can be told apart.
            If ackVno.Length = 0 Then '由于误报经常发生，这里检验一下，始终报工号的错误
                My.Application.Log.WriteEntry(String.Format("车牌号长度为0，1111，tid:{0}, flag:{1}, ackVno:{2}, subFunction:{3}", tid, flag, ackVno, subFunction))
            End If
            ' The call index comes from the bid record, not from tid.
            Dim callIndex As UInt16 = cav.callIndex
            Dim cvc As ClassTaxiCallVoiceChannel = GetCallVoice(callIndex)

            If Not cvc Is Nothing Then
                cvc.IsAcked = True
                cvc.AckTid = tid
                cvc.AckDate = Now
                cvc.AckVno = ackVno
                ' Clearing the segments ends segment-by-segment sending: BatchSendNextVoice then
                ' finds an empty list and answers with 失败_叫车语音不存在.
                cvc.CallVoiceData.Clear()

                callVoiceHash(callIndex) = cvc
                ' flag values other than 1 and 2 raise no event.
                Select Case flag
                    Case 1
                        '上线抢答成功
                        RaiseEvent SendQiangDanSuccessAckToDriverVoice(tag, cav)
                    Case 2
                        '上线不抢答
                        RaiseEvent SendQiangDanSuccessAckToDriverNoneVoice(tag, cav)
                End Select
            Else
                My.Application.Log.WriteEntry(String.Format("单号{0}的叫车语音不存在", callIndex))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchDoCallDelaySubForceAck" + subFunction + ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Settles a call for the chosen tid among the bidders in tidList. It then closes the window by
    ''' removing the call's bid entry and purging the call from sendQueue. A bid arriving after that
    ''' opens a new window, and when that window closes the call is already acked, so the Else
    ''' branch tells those late bidders who won.
    ''' </summary>
    Public Sub BatchDoCallDelaySub(ByVal tid As String, ByVal tidList As SortedList(Of String, ClassCallAckVehicle), ByVal tag As Object, ByVal flag As Integer, ByVal ackVno As String, ByVal subFunction As String)
        Try
            If ackVno.Length = 0 Then '由于误报经常发生，这里检验一下，始终报工号的错误
                My.Application.Log.WriteEntry(String.Format("车牌号长度为0，2222,tid:{0}, ackVno:{1}, subFunction:{2}", tid, ackVno, subFunction))
            End If
            ' tidList must contain tid, because the call index is read from that bid.
            Dim callIndex As UInt16 = tidList(tid).callIndex
            Dim cvc As ClassTaxiCallVoiceChannel = GetCallVoice(callIndex)

            If Not cvc Is Nothing Then
                ' Only the first award sets the winner and clears the stored voice segments. If
                ' the call was already awarded, the Else branch keeps the stored AckTid and AckVno
                ' and sends failure notices carrying them to every bidder but that winner.
                If Not cvc.IsAcked Then
                    cvc.IsAcked = True
                    cvc.AckTid = tid
                    cvc.AckDate = Now
                    cvc.AckVno = ackVno
                    cvc.CallVoiceData.Clear()

                    callVoiceHash(callIndex) = cvc

                    ' Failure notices go out before the winner's success notice. Each carries the
                    ' winner's plate and terminal ID.
                    For Each itid As String In tidList.Keys
                        If itid <> tid Then
                            Dim cav As ClassCallAckVehicle = tidList(itid)
                            Select Case flag
                                Case 1
                                    '上线抢答成功
                                    RaiseEvent SendQiangDanFailAckToDriverVoice(tag, cav, cvc.AckVno, cvc.AckTid)
                                Case 2
                                    '上线不抢答
                                    RaiseEvent SendQiangDanFailAckToDriverNoneVoice(tag, cav, cvc.AckVno, cvc.AckTid)
                            End Select
                        End If

                    Next


                    Select Case flag
                        Case 1
                            '上线抢答成功
                            RaiseEvent SendQiangDanSuccessAckToDriverVoice(tag, tidList(tid))
                        Case 2
                            '上线不抢答
                            RaiseEvent SendQiangDanSuccessAckToDriverNoneVoice(tag, tidList(tid))
                    End Select

                Else
                    For Each itid As String In tidList.Keys
                        If itid <> cvc.AckTid Then
                            Dim cav As ClassCallAckVehicle = tidList(itid)
                            Select Case flag
                                Case 1
                                    '上线抢答成功
                                    RaiseEvent SendQiangDanFailAckToDriverVoice(tag, cav, cvc.AckVno, cvc.AckTid)
                                Case 2
                                    '上线不抢答
                                    RaiseEvent SendQiangDanFailAckToDriverNoneVoice(tag, cav, cvc.AckVno, cvc.AckTid)
                            End Select
                        End If

                    Next
                End If

                ' Removing the bid list ends this window, so bids for it are settled once.
                callAckVehicleTmpHash.Remove(callIndex)

                SyncLock sendQueueLock
                    Dim csp As ClassDelaySendPara = GetSendQueueByCallIndex(callIndex)
                    If Not csp Is Nothing Then

                        ' Rebuilds the queue and keeps the order of every other call's entries.
                        ' Removing the head this way does not broadcast the next entry.
                        Dim tmpQueue As New Queue(Of ClassDelaySendPara)
                        Dim arr() As ClassDelaySendPara = sendQueue.ToArray
                        For Each csp2 As ClassDelaySendPara In arr
                            If csp2.srcIndex <> callIndex Then
                                tmpQueue.Enqueue(csp2)
                            End If
                        Next
                        sendQueue = tmpQueue
                    End If
                End SyncLock

                ' Records the time of the winner's latest award, which DoCallDelay uses to rank
                ' later bidders. This runs in both branches, so when the call had already been
                ' awarded (a forced accept) it is that winner's time that is set, not the pick's.
                If driverAckRecordHash.ContainsKey(cvc.AckTid) Then
                    driverAckRecordHash(cvc.AckTid) = Now
                Else
                    driverAckRecordHash.Add(cvc.AckTid, Now)
                End If
            Else
                My.Application.Log.WriteEntry(String.Format("单号{0}的叫车语音不存在", callIndex))

            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchDoCallDelaySub" + subFunction + ex.StackTrace)
        End Try

    End Sub

    Public Event SendQiangDanSuccessAckToDriverVoice(ByVal o As Object, ByVal cav As ClassCallAckVehicle)
    Public Event SendQiangDanSuccessAckToDriverNoneVoice(ByVal o As Object, ByVal cav As ClassCallAckVehicle)
    Public Event SendQiangDanFailAckToDriverVoice(ByVal o As Object, ByVal cav As ClassCallAckVehicle, ByVal ackVno As String, ByVal ackTid As String)
    Public Event SendQiangDanFailAckToDriverNoneVoice(ByVal o As Object, ByVal cav As ClassCallAckVehicle, ByVal ackVno As String, ByVal ackTid As String)
    ''' <summary>
    ''' Records a driver's bid for call callIndex. The first bid creates the bid list and a
    ''' three-second ClassMyTimer whose Elapsed runs DoCallDelay. Later bids inside the window are
    ''' added, and a repeat bid from the same tid is logged and ignored, so its first ackDate is
    ''' kept. isForceAck awards the call to this bidder at once through BatchDoCallDelaySubForceAck
    ''' instead of waiting for the window.
    ''' </summary>
    Public Function SetCallVoiceAcked(ByVal callIndex As UInt16, ByVal tid As String, ByVal ackVno As String, ByVal sendObj As Object, ByVal flag As Integer, ByVal lng As Decimal, ByVal lat As Decimal, ByVal itcp As TITCP, ByVal oriData() As Byte, ByVal callPhoneNum As String, ByVal driverPhone As String, ByVal userId As String, ByVal isForceAck As Boolean) As Boolean
        Try
            If ackVno.Length = 0 Then '由于误报经常发生，这里检验一下，始终报工号的错误
                My.Application.Log.WriteEntry(String.Format("收到叫车语音抢答，车牌号长度为0，callIndex:{0}, tid:{1}, ackVno:{2}, flag:{3},userId:{4},isForceAck:{5}", callIndex, tid, ackVno, flag, userId, isForceAck))
            End If
            'Get the tid list which ack this callvoiceDesc
            Dim tidList As SortedList(Of String, ClassCallAckVehicle) = CType(callAckVehicleTmpHash(callIndex), SortedList(Of String, ClassCallAckVehicle))
            If tidList Is Nothing Then

                Dim atidList As New SortedList(Of String, ClassCallAckVehicle)
                Dim cav As New ClassCallAckVehicle
                With cav
                    .vno = ackVno
                    .ackDate = Now
                    .tid = tid
                    .lng = lng
                    .lat = lat
                    .itcp = itcp
                    .oriData = oriData
                    .callIndex = callIndex
                    .driverPhoneNum = driverPhone
                    .callPhoneNum = callPhoneNum
                End With
                atidList.Add(tid, cav)
                callAckVehicleTmpHash.Add(callIndex, atidList)
                ' timer.name carries the call index that DoCallDelay converts back to UInt16, and
                ' transObj holds the user ID.
                Dim timer As New ClassMyTimer(3000)
                timer.name = callIndex
                timer.tag = sendObj
                timer.flag = flag
                timer.transObj = New String() {userId}
                timer.Start()
                RemoveHandler timer.Elapsed, AddressOf DoCallDelay
                AddHandler timer.Elapsed, AddressOf DoCallDelay
                If isForceAck Then
                    BatchDoCallDelaySubForceAck(tid, sendObj, flag, ackVno, "SetCallVoiceAcked121", cav)
                End If
            Else

                ' A window is already open for this call, so the bid joins it.
                Dim atidList As SortedList(Of String, ClassCallAckVehicle) = CType(callAckVehicleTmpHash(callIndex), SortedList(Of String, ClassCallAckVehicle))
                If Not atidList Is Nothing Then
                    If Not atidList.ContainsKey(tid) Then
                        Dim cav As New ClassCallAckVehicle
                        With cav
                            .vno = ackVno
                            .ackDate = Now
                            .tid = tid
                            .lng = lng
                            .lat = lat
                            .itcp = itcp
                            .oriData = oriData
                            .callIndex = callIndex
                            .driverPhoneNum = driverPhone
                            .callPhoneNum = callPhoneNum
                        End With
                        atidList.Add(tid, cav)

                        'only when user ack callvoice will send ack to driver(force ack situation)
                        If isForceAck Then
                            BatchDoCallDelaySubForceAck(tid, sendObj, flag, ackVno, "SetCallVoiceAcked123", cav)
                        End If
                    Else
                        My.Application.Log.WriteEntry(String.Format("{0}存在，目前数量:{1},tid已存在:{2}", callIndex, atidList.Count, tid))
                    End If
                Else
                    My.Application.Log.WriteEntry(String.Format("{0}不存在，不创建", callIndex))
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetCallVoiceAcked" + ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first queued entry for the call. The comparison is numeric, so the Integer
    ''' parameter matches the UInt16 srcIndex. The only caller holds sendQueueLock.
    ''' </summary>
    Private Function GetSendQueueByCallIndex(ByVal callIndex As Integer) As ClassDelaySendPara
        Dim arr() As ClassDelaySendPara = sendQueue.ToArray
        For Each csp As ClassDelaySendPara In arr
            If csp.srcIndex = callIndex Then
                Return csp
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Sorts by ascending bid time, so the earliest bidder comes first.
    ''' </summary>
    Private Shared Function Comparison(ByVal a As ClassCallAckVehicle, ByVal b As ClassCallAckVehicle) As Integer
        Return a.ackDate.CompareTo(b.ackDate)
    End Function

    ''' <summary>
    ''' Sorts by ascending award time, so the driver whose last award is oldest comes first.
    ''' </summary>
    Private Shared Function Comparison(ByVal a As KeyValuePair(Of String, Date), ByVal b As KeyValuePair(Of String, Date)) As Integer
        Return a.Value.CompareTo(b.Value)
    End Function

    ''' <summary>
    ''' Maps a call index (UInt16) to the bids collected for it, keyed by terminal ID. An entry
    ''' lives from the first bid until BatchDoCallDelaySub settles the call.
    ''' </summary>
    Dim callAckVehicleTmpHash As Hashtable = Hashtable.Synchronized(New Hashtable())
    Dim userIDValue As String

    ''' <summary>
    ''' Also acts as the company ID: SendVoiceMsgToAll looks up company info with it, and
    ''' TaxiCallVoiceRcvEnd passes it as companyID.
    ''' </summary>
    Public Property UserId As [String]
        Get
            Return userIDValue
        End Get
        Set(ByVal value As [String])
            userIDValue = value
        End Set
    End Property
    ''' <summary>
    ''' Maps a channel ID (Byte) to its ClassTaxiVoiceChannel, created on first join by
    ''' ChannelUpdate. Keys are boxed Bytes, so lookups must pass a Byte. The field is assigned only
    ''' here, so the Is Nothing checks on ChannelHash below always pass.
    ''' </summary>
    Dim channelHashValue As Hashtable = Hashtable.Synchronized(New Hashtable())
    Public ReadOnly Property ChannelHash As Hashtable
        Get
            Return Me.channelHashValue
        End Get
    End Property

    Public Function GetChannelHashCount() As Integer
        Return Me.ChannelHash.Count
    End Function
    ''' <summary>
    ''' Writes one line per channel from its ToString. An exception gives an empty string.
    ''' </summary>
    Public Function GetChannelHashDetails() As String
        Try
            Dim sb As New Text.StringBuilder()

            For Each tc As ClassTaxiVoiceChannel In ChannelHash.Values

                sb.AppendLine(tc.ToString)
            Next

            Return sb.ToString
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetChannelHashDetails")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Removes the terminal from one channel and returns that channel's own result. The channel
    ''' object stays in the table even when left empty.
    ''' </summary>
    Public Function ChannelDelete(ByVal tid As String, ByVal channelId As Byte) As EnumVoiceCmdResult
        Try
            If Not Me.ChannelHash Is Nothing Then
                If Me.ChannelHash.Contains(channelId) Then
                    Dim tc As ClassTaxiVoiceChannel = CType(Me.ChannelHash(channelId), ClassTaxiVoiceChannel)
                    Return tc.RemoveTerminal(tid)
                Else
                    Return EnumVoiceCmdResult.失败_通道不存在
                End If
            Else
                Return EnumVoiceCmdResult.失败_内存表未初始化
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_ChannelDelete")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Joins tid to a channel, creating the channel with tid as its first terminal when it does not
    ''' exist yet. AddTerminal returning -1 means the channel is full. Handlers are removed before
    ''' being added so each channel is subscribed once.
    ''' </summary>
    Public Function ChannelUpdate(ByVal tid As String, ByVal channelId As Byte, ByVal itcp As TITCP, ByVal isWriteLog As Boolean) As EnumVoiceCmdResult
        Try
            If Not Me.ChannelHash Is Nothing Then
                If Me.ChannelHash.Contains(channelId) Then
                    Dim tc As ClassTaxiVoiceChannel = CType(Me.ChannelHash(channelId), ClassTaxiVoiceChannel)
                    Dim res As Integer = tc.AddTerminal(tid, itcp)
                    If res = -1 Then

                        Return EnumVoiceCmdResult.失败_频道内通话数量已满
                    Else
                        Return EnumVoiceCmdResult.成功
                    End If

                Else
                    Dim tc As New ClassTaxiVoiceChannel(channelId, tid, itcp, isWriteLog)
                    RemoveHandler tc.RemoveTimeOutForceSpeaker, AddressOf RemoveForceSpeakMan
                    RemoveHandler tc.SpeakOverEvent, AddressOf Me.SubSpeakOverEvent
                    AddHandler tc.RemoveTimeOutForceSpeaker, AddressOf RemoveForceSpeakMan
                    AddHandler tc.SpeakOverEvent, AddressOf Me.SubSpeakOverEvent
                    Me.ChannelHash.Add(channelId, tc)
                    Return EnumVoiceCmdResult.成功

                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_ChannelUpdate")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    Public Function GetPositionHashCount() As Integer
        Return positionHash.Count
    End Function
    ''' <summary>
    ''' Performs the same channel join as the short overload, preceded by a position update. The
    ''' terminal's position is stored even when the join then fails because the channel is full.
    ''' </summary>
    Public Function ChannelUpdate(ByVal tid As String, ByVal channelId As Byte, ByVal itcp As TITCP, ByVal isWriteLog As Boolean, ByVal lng As Double, ByVal lat As Double, ByVal isValide As EnumIsValideGps, ByVal accState As EnumIsPowerOn, ByVal loadOnState As EnumLoadOnState) As EnumVoiceCmdResult
        Try
            ' A new ClassSendMsg replaces the old entry rather than changing it, so a list or
            ' clone taken earlier keeps the previous values.
            Dim csm As New ClassSendMsg
            With csm
                .MyTerminalID = tid
                .MyRecLongtitude = lng
                .MyRecLatitude = lat
                .IsValideGpsInfo = isValide
                .IsLoadOn = loadOnState
                .IsPowerOn = accState
            End With
            ' The indexer returns Nothing for a new tid, which sends it to Add.
            Dim con As ClassSendMsg = CType(positionHash(tid), ClassSendMsg)
            If Not con Is Nothing Then
                positionHash(tid) = csm
            Else
                positionHash.Add(tid, csm)
            End If
            ' Every position update goes to zone checking, whatever its GPS validity.
            zonesTerminalsManager.BatchZoneJudge(csm)

            If Not Me.ChannelHash Is Nothing Then
                If Me.ChannelHash.Contains(channelId) Then
                    Dim tc As ClassTaxiVoiceChannel = CType(Me.ChannelHash(channelId), ClassTaxiVoiceChannel)
                    Dim res As Integer = tc.AddTerminal(tid, itcp)
                    If res = -1 Then

                        Return EnumVoiceCmdResult.失败_频道内通话数量已满
                    Else
                        Return EnumVoiceCmdResult.成功
                    End If

                Else
                    Dim tc As New ClassTaxiVoiceChannel(channelId, tid, itcp, isWriteLog)
                    RemoveHandler tc.RemoveTimeOutForceSpeaker, AddressOf RemoveForceSpeakMan
                    RemoveHandler tc.SpeakOverEvent, AddressOf Me.SubSpeakOverEvent
                    AddHandler tc.RemoveTimeOutForceSpeaker, AddressOf RemoveForceSpeakMan
                    AddHandler tc.SpeakOverEvent, AddressOf Me.SubSpeakOverEvent
                    Me.ChannelHash.Add(channelId, tc)
                    Return EnumVoiceCmdResult.成功

                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_ChannelUpdate")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Re-raises channel speak-over notifications with this UserId added.
    ''' </summary>
    Public Event speakOverEvent(ByVal o As Object, ByVal tid As String, ByVal channelId As Byte, ByVal startTime As Date, ByVal endTime As Date, ByVal data() As Byte, ByVal userID As String)

    Public Sub SubSpeakOverEvent(ByVal o As Object, ByVal tid As String, ByVal channelId As Byte, ByVal startTime As Date, ByVal endTime As Date, ByVal data() As Byte)
        RaiseEvent speakOverEvent(o, tid, channelId, startTime, endTime, data, Me.UserId)
    End Sub
    ''' <summary>
    ''' Holds barge-in records: terminal ID to a ClassTaxiChairman whose TargetChannel is a channel
    ''' ID, or 0 for all channels.
    ''' </summary>
    Dim chairManSpeakHash As Hashtable = Hashtable.Synchronized(New Hashtable())
    ''' <summary>
    ''' Holds listen records: terminal ID to the channel it listens to, where 0 means every channel.
    ''' SendVoice and SendVoiceMsgToAll deliver to listeners through channel 0.
    ''' </summary>
    Dim chairManListenHash As Hashtable = Hashtable.Synchronized(New Hashtable())

    ''' <summary>
    ''' Drops a barge-in record. It is wired to each channel's RemoveTimeOutForceSpeaker and also
    ''' called by ReqForceSpeak. channelID is not matched, so any record for forceMan is removed.
    ''' </summary>
    Public Sub RemoveForceSpeakMan(ByVal o As Object, ByVal forceMan As String, ByVal channelID As Byte)
        Try
            If chairManSpeakHash.ContainsKey(forceMan) Then
                chairManSpeakHash.Remove(forceMan)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveForceSpeakMan")
        End Try
    End Sub

    ''' <summary>
    ''' The channel decides the outcome, and an unknown channel gives 失败_通道不存在.
    ''' </summary>
    Public Function ReqSpeak(ByVal tid As String, ByVal channelId As Byte, ByVal itcp As TITCP) As EnumVoiceCmdResult
        Try

            If Not Me.ChannelHash Is Nothing Then
                If Me.ChannelHash.Contains(channelId) Then
                    Dim tc As ClassTaxiVoiceChannel = CType(Me.ChannelHash(channelId), ClassTaxiVoiceChannel)
                    Return tc.ReqSpeaking(tid)
                Else
                    Return EnumVoiceCmdResult.失败_通道不存在
                End If
            Else
                Return EnumVoiceCmdResult.失败_内存表未初始化
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_ReqSpeak")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Returns 成功 even for an unknown channel. Only a thrown exception gives 失败_服务端出错.
    ''' </summary>
    Public Function EndSpeak(ByVal tid As String, ByVal channelId As Byte, ByVal itcp As TITCP, ByVal writeFile As Boolean) As EnumVoiceCmdResult
        Try
            If writeFile Then
                My.Application.Log.WriteEntry(String.Format("收到结束通话,tid:{0},channelID:{1}", tid, channelId))
            End If
            If Not Me.ChannelHash Is Nothing Then
                If Me.ChannelHash.Contains(channelId) Then
                    Dim tc As ClassTaxiVoiceChannel = CType(Me.ChannelHash(channelId), ClassTaxiVoiceChannel)
                    If writeFile Then
                        My.Application.Log.WriteEntry(String.Format("收到结束通话存在于一般通话表,tid:{0},channelID:{1}", tid, channelId))
                    End If
                    tc.EndSpeaking(tid)
                Else
                End If

            Else

            End If
            Return EnumVoiceCmdResult.成功
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_EndSpeak")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Removing a terminal that is not listening still returns 成功.
    ''' </summary>
    Public Function ReqEndListen(ByVal tid As String, ByVal writeFile As Boolean, ByVal channelID As Byte) As EnumVoiceCmdResult
        Try

            If Not Me.chairManListenHash Is Nothing Then

                If Me.chairManListenHash.Contains(tid) Then
                    If writeFile Then
                        My.Application.Log.WriteEntry(String.Format("收到结束监听存在于监听表,tid:{0},channelID:{1}", tid, channelID))
                    End If
                    Me.chairManListenHash.Remove(tid)

                End If
            End If

            Return EnumVoiceCmdResult.成功
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReqEndListen")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Ends the terminal's barge-in on its target channel, or on every channel when TargetChannel
    ''' is 0, but leaves the record in chairManSpeakHash. When ReqForceSpeak calls this, it removes
    ''' the record afterwards with RemoveForceSpeakMan.
    ''' </summary>
    Public Function ReqEndForceSpeak(ByVal tid As String, ByVal writeFile As Boolean, ByVal channelID As Byte) As EnumVoiceCmdResult

        Try

            If Not Me.chairManSpeakHash Is Nothing Then
                If Me.chairManSpeakHash.Contains(tid) Then
                    If writeFile Then
                        My.Application.Log.WriteEntry(String.Format("收到结束通话存在于强插表,tid:{0},channelID:{1}", tid, channelID))
                    End If
                    Dim chairMan As ClassTaxiChairman = CType(Me.chairManSpeakHash(tid), ClassTaxiChairman)
                    If chairMan.TargetChannel <> 0 Then
                        Dim tc As ClassTaxiVoiceChannel = CType(Me.ChannelHash(chairMan.TargetChannel), ClassTaxiVoiceChannel)
                        tc.EndForceSpeak(chairMan.tid)
                    Else

                        For Each o As Object In Me.ChannelHash
                            If Not o Is Nothing Then
                                Dim kvp As Collections.DictionaryEntry = CType(o, System.Collections.DictionaryEntry)
                                Dim tc As ClassTaxiVoiceChannel = CType(kvp.Value, ClassTaxiVoiceChannel)
                                If Not tc Is Nothing Then
                                    tc.EndForceSpeak(chairMan.tid)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            Return EnumVoiceCmdResult.成功
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReqEndListen")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错

    End Function

    ''' <summary>
    ''' Starts a barge-in by forceTerminalID. targetChannel 0 means every channel except channel 0,
    ''' and then per-channel results are ignored and 成功 is returned. A specific channel returns
    ''' BatchForceSpeak's result, or 失败_通道不存在 when the channel is unknown.
    ''' </summary>
    Public Function ReqForceSpeak(ByVal targetChannel As Byte, ByVal forceTerminalID As String, ByVal itcp As TITCP, ByVal writeFile As Boolean, ByVal emptyData() As Byte) As EnumVoiceCmdResult
        Try
            If Me.ChannelHash Is Nothing Then
                Return EnumVoiceCmdResult.失败_内存表未初始化
            Else
                Dim chairMan As ClassTaxiChairman = CType(Me.chairManSpeakHash(forceTerminalID), ClassTaxiChairman)
                ' A terminal already barging into another channel, or into all of them, is ended
                ' there and removed first, so it holds at most one barge-in. Asking again for the
                ' same channel is refused.
                If Not chairMan Is Nothing Then
                    If chairMan.TargetChannel = targetChannel Then
                        Return EnumVoiceCmdResult.失败_您已在通话中
                    ElseIf chairMan.TargetChannel = 0 Then
                        ReqEndForceSpeak(forceTerminalID, writeFile, 0)
                        RemoveForceSpeakMan(Me, forceTerminalID, 0)
                    Else
                        Dim tc As ClassTaxiVoiceChannel = CType(Me.ChannelHash(chairMan.TargetChannel), ClassTaxiVoiceChannel)
                        If Not tc Is Nothing Then
                            tc.EndForceSpeak(forceTerminalID)
                            RemoveForceSpeakMan(tc, forceTerminalID, chairMan.TargetChannel)
                        End If
                    End If
                End If

                If targetChannel = 0 Then
                    For Each o As Object In Me.ChannelHash
                        If Not o Is Nothing Then
                            Dim kvp As Collections.DictionaryEntry = CType(o, System.Collections.DictionaryEntry)
                            Dim tc As ClassTaxiVoiceChannel = CType(kvp.Value, ClassTaxiVoiceChannel)
                            ' Channel 0 is left out, matching SendVoice, which sends an
                            ' all-channels barge-in speaker's audio to every channel except 0.
                            If tc.ChannelID <> 0 Then
                                BatchForceSpeak(forceTerminalID, targetChannel, emptyData, writeFile, tc)
                            End If
                        End If

                    Next
                    Return EnumVoiceCmdResult.成功

                Else

                    Dim tc As ClassTaxiVoiceChannel = CType(Me.ChannelHash(targetChannel), ClassTaxiVoiceChannel)

                    If tc Is Nothing Then
                        Return EnumVoiceCmdResult.失败_通道不存在
                    Else
                        Return BatchForceSpeak(forceTerminalID, targetChannel, emptyData, writeFile, tc)
                    End If

                End If
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReqForceSpeak")
        End Try
        Return EnumVoiceCmdResult.失败
    End Function

    ''' <summary>
    ''' Registers or retargets a listen record before checking that channel 0 exists and holds the
    ''' terminal, so the record stays even when 失败_通道不存在 or 失败_终端不存在 is returned. Membership is
    ''' checked in channel 0 because listened audio is sent through channel 0's SendVoiceForListen.
    ''' </summary>
    Public Function ReqListen(ByVal targetChannel As Byte, ByVal forceTerminalID As String, ByVal itcp As TITCP, ByVal writeFile As Boolean, ByVal emptyData() As Byte) As EnumVoiceCmdResult
        Try
            If Me.chairManListenHash Is Nothing Then
                Return EnumVoiceCmdResult.失败_内存表未初始化
            Else
                Dim chairMan As ClassTaxiChairman = CType(Me.chairManListenHash(forceTerminalID), ClassTaxiChairman)
                If Not chairMan Is Nothing Then
                    If chairMan.TargetChannel = targetChannel Then
                        Return EnumVoiceCmdResult.失败_您已在监听中
                    Else
                        ' A listener follows one channel at a time, so asking for another channel
                        ' retargets the record.
                        chairMan.TargetChannel = targetChannel
                        Me.chairManListenHash(forceTerminalID) = chairMan
                    End If
                Else
                    chairMan = New ClassTaxiChairman(forceTerminalID, targetChannel)
                    Me.chairManListenHash.Add(forceTerminalID, chairMan)
                End If

                If Me.ChannelHash Is Nothing Then
                    Return EnumVoiceCmdResult.失败_内存表未初始化
                Else

                    Dim tc As ClassTaxiVoiceChannel = CType(Me.ChannelHash(CByte(0)), ClassTaxiVoiceChannel)


                    If tc Is Nothing Then
                        Return EnumVoiceCmdResult.失败_通道不存在
                    Else

                        Dim ti As ClassTerminalLoginInfo = tc.IsContainsTerminal(forceTerminalID)
                        If ti Is Nothing Then
                            Return EnumVoiceCmdResult.失败_终端不存在
                        Else
                            Return EnumVoiceCmdResult.成功
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReqListen")
        End Try
        Return EnumVoiceCmdResult.失败
    End Function

    ''' <summary>
    ''' Passes the channel's current speaker to ForceSpeak. On success a record is added only if the
    ''' terminal has none, so in an all-channels request the first successful channel creates it
    ''' with targetChannel 0 and later channels leave it unchanged.
    ''' </summary>
    Private Function BatchForceSpeak(ByVal forceTerminalID As String, ByVal targetChannel As Byte, ByVal emptyData() As Byte, ByVal writeFile As Boolean, ByVal tc As ClassTaxiVoiceChannel) As EnumVoiceCmdResult
        Try
            Dim result As EnumVoiceCmdResult = tc.ForceSpeak(forceTerminalID, emptyData, writeFile, tc.SpeakingTerminal)
            Select Case result

                Case EnumVoiceCmdResult.成功
                    Dim chairMan As New ClassTaxiChairman(forceTerminalID, targetChannel)
                    If Not Me.chairManSpeakHash.Contains(forceTerminalID) Then
                        Me.chairManSpeakHash.Add(forceTerminalID, chairMan)
                    End If
                    Return EnumVoiceCmdResult.成功
                Case Else
                    Return result
            End Select

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchForceSpeak")
        End Try
        Return EnumVoiceCmdResult.失败

    End Function


    ''' <summary>
    ''' Routes one voice packet from srcTid, then copies it to listeners. A barging-in speaker
    ''' reaches every non-zero channel (target 0) or its target channel. Otherwise the source
    ''' channel decides. Channel 0 audio goes to channel 9 only, and channel 9 audio is not
    ''' forwarded. Audio from any other channel goes to that channel's own terminals. Example: a
    ''' terminal on channel 3 speaks; listeners targeting 3 or 0 get it, while one targeting 5 does
    ''' not.
    ''' </summary>
    Public Function SendVoice(ByVal srcTid As String, ByVal srcChannelID As Byte, ByVal voiceData() As Byte, ByVal isSingleTest As Boolean, ByVal writeFile As Boolean, ByVal srcData() As Byte) As EnumVoiceCmdResult
        Try
            ' 发送广播里的消息
            If Not Me.ChannelHash Is Nothing Then

                Dim chairMan As ClassTaxiChairman = CType(Me.chairManSpeakHash(srcTid), ClassTaxiChairman)
                If Not chairMan Is Nothing Then
                    If chairMan.TargetChannel = 0 Then

                        For Each o As Object In Me.ChannelHash
                            If Not o Is Nothing Then

                                Dim kvp As Collections.DictionaryEntry = CType(o, System.Collections.DictionaryEntry)
                                Dim tc As ClassTaxiVoiceChannel = CType(kvp.Value, ClassTaxiVoiceChannel)

                                If tc.ChannelID <> 0 Then
                                    tc.SendVoice(voiceData, srcTid, isSingleTest, writeFile, srcData, "对所有的讲话", srcChannelID, tc.ChannelID)
                                End If
                            End If
                        Next
                    Else

                        Dim tc As ClassTaxiVoiceChannel = CType(Me.ChannelHash(chairMan.TargetChannel), ClassTaxiVoiceChannel)
                        If Not tc Is Nothing Then

                            tc.SendVoice(voiceData, srcTid, isSingleTest, writeFile, srcData, "对单个频道讲话", srcChannelID, tc.ChannelID)
                        End If
                    End If

                Else
                    If Me.ChannelHash.Contains(srcChannelID) Then


                        Dim tc As ClassTaxiVoiceChannel = CType(Me.ChannelHash(srcChannelID), ClassTaxiVoiceChannel)
                        Select Case srcChannelID
                            Case 0
                                '对频道0发出的数据复制给9频道
                                If writeFile Then
                                    My.Application.Log.WriteEntry(String.Format("来自0频道的数据:{0}，需要给第九频道转发", srcTid))
                                End If
                                ' CByte keeps the key a Byte so the Hashtable lookup matches.
                                Dim tc9ChannelID As Byte = CByte(9)
                                Dim tc9 As ClassTaxiVoiceChannel = CType(Me.ChannelHash(tc9ChannelID), ClassTaxiVoiceChannel)
                                If Not tc9 Is Nothing Then
                                    tc9.SendVoice(voiceData, srcTid, isSingleTest, writeFile, srcData, "给九频道转发", srcChannelID, tc9.ChannelID)
                                    If writeFile Then
                                        My.Application.Log.WriteEntry(String.Format("来自0频道的数据:{0}，给第九频道转发", srcTid))
                                    End If
                                End If
                                ' Because of this early return, listeners never receive channel 0
                                ' audio through this method.
                                Return EnumVoiceCmdResult.成功
                            Case 9

                                '九频道可以听所有频道
                                '如果是其它频道的话，接讲者是九频道
                                '九频道再转发给其它频道
                                '或者，不是该频道谈话结束
                                Dim tc9ChannelID As Byte = CByte(9)
                                ' Audio from channel 9 is not passed to any channel's SendVoice
                                ' here. While another terminal holds channel 9, the method
                                ' returns without serving listeners either.
                                Dim tc9 As ClassTaxiVoiceChannel = CType(Me.ChannelHash(tc9ChannelID), ClassTaxiVoiceChannel)
                                If Not tc9 Is Nothing Then
                                    If tc9.IsSpeaking And srcTid <> tc9.SpeakingTerminal And tc9.SpeakingTerminal.Length > 0 Then
                                        Return EnumVoiceCmdResult.成功
                                    End If

                                End If
                            Case Else
                                tc.SendVoice(voiceData, srcTid, isSingleTest, writeFile, srcData, "其它", srcChannelID, tc.ChannelID)

                        End Select
                    Else
                        ' An unknown source channel is only logged, and listeners are still served
                        ' below.
                        My.Application.Log.WriteEntry(String.Format("{0}通道不存在", srcChannelID))
                    End If
                End If

                ' 再发送给所有监听的人
                If Not Me.chairManListenHash Is Nothing Then

                    For Each chairObj As Object In Me.chairManListenHash
                        If Not chairObj Is Nothing Then
                            Dim chairKVP As Collections.DictionaryEntry = CType(chairObj, System.Collections.DictionaryEntry)
                            Dim tc As ClassTaxiChairman = CType(chairKVP.Value, ClassTaxiChairman)
                            If writeFile Then
                                My.Application.Log.WriteEntry(String.Format("有{0}个，{1}想监听{2}频道:", Me.chairManListenHash.Count, tc.tid, tc.TargetChannel))
                            End If
                            ' Declared Byte so it matches the Byte channel keys. Every listener is
                            ' served through channel 0.
                            Dim tcid As Byte = 0
                            If tc.TargetChannel = 0 Then
                                Dim tc0 As ClassTaxiVoiceChannel = CType(Me.ChannelHash(tcid), ClassTaxiVoiceChannel)
                                If Not tc0 Is Nothing Then
                                    tc0.SendVoiceForListen(voiceData, tc.tid, isSingleTest, writeFile, srcTid)
                                    If writeFile Then
                                        My.Application.Log.WriteEntry(String.Format("给监听人发送数据:{0}", tc0.ToString))
                                    End If
                                Else
                                    If writeFile Then
                                        My.Application.Log.WriteEntry("监听，通道0不存在")
                                    End If
                                End If
                            Else
                                ' A listener with a specific target gets audio only from that
                                ' source channel.
                                If srcChannelID = tc.TargetChannel Then
                                    Dim tc0 As ClassTaxiVoiceChannel = CType(Me.ChannelHash(tcid), ClassTaxiVoiceChannel)
                                    If Not tc0 Is Nothing Then
                                        tc0.SendVoiceForListen(voiceData, tc.tid, isSingleTest, writeFile, srcTid)
                                        If writeFile Then
                                            My.Application.Log.WriteEntry(String.Format("给监听人：{0}发送数据", tc0.ForceMan))
                                        End If
                                    Else
                                        If writeFile Then
                                            My.Application.Log.WriteEntry("监听1，通道0不存在")
                                        End If
                                    End If

                                End If
                            End If
                        End If


                    Next
                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化
            End If
            Return EnumVoiceCmdResult.成功


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_SendVoice")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Broadcasts a call command to every channel except the source channel. Each channel gets the
    ''' position table, this user's company info, the call and the zone manager along with
    ''' sendTidList. The payload is then copied to listeners under the same target rules as
    ''' SendVoice. The broadcast is refused with 失败_当前有人在强插 while srcTid is barging in.
    ''' </summary>
    Public Function SendVoiceMsgToAll(ByVal srcTid As String, ByVal srcChannelID As Byte, ByVal voiceData() As Byte, ByVal isSingleTest As Boolean, ByVal writeFile As Boolean, ByVal srcData() As Byte, ByVal cmd As EnumVoiceCmd, ByVal cmdResult As EnumVoiceCmdResult, ByVal sendCache As ClassTaxiVoiceSendCache, ByVal sendTidList As List(Of String), ByVal companyInfoManager As ClassTaxiCompanyInfoManager, ByVal cvc As ClassTaxiCallVoiceChannel) As EnumVoiceCmdResult
        Try
            ' 发送广播里的消息
            If Not Me.ChannelHash Is Nothing Then

                Dim chairMan As ClassTaxiChairman = CType(Me.chairManSpeakHash(srcTid), ClassTaxiChairman)
                If Not chairMan Is Nothing Then
                    If writeFile Then
                        My.Application.Log.WriteEntry(String.Format("{0}的广播失败_当前有人在强插,srcTid:{1}, srcChannelID:{2}", System.Enum.GetName(GetType(EnumVoiceCmd), cmd), srcTid, srcChannelID))
                    End If
                    Return EnumVoiceCmdResult.失败_当前有人在强插
                Else
                    If writeFile Then
                        My.Application.Log.WriteEntry(String.Format("开始发送命令{0}的广播,来自Tid:{1}, srcChannelID:{2}", System.Enum.GetName(GetType(EnumVoiceCmd), cmd), srcTid, srcChannelID))
                    End If
                    For Each o As Object In Me.ChannelHash
                        If Not o Is Nothing Then

                            Dim kvp As Collections.DictionaryEntry = CType(o, System.Collections.DictionaryEntry)
                            Dim tc As ClassTaxiVoiceChannel = CType(kvp.Value, ClassTaxiVoiceChannel)
                            ' The source channel is skipped. For BatchFirstVoice that is the
                            ' uploading terminal's channel.
                            If tc.ChannelID <> srcChannelID Then
                                ' A Nothing companyInfoManager throws here once a channel is
                                ' reached, and the call ends in 失败_服务端出错. The company lookup runs
                                ' once per channel.
                                tc.SendVoiceMsgToAll(voiceData, srcTid, isSingleTest, writeFile, srcData, cmd, cmdResult, sendCache, sendTidList, Me.positionHash, companyInfoManager.GetCompanyInfoByCompanyID(Me.UserId), cvc, Me.zonesTerminalsManager)
                                If writeFile Then
                                    My.Application.Log.WriteEntry(String.Format("给通道{0}群发来自通道{2}TID为{1}的命令：{3}", tc.ChannelID, srcTid, srcChannelID, System.Enum.GetName(GetType(EnumVoiceCmd), cmd)))
                                End If
                            Else
                                If writeFile Then
                                    My.Application.Log.WriteEntry(String.Format("源与目的通道相同,不给通道{0}发送来自通道{2}TID为{1}的命令：{3}", tc.ChannelID, srcTid, srcChannelID, System.Enum.GetName(GetType(EnumVoiceCmd), cmd)))
                                End If
                            End If
                        End If
                    Next
                    If writeFile Then
                        My.Application.Log.WriteEntry(String.Format("发送命令{2}的广播结束,发送来自通道{1}TID为{0}", srcTid, srcChannelID, System.Enum.GetName(GetType(EnumVoiceCmd), cmd)))
                    End If
                End If

            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化
            End If

            ' 再发送给所有监听的人
            If Not Me.chairManListenHash Is Nothing Then

                For Each chairObj As Object In Me.chairManListenHash

                    If Not chairObj Is Nothing Then
                        Dim chairKVP As Collections.DictionaryEntry = CType(chairObj, System.Collections.DictionaryEntry)
                        Dim tc As ClassTaxiChairman = CType(chairKVP.Value, ClassTaxiChairman)


                        If writeFile Then
                            My.Application.Log.WriteEntry(String.Format("共有{0}个主控，{1}想监听{2}频道:", Me.chairManListenHash.Count, tc.tid, tc.TargetChannel))

                            My.Application.Log.WriteEntry(String.Format("给监听人,发送数据,通道0不存在1, srcChannelID:{0} = tc.TargetChannel:{1},srcTid:{2}", srcChannelID, tc.TargetChannel, srcTid))

                        End If
                        Dim tcid As Byte = 0
                        If tc.TargetChannel = 0 Then
                            Dim tc0 As ClassTaxiVoiceChannel = CType(Me.ChannelHash(tcid), ClassTaxiVoiceChannel)
                            If Not tc0 Is Nothing Then
                                tc0.SendVoiceForListen(voiceData, tc.tid, isSingleTest, writeFile, srcTid)
                                If writeFile Then
                                    My.Application.Log.WriteEntry(String.Format("给监听人,发送数据1, srcChannelID:{0} = tc.TargetChannel:{1},srcTid:{2},vcn:{3}", srcChannelID, tc.TargetChannel, srcTid, tc0.ToString))

                                End If
                            Else
                                If writeFile Then
                                    My.Application.Log.WriteEntry(String.Format("给监听人,发送数据,通道0不存在1, srcChannelID:{0} = tc.TargetChannel:{1},srcTid:{2}", srcChannelID, tc.TargetChannel, srcTid))

                                End If
                            End If
                        Else

                            If srcChannelID = tc.TargetChannel Then
                                Dim tc0 As ClassTaxiVoiceChannel = CType(Me.ChannelHash(tcid), ClassTaxiVoiceChannel)
                                If Not tc0 Is Nothing Then
                                    tc0.SendVoiceForListen(voiceData, tc.tid, isSingleTest, writeFile, srcTid)
                                    If writeFile Then
                                        My.Application.Log.WriteEntry(String.Format("给监听人,发送数据, srcChannelID:{0} = tc.TargetChannel:{1},srcTid:{2},vcn:{3}", srcChannelID, tc.TargetChannel, srcTid, tc0.ToString))

                                    End If
                                Else
                                    If writeFile Then
                                        My.Application.Log.WriteEntry(String.Format("通道0不存在,给监听人,发送数据, srcChannelID:{0} = tc.TargetChannel:{1},srcTid:{2}", srcChannelID, tc.TargetChannel, srcTid))

                                    End If
                                End If

                            Else
                                If writeFile Then
                                    My.Application.Log.WriteEntry(String.Format("给监听人,发送数据, srcChannelID:{0} = tc.TargetChannel:{1},srcTid:{2}", srcChannelID, tc.TargetChannel, srcTid))

                                End If
                            End If
                        End If
                    End If
                Next
            End If
            Return EnumVoiceCmdResult.成功

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_SendVoiceMsgToAll1" + ex.StackTrace)
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Sends only to the channel whose ID equals srcChannel and passes excludeTcp on to it. There
    ''' is no listener copy and no barge-in check.
    ''' </summary>
    Public Function SendVoiceMsgToAll(ByVal srcTid As String, ByVal excludeTcp As TITCP, ByVal isSingleTest As Boolean, ByVal writeFile As Boolean, ByVal srcData() As Byte, ByVal cmd As EnumVoiceCmd, ByVal cmdResult As EnumVoiceCmdResult, ByVal srcChannel As Byte) As EnumVoiceCmdResult
        Try
            ' 发送广播里的消息
            If Not Me.ChannelHash Is Nothing Then

                For Each o As Object In Me.ChannelHash
                    If Not o Is Nothing Then
                        Dim kvp As Collections.DictionaryEntry = CType(o, System.Collections.DictionaryEntry)
                        Dim tc As ClassTaxiVoiceChannel = CType(kvp.Value, ClassTaxiVoiceChannel)
                        If tc.ChannelID = srcChannel Then
                            tc.SendVoiceMsgToAll(srcData, excludeTcp, isSingleTest, writeFile, srcData, cmd, cmdResult)

                            If writeFile Then
                                My.Application.Log.WriteEntry(String.Format("给通道{0}，发送来自通道{2}TID为{1}的命令：{3}", tc.ChannelID, srcTid, 0, System.Enum.GetName(GetType(EnumVoiceCmd), cmd)))
                            End If
                        End If
                    End If
                Next
                If writeFile Then
                    My.Application.Log.WriteEntry(String.Format("发送命令{0}的广播结束", System.Enum.GetName(GetType(EnumVoiceCmd), cmd)))
                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化
            End If
            Return EnumVoiceCmdResult.成功
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_SendVoiceMsgToAll" + ex.StackTrace)
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Sends to every channel, the source channel included, with excludeTcp passed on. There is no
    ''' listener copy and no barge-in check.
    ''' </summary>
    Public Function SendVoiceMsgToAll(ByVal srcTid As String, ByVal excludeTcp As TITCP, ByVal isSingleTest As Boolean, ByVal writeFile As Boolean, ByVal srcData() As Byte, ByVal cmd As EnumVoiceCmd, ByVal cmdResult As EnumVoiceCmdResult) As EnumVoiceCmdResult
        Try
            ' 发送广播里的消息
            If Not Me.ChannelHash Is Nothing Then

                For Each o As Object In Me.ChannelHash
                    If Not o Is Nothing Then
                        Dim kvp As Collections.DictionaryEntry = CType(o, System.Collections.DictionaryEntry)
                        Dim tc As ClassTaxiVoiceChannel = CType(kvp.Value, ClassTaxiVoiceChannel)
                        tc.SendVoiceMsgToAll(srcData, excludeTcp, isSingleTest, writeFile, srcData, cmd, cmdResult)
                        If writeFile Then
                            My.Application.Log.WriteEntry(String.Format("给通道{0}，发送来自通道{2}TID为{1}的命令：{3}", tc.ChannelID, srcTid, 0, System.Enum.GetName(GetType(EnumVoiceCmd), cmd)))
                        End If
                    End If
                Next
                If writeFile Then
                    My.Application.Log.WriteEntry(String.Format("发送命令{0}的广播结束", System.Enum.GetName(GetType(EnumVoiceCmd), cmd)))
                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化
            End If
            Return EnumVoiceCmdResult.成功
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_SendVoiceMsgToAll" + ex.StackTrace)
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Delivers to one terminal (dstTcp, dstTid) through the source channel. It is refused while
    ''' srcTid is barging in. An unknown source channel sends nothing yet still returns 成功.
    ''' </summary>
    Public Function SendVoiceMsgToSingle(ByVal srcTid As String, ByVal srcChannelID As Byte, ByVal voiceData() As Byte, ByVal isSingleTest As Boolean, ByVal writeFile As Boolean, ByVal srcData() As Byte, ByVal cmd As EnumVoiceCmd, ByVal cmdResult As EnumVoiceCmdResult, ByVal dstTcp As TITCP, ByVal dstTid As String) As EnumVoiceCmdResult
        Try
            If Not Me.ChannelHash Is Nothing Then

                Dim chairMan As ClassTaxiChairman = CType(Me.chairManSpeakHash(srcTid), ClassTaxiChairman)
                If Not chairMan Is Nothing Then
                    Return EnumVoiceCmdResult.失败_当前有人在强插
                End If
                If Me.ChannelHash.Contains(srcChannelID) Then
                    Dim tc As ClassTaxiVoiceChannel = CType(Me.ChannelHash(srcChannelID), ClassTaxiVoiceChannel)
                    tc.SendVoiceMsgToSingle(voiceData, srcTid, isSingleTest, writeFile, srcData, cmd, cmdResult, dstTcp, dstTid)
                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化
            End If
            Return EnumVoiceCmdResult.成功
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_SendVoiceMsgToSingle")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function


    ''' <summary>
    ''' Builds the instance around its first terminal. The position update and channel join run
    ''' before InitZones, so that first position goes through BatchZoneJudge before this user's
    ''' zones are loaded.
    ''' </summary>
    Public Sub New(ByVal userId As String, ByVal tid As String, ByVal channelId As Byte, ByVal itcp As TITCP, ByVal isWriteLog As Boolean, ByVal lng As Double, ByVal lat As Double, ByVal isValide As EnumIsValideGps, ByVal accState As EnumIsPowerOn, ByVal loadOnState As EnumLoadOnState, ByVal dbStr As String)
        Me.UserId = userId
        Me.ChannelUpdate(tid, channelId, itcp, isWriteLog, lng, lat, isValide, accState, loadOnState)
        zonesTerminalsManager.InitZones(dbStr, Me.UserId)
    End Sub
    ''' <summary>
    ''' Joins the first terminal without a position and without loading zones. ReinitZonesTerminals
    ''' can load them later.
    ''' </summary>
    Public Sub New(ByVal userId As String, ByVal tid As String, ByVal channelId As Byte, ByVal itcp As TITCP, ByVal isWriteLog As Boolean)
        Me.UserId = userId
        Me.ChannelUpdate(tid, channelId, itcp, isWriteLog)
    End Sub

End Class


End Namespace
