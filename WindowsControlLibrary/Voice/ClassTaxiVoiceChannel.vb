' Manages one voice channel shared by a group of terminals. It grants the channel either to one
' normal speaker at a time or to one forced speaker who overrides the others, relays voice and
' control frames to the channel's terminals, and records the speaker's audio. ReqSpeaking or
' ForceSpeak opens a turn and starts a one-second timer. SendVoice then relays raw packets,
' appends their payload to speakData and refreshes lastSpeakingDateValue. A turn ends through
' EndSpeaking, EndForceSpeak or the timer once more than three seconds pass without voice; each of
' these raises SpeakOverEvent with the recording, and forced turns also raise
' RemoveTimeOutForceSpeaker. Control messages are framed as 126, command, result, two length
' bytes, payload, 127.
Imports WindowsControlLibrary.Voice
Imports System.Timers

Namespace Voice
<Serializable()> _
Public Class ClassTaxiVoiceChannel
    ''' <summary>
    ''' Excluded from serialization. It is started with a one-second interval whenever a turn is
    ''' granted and is not stopped anywhere in this class, so between turns it keeps ticking and
    ''' finds nothing to expire.
    ''' </summary>
    <NonSerialized()> _
    Private WithEvents chkIsSpeakingTimer As New Timers.Timer
    ''' <summary>
    ''' Start of the current turn. The constructor, ReqSpeaking and ForceSpeak reset it, and it is
    ''' reported as startTime in SpeakOverEvent.
    ''' </summary>
    Private speakBeginTimeValue As DateTime = Now()
    Public Property SpeakBeginTime As DateTime
        Get
            Return speakBeginTimeValue
        End Get
        Set(value As DateTime)
            speakBeginTimeValue = value
        End Set
    End Property
    ''' <summary>
    ''' Gives the channel to forceSpeakTid even while someone else is speaking. It fails if a forced
    ''' turn is already active. If a normal turn is active, it sends a 强制断开 acknowledgement to the
    ''' terminal whose ID equals targetTerminal and clears the normal speaker, who gets no
    ''' SpeakOverEvent. It then records the forced speaker, resets the timing fields and starts the
    ''' idle timer. Any exception is logged and 失败 is returned.
    ''' </summary>
    Public Function ForceSpeak(forceSpeakTid As String, emptyData As Byte(), writeFile As Boolean, targetTerminal As String) As EnumVoiceCmdResult
        Try
            SyncLock Me
            If Me.IsForceSpeak Then
                Return EnumVoiceCmdResult.失败_当前有人在强插
            End If

            If Me.IsSpeaking Then
                ' The normal turn is cleared only when targetTerminal is found in this channel's
                ' list. Otherwise IsSpeaking stays True alongside the forced turn, and the timer
                ' later expires the two separately.
                For Each ti As ClassTerminalLoginInfo In terminalManager.GetTerminalList()

                    If ti.terminalID = targetTerminal Then
                        SendAckCmd(EnumVoiceCmd.强制断开, EnumVoiceCmdResult.成功, emptyData, ti.ITcp, writeFile, targetTerminal)
                        '强制终端释放
                        Me.isSpeakingValue = False
                        Me.speakingTerminalValue = ""
                    End If
                Next
            End If
            '设置强插人
            Me.forceManValue = forceSpeakTid
            Me.isForceSpeakValue = True
            ' Both timestamps restart, so the three-second silence is measured from now. The
            ' forced speaker must keep sending voice through SendVoice to refresh
            ' lastSpeakingDateValue.
            SpeakBeginTime = Now
            Me.lastSpeakingDateValue = Now()
            '开始启用超时处理定时器
            With chkIsSpeakingTimer
                ' With one-second ticks, an idle turn can outlive the three-second limit by up to
                ' about one more second.
                .Interval = 1000
                .Start()
            End With
            Return EnumVoiceCmdResult.成功
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ForceSpeak")
        End Try
        Return EnumVoiceCmdResult.失败
    End Function

    ''' <summary>
    ''' Ends a forced turn, but only for the terminal that holds it. A call from any other terminal,
    ''' or a call when no forced turn is active, returns 失败_您未在通话无法结束 and leaves the state
    ''' unchanged.
    ''' </summary>
    Public Function EndForceSpeak(forceSpeakTid As String) As EnumVoiceCmdResult
        Try
            SyncLock Me
            If Not Me.IsForceSpeak Then
                Return EnumVoiceCmdResult.失败_您未在通话无法结束
            End If
            If Me.ForceMan <> forceSpeakTid Then
                Return EnumVoiceCmdResult.失败_您未在通话无法结束
            End If
            ' Reached only when ForceMan equals forceSpeakTid. Both events are raised while the
            ' lock is held and before the forced state is cleared, so handlers still see
            ' IsForceSpeak as True and ForceMan as set.
            If Me.ForceMan = forceSpeakTid Then
                '强插人重叠结束的处理
                RaiseEvent SpeakOverEvent(Me, Me.ForceMan, Me.ChannelID, Me.SpeakBeginTime, Now(), speakData)

                '强插责任人发出通讯完毕消息(发送的时候强制主叫按键清除)
                RaiseEvent RemoveTimeOutForceSpeaker(Me, forceSpeakTid, Me.ChannelID)

                Me.isForceSpeakValue = False
                Me.forceManValue = ""
                Return EnumVoiceCmdResult.成功
            End If
            End SyncLock

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EndForceSpeak")
        End Try
        Return EnumVoiceCmdResult.失败
    End Function
    ''' <summary>
    ''' Nothing until the first ForceSpeak and empty after a forced turn ends. The send methods read
    ''' its Length only while IsForceSpeak is True.
    ''' </summary>
    Public ReadOnly Property ForceMan As String
        Get
            Return forceManValue
        End Get
    End Property

    Public ReadOnly Property IsForceSpeak As Boolean
        Get
            Return isForceSpeakValue
        End Get
    End Property

    ''' <summary>
    ''' Two values get special handling here. Channel 9 caps membership and allows speaker takeover
    ''' in AddTerminal and ReqSpeaking. Channel 255 stops SendVoice and SendVoiceForListen from
    ''' forwarding audio.
    ''' </summary>
    Private channelIDValue As Byte
    Public Property ChannelID As Byte
        Get
            Return channelIDValue
        End Get
        Set(value As Byte)
            channelIDValue = value
        End Set
    End Property
    ''' <summary>
    ''' Gates the logging in SendVoice and ReqSpeaking. The send methods use their own writeLog
    ''' argument instead.
    ''' </summary>
    Private isWriteLogValue As Boolean
    Public Property isWriteLog As Boolean
        Get
            Return isWriteLogValue
        End Get
        Set(value As Boolean)
            isWriteLogValue = value
        End Set
    End Property

    ''' <summary>
    ''' Frames voiceData and sends the same frame to every connected terminal of the channel except
    ''' the one whose socket handle matches excludeTcp. In single-test mode the exclusion is dropped
    ''' and every connected terminal receives it. This overload has no forced-turn gate and records
    ''' nothing in a send cache.
    ''' </summary>
    Public Sub SendVoiceMsgToAll(voiceData As Byte(), excludeTcp As TITCP, isSingleTest As Boolean, writeLog As Boolean, srcData() As Byte, cmd As EnumVoiceCmd, rst As EnumVoiceCmdResult)
        Try
            '126 控制 结果 数据长度 数据 127
            Dim data(voiceData.Length + 1 + 1 + 1 + 2 + 1 - 1) As Byte
            Dim index As Integer = 0
            data(index) = 126
            index += 1
            data(index) = cmd
            index += 1
            data(index) = rst
            index += 1
            ' The buffer reserves exactly two bytes for this length, so the layout holds only
            ' while ConvertShortToArray returns two bytes.
            Dim len As Byte() = ConvertShortToArray(voiceData.Length)
            Array.Copy(len, 0, data, index, len.Length)
            index += len.Length
            Array.Copy(voiceData, 0, data, index, voiceData.Length)
            index += voiceData.Length
            data(index) = 127
            Dim list = terminalManager.GetTerminalList()
            If list IsNot Nothing Then
                For Each ti As ClassTerminalLoginInfo In list
                    If isSingleTest Then
                        If ti.ITcp.Connected Then
                            ti.ITcp.Send(data)
                        End If
                    Else
                        ' excludeTcp is read only in this branch, so it may be Nothing in
                        ' single-test mode. If it is Nothing here, the exception goes to the Catch
                        ' and the rest of the broadcast is skipped.
                        If ti.ITcp.socketHandle <> excludeTcp.socketHandle Then
                            If ti.ITcp.Connected Then
                                ti.ITcp.Send(data)
                            End If

                        End If

                    End If
                Next
            End If
            If writeLog Then
                My.Application.Log.WriteEntry("SendVoiceMsgToAllTcp:" & BitConverter.ToString(data))
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceChannel_SendVoiceMsgToAllTcp")
        End Try
    End Sub
    ''' <summary>
    ''' Broadcasts a framed dispatch message. While a forced turn is active, a call from anyone
    ''' other than a non-empty ForceMan is dropped silently. 非语音叫车下发 goes only to the terminals
    ''' named in sendTidList. Every other command goes to the whole channel, narrowed to one zone
    ''' when the pressed key is a digit and filtered by load state when the company enables that. In
    ''' non-test mode, each frame actually sent is also added to sendCache with its command,
    ''' terminal ID and connection.
    ''' </summary>
    Public Sub SendVoiceMsgToAll(voiceData As Byte(), srcTid As String, isSingleTest As Boolean, writeLog As Boolean, srcData() As Byte, cmd As EnumVoiceCmd, rst As EnumVoiceCmdResult, sendCache As ClassTaxiVoiceSendCache, sendTidList As List(Of String), positionHash As Hashtable, companyInfo As ClassTaxiCompanyInfo, cvc As ClassTaxiCallVoiceChannel, zonesTerminalsManager As ClassZonesTerminalsManager)
        Try
            If Me.IsForceSpeak Then
                ' An empty ForceMan lets every source through, even during a forced turn.
                If Me.ForceMan.Length > 0 And srcTid <> Me.ForceMan Then
                    Return
                End If
            End If
            '126 控制 结果 数据长度 数据 127
            Dim data(voiceData.Length + 1 + 1 + 1 + 2 + 1 - 1) As Byte
            Dim index As Integer = 0
            data(index) = 126
            index += 1
            data(index) = cmd
            index += 1
            data(index) = rst
            index += 1
            Dim len As Byte() = ConvertShortToArray(voiceData.Length)
            Array.Copy(len, 0, data, index, len.Length)
            index += len.Length
            Array.Copy(voiceData, 0, data, index, voiceData.Length)
            index += voiceData.Length
            data(index) = 127

            Select Case cmd
                Case EnumVoiceCmd.非语音叫车下发
                    Dim sb As New System.Text.StringBuilder()
                    For Each s In sendTidList
                        sb.Append(s + ",")
                    Next

                    Dim list = terminalManager.GetTerminalList()
                    If list IsNot Nothing Then
                        For Each ti As ClassTerminalLoginInfo In list
                            If isSingleTest Then
                                If ti.ITcp.Connected Then
                                    ti.ITcp.Send(data)
                                End If
                            Else
                                ' A terminal must be named in sendTidList and must not be the
                                ' source. Single-test mode above ignores sendTidList and sends to
                                ' every connected terminal without caching.
                                If ti.terminalID <> srcTid And (sendTidList.IndexOf(ti.terminalID) <> -1) Then
                                    If ti.ITcp.Connected Then
                                        ti.ITcp.Send(data)
                                        sendCache.Add(data, cmd, ti.terminalID, ti.ITcp)
                                        If writeLog Then
                                            My.Application.Log.WriteEntry(String.Format("给{0}发送来自{1}的数据，命令为{2},命令结果为：{3}，发送数据为：{4}", ti.terminalID, srcTid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), [Enum].GetName(GetType(EnumVoiceCmdResult), rst), BitConverter.ToString(data)))
                                        End If
                                    Else
                                        If writeLog Then
                                            My.Application.Log.WriteEntry(String.Format("终端不在线，给{0}发送来自{1}的数据，命令为{2},命令结果为：{3}，发送数据为：{4}", ti.terminalID, srcTid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), [Enum].GetName(GetType(EnumVoiceCmdResult), rst), BitConverter.ToString(data)))
                                        End If

                                    End If
                                Else
                                    If writeLog Then
                                        My.Application.Log.WriteEntry(String.Format("源终端与目的终端相同，不发送数据。给{0}发送来自{1}的数据，命令为{2},命令结果为：{3}，发送数据为：{4}", ti.terminalID, srcTid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), [Enum].GetName(GetType(EnumVoiceCmdResult), rst), BitConverter.ToString(data)))
                                    End If
                                End If
                            End If

                        Next
                    Else
                        My.Application.Log.WriteEntry(String.Format("非语音叫车下发,车辆列表不存在，不发送数据。给{0}发送来自{1}的数据，命令为{2},命令结果为：{3}，发送数据为：{4}", "", srcTid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), [Enum].GetName(GetType(EnumVoiceCmdResult), rst), BitConverter.ToString(data)))
                    End If


                Case Else
                    Dim list = terminalManager.GetTerminalList()

                    If cvc.pressKey <> -1 Then
                        My.Application.Log.WriteEntry(String.Format("判断出了按键,srcTid:{0}, companyID:{1}, companyName:{2}, cvc.pressKey:{3}", srcTid, companyInfo.companyID, companyInfo.companyName, cvc.pressKey))
                    End If

                    '按键如果是0-9
                    If cvc.pressKey <> -1 And cvc.pressKey >= Asc("0") And cvc.pressKey <= Asc("9") Then
                        Dim zoneIndex As Integer = Val(Chr(cvc.pressKey))
                        Dim vehiclesIndex As List(Of String) = zonesTerminalsManager.GetZoneVehiclesByZoneIndex(zoneIndex)
                        ' If the zone has no vehicles or returns Nothing, list stays the full
                        ' channel list, so the message reaches every terminal rather than none.
                        If vehiclesIndex IsNot Nothing AndAlso vehiclesIndex.Count > 0 Then

                            '取按键区域下的数据

                            list = (From ti In list
                                Where vehiclesIndex.IndexOf(ti.terminalID) <> -1).ToList

                            ' Builds a comma-led string such as ",T1,T2" for the log. It lists
                            ' only zone vehicles that are also in this channel.
                            Dim str = ""
                            For Each t In list
                                str = str & "," & t.terminalID

                            Next
                            My.Application.Log.WriteEntry(String.Format("给区域:{0}内的列表发送：{1}", zoneIndex, str))

                        Else
                            My.Application.Log.WriteEntry(String.Format("区域内终端列表为空:{0}", zoneIndex))
                        End If

                    End If

                    If list IsNot Nothing Then
                        For Each ti As ClassTerminalLoginInfo In list
                            If isSingleTest Then
                                If ti.ITcp.Connected Then
                                    ti.ITcp.Send(data)
                                End If
                            Else
                                ' The load-state filter applies only when companyInfo is set,
                                ' isEnableLoadOffAccept is True and positionHash holds a
                                ' ClassSendMsg for the terminal. Hashtable.Item returns Nothing
                                ' for a missing key, so terminals with no position entry are never
                                ' filtered out.
                                If companyInfo IsNot Nothing Then
                                    If companyInfo.isEnableLoadOffAccept Then
                                        Dim pinfo = CType(positionHash.Item(ti.terminalID), ClassSendMsg)
                                        If pinfo IsNot Nothing Then
                                            ' Normal polarity keeps terminals reporting 未知, 正转 or
                                            ' 停转 and skips the rest. Reversed polarity keeps only
                                            ' 反转. Continue For skips both the send and the cache
                                            ' entry for that terminal.
                                            If companyInfo.isLoadOnReverse = False Then
                                                Select Case pinfo.IsLoadOn
                                                    Case EnumLoadOnState.未知, EnumLoadOnState.正转, EnumLoadOnState.停转
                                                        ''已在上面发送了 不重复发送
                                                    Case Else
                                                        Continue For
                                                End Select
                                            ElseIf companyInfo.isLoadOnReverse = True Then
                                                If pinfo.IsLoadOn <> EnumLoadOnState.反转 Then
                                                    ''已在上面发送了 不重复发送
                                                    Continue For
                                                End If

                                            End If

                                        Else
                                            '没有该终端的定位数据


                                        End If
                                    Else

                                    End If
                                Else

                                End If


                                ' Outside single-test mode the source never receives its own
                                ' message, though the skip is still logged.
                                If ti.terminalID <> srcTid Then
                                    If ti.ITcp.Connected Then
                                        ti.ITcp.Send(data)
                                        sendCache.Add(data, cmd, ti.terminalID, ti.ITcp)
                                        If writeLog Then
                                            My.Application.Log.WriteEntry(String.Format("给{0}发送来自{1}的数据，命令为{2},命令结果为：{3}，发送数据为：{4}", ti.terminalID, srcTid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), [Enum].GetName(GetType(EnumVoiceCmdResult), rst), BitConverter.ToString(data)))
                                        End If
                                    Else
                                        If writeLog Then
                                            My.Application.Log.WriteEntry(String.Format("终端不在线，给{0}发送来自{1}的数据，命令为{2},命令结果为：{3}，发送数据为：{4}", ti.terminalID, srcTid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), [Enum].GetName(GetType(EnumVoiceCmdResult), rst), BitConverter.ToString(data)))
                                        End If

                                    End If
                                Else
                                    If writeLog Then
                                        My.Application.Log.WriteEntry(String.Format("源终端与目的终端相同，不发送数据。给{0}发送来自{1}的数据，命令为{2},命令结果为：{3}，发送数据为：{4}", ti.terminalID, srcTid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), [Enum].GetName(GetType(EnumVoiceCmdResult), rst), BitConverter.ToString(data)))
                                    End If
                                End If

                            End If

                        Next
                    Else
                        My.Application.Log.WriteEntry(String.Format("语音叫车下发,车辆列表不存在，不发送数据。给{0}发送来自{1}的数据，命令为{2},命令结果为：{3}，发送数据为：{4}", "", srcTid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), [Enum].GetName(GetType(EnumVoiceCmdResult), rst), BitConverter.ToString(data)))
                    End If


            End Select


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceChannel_SendVoiceMsgToAll")
        End Try
    End Sub

    ''' <summary>
    ''' Sends one framed message to dstTcp only, behind the same forced-turn gate as the broadcast.
    ''' dstTid appears only in the log and is not checked against the channel's terminals. Nothing
    ''' is added to a send cache.
    ''' </summary>
    Public Sub SendVoiceMsgToSingle(voiceData As Byte(), srcTid As String, isSingleTest As Boolean, writeLog As Boolean, srcData() As Byte, cmd As EnumVoiceCmd, rst As EnumVoiceCmdResult, dstTcp As TITCP, dstTid As String)
        Try
            If Me.IsForceSpeak Then
                If Me.ForceMan.Length > 0 And srcTid <> Me.ForceMan Then
                    Return
                End If
            End If


            '126 控制 结果 数据长度 数据 127
            Dim data(voiceData.Length + 1 + 1 + 1 + 2 + 1 - 1) As Byte
            Dim index As Integer = 0
            data(index) = 126
            index += 1
            data(index) = cmd
            index += 1
            data(index) = rst
            index += 1
            Dim len As Byte() = ConvertShortToArray(voiceData.Length)
            Array.Copy(len, 0, data, index, len.Length)
            index += len.Length
            Array.Copy(voiceData, 0, data, index, voiceData.Length)
            index += voiceData.Length
            data(index) = 127

            dstTcp.Send(data)

            If writeLog Then
                My.Application.Log.WriteEntry(String.Format("叫车语音下发，当前通道:{0},强插:{1},是否在讲话:{2},强插人:{3},voiceData:{4},srcTid:{5},cmd:{6},result:{7},dstTid:{8}", Me.ChannelID, Me.IsForceSpeak, Me.IsSpeaking, Me.ForceMan, BitConverter.ToString(voiceData), srcTid, [Enum].GetName(GetType(EnumVoiceCmd), cmd), [Enum].GetName(GetType(EnumVoiceCmdResult), rst), dstTid))
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceChannel_SendVoiceMsgToSingle")
        End Try
    End Sub


    ''' <summary>
    ''' Relays one raw voice packet from the current speaker and records its payload. Packets from
    ''' anyone other than the forced speaker (during a forced turn) or the normal speaker are
    ''' dropped, so a terminal must first win ReqSpeaking or ForceSpeak. voiceData is forwarded
    ''' unchanged, without the 126/127 framing, while srcData is parsed for the recorded copy.
    ''' </summary>
    Public Sub SendVoice(voiceData As Byte(), srcTid As String, isSingleTest As Boolean, writeLog As Boolean, srcData() As Byte, src As String, srcChannel As Byte, dstChannel As Byte)
        Try
            If Me.IsForceSpeak Then
                If srcTid <> Me.ForceMan Then
                    If Me.isWriteLog Then
                        My.Application.Log.WriteEntry(String.Format("强插讲话人:{0}与当前允许强插讲话终端:{1}不一致，退出", srcTid, Me.ForceMan))
                    End If
                    Exit Sub
                End If
            Else
                ' With no normal turn, SpeakingTerminal is empty, so any non-empty srcTid is
                ' rejected here.
                If srcTid <> Me.SpeakingTerminal Then
                    If Me.isWriteLog Then
                        My.Application.Log.WriteEntry(String.Format("讲话人:{0}与当前允许讲话终端:{1}不一致，退出", srcTid, Me.SpeakingTerminal))
                    End If
                    Exit Sub
                End If
            End If

            SyncLock Me
            ' Each accepted packet pushes back the idle timeout. This happens before the channel
            ' 255 exit, so turns stay alive there too even though nothing is forwarded.
            lastSpeakingDateValue = Now()
            End SyncLock

            ' On channel 255 nothing is forwarded, and the payload is not appended to speakData
            ' either.
            If ChannelID = 255 Then
                If Me.isWriteLog Then
                    My.Application.Log.WriteEntry(String.Format("语音服务器频道，不需要下发。源终端:{0}，讲话终端:{1}", srcTid, Me.SpeakingTerminal))
                End If
                Exit Sub
            End If
            Dim list = terminalManager.GetTerminalList()
            If list IsNot Nothing Then
                For Each ti As ClassTerminalLoginInfo In list
                    If isSingleTest Then
                        If ti.ITcp.Connected Then
                            ti.ITcp.Send(voiceData)
                        End If
                    Else
                        If ti.terminalID <> srcTid Then
                            If ti.ITcp.Connected Then
                                ti.ITcp.Send(voiceData)
                                If writeLog Then
                                    My.Application.Log.WriteEntry(String.Format("SendVoice,srcTid:{0},dstTid:{1},chnanelID:{2},voiceData:{3}", srcTid, ti.terminalID, ChannelID, BitConverter.ToString(voiceData)))
                                End If
                            Else
                                If writeLog Then
                                    My.Application.Log.WriteEntry(String.Format("not connect SendVoice,srcTid:{0},dstTid:{1},chnanelID:{2},voiceData:{3}", srcTid, ti.terminalID, ChannelID, BitConverter.ToString(voiceData)))
                                End If

                            End If

                        End If
                    End If

                Next
            Else
                My.Application.Log.WriteEntry("sendVoice,tiList is nothing")
            End If

            ' srcData(0) gives the position of the one-byte result code within srcData, followed
            ' by a two-byte length. The payload therefore starts at that position + 3 and runs to
            ' the end. Example: a 20-byte srcData with srcData(0) = 4 gives copyLength 13, copied
            ' from index 7.
            Dim speakBeginIndex As Integer = srcData(0)

            '结果码 数据长度 数据
            Dim copyLength As Integer = srcData.Length - speakBeginIndex - 1 - 2
            ' If srcData(0) exceeds srcData.Length - 3, copyLength is negative and Array.Resize
            ' throws; the Catch logs it and nothing is recorded. The append is locked because
            ' EndSpeaking and the timer hand speakData to SpeakOverEvent under the same lock.
            ' Array.Resize allocates a new array whenever the size changes, so an array already
            ' given to handlers is not altered by later packets.
            SyncLock Me
            Dim speakDataLastLen As Integer = speakData.Length
            Array.Resize(speakData, speakDataLastLen + copyLength)
            '把本次数据保存起来
            Array.Copy(srcData, speakBeginIndex + 1 + 2, speakData, speakDataLastLen, srcData.Length - speakBeginIndex - 1 - 2)
            End SyncLock

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceChannel_sendVoice")
        End Try
    End Sub
    ''' <summary>
    ''' Forwards a raw voice packet to the one listening terminal listenTid, and never back to the
    ''' speaker. No speaker or forced-turn check is made, and lastSpeakingDateValue and speakData
    ''' are left alone. Channel 255 is skipped as in SendVoice, and single-test mode sends to every
    ''' connected terminal.
    ''' </summary>
    Public Sub SendVoiceForListen(voiceData As Byte(), listenTid As String, isSingleTest As Boolean, writeLog As Boolean, srcTid As String)
        Try
            If ChannelID = 255 Then
                My.Application.Log.WriteEntry(String.Format("语音服务器:{0}，讲话终端:{1}不需要下发", srcTid, Me.SpeakingTerminal))
                Exit Sub
            End If
            Dim list = terminalManager.GetTerminalList()
            If list IsNot Nothing Then
                For Each ti As ClassTerminalLoginInfo In list
                    If isSingleTest Then
                        If ti.ITcp.Connected Then
                            ti.ITcp.Send(voiceData)
                            If writeLog Then
                                My.Application.Log.WriteEntry(String.Format("SendVoiceForListen:listenTid:{0}, isSingleTest:{1}, srcTid:{2},data:{3}", listenTid, isSingleTest, srcTid, BitConverter.ToString(voiceData)))
                            End If
                        Else
                            If writeLog Then
                                My.Application.Log.WriteEntry(String.Format("未连接SendVoiceForListen:listenTid:{0}, isSingleTest:{1}, srcTid:{2},data:{3}", listenTid, isSingleTest, srcTid, BitConverter.ToString(voiceData)))
                            End If

                        End If

                    Else
                        '如果是监听终端，且发言终端不是监听终端
                        If ti.terminalID = listenTid And listenTid <> srcTid Then
                            If ti.ITcp.Connected Then
                                ti.ITcp.Send(voiceData)
                                If writeLog Then
                                    My.Application.Log.WriteEntry(String.Format("SendVoiceForListen:listenTid:{0}, isSingleTest:{1}, srcTid:{2},data:{3}", listenTid, isSingleTest, srcTid, BitConverter.ToString(voiceData)))
                                End If
                            Else
                                If writeLog Then
                                    My.Application.Log.WriteEntry(String.Format("未连接SendVoiceForListen:listenTid:{0}, isSingleTest:{1}, srcTid:{2},data:{3}", listenTid, isSingleTest, srcTid, BitConverter.ToString(voiceData)))
                                End If

                            End If
                        Else
                            ' This branch runs for every terminal other than the listener, as well
                            ' as when the listener is the speaker. With writeLog on, it therefore
                            ' writes one entry per other terminal for every packet.
                            If writeLog Then
                                My.Application.Log.WriteEntry(String.Format("srcTid=listenTid,SendVoiceForListen:listenTid:{0}, isSingleTest:{1}, srcTid:{2},data:{3}", listenTid, isSingleTest, srcTid, BitConverter.ToString(voiceData)))
                            End If

                        End If

                    End If

                Next
            Else
                If writeLog Then
                    My.Application.Log.WriteEntry(String.Format("tiList is nothing ,SendVoiceForListen:listenTid:{0}, isSingleTest:{1}, srcTid:{2},data:{3}", listenTid, isSingleTest, srcTid, BitConverter.ToString(voiceData)))
                End If

            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceChannel_sendVoice")
        End Try
    End Sub
    ''' <summary>
    ''' Holds the channel's terminal entries. Every send method iterates its GetTerminalList, and
    ''' membership changes go through AddTerminal and the two Remove methods.
    ''' </summary>
    Private WithEvents terminalManager As New ClassTerminalLoginInfoManager(10000, 3)

    ''' <summary>
    ''' ChannelID is set before AddTerminal because the channel-9 cap reads it, and AddTerminal's
    ''' result is ignored. speakData starts as a one-byte array from its initializer and is emptied
    ''' here, so the first recording has no leading byte.
    ''' </summary>
    Public Sub New(channelId As Byte, tid As String, itcp As TITCP, isWriteLog As Boolean)
        Me.ChannelID = channelId
        AddTerminal(tid, itcp)
        Me.isSpeakingValue = False
        Me.lastSpeakingDateValue = Now()
        Me.speakingTerminalValue = String.Empty

        Array.Resize(speakData, 0)
        Me.SpeakBeginTime = Now
        Me.isWriteLog = isWriteLog
    End Sub
    Public Function IsContainsTerminal(tid As String) As ClassTerminalLoginInfo
        Return terminalManager.IsContainsTerminal(tid)
    End Function
    ''' <summary>
    ''' Returns 成功 without checking whether tid was a member. A turn held by the removed terminal is
    ''' left in place until it ends or times out.
    ''' </summary>
    Public Function RemoveTerminal(tid As String) As EnumVoiceCmdResult
        terminalManager.RemoveTerminal(tid)
        Return EnumVoiceCmdResult.成功
    End Function
    Public Function RemoveAndDisconnectTerminal(tid As String) As EnumVoiceCmdResult
        terminalManager.RemoveAndDisconnectTerminal(tid)
        Return EnumVoiceCmdResult.成功
    End Function
    ''' <summary>
    ''' Only channel 9 has a cap: it returns -1 once the count already exceeds five, so the seventh
    ''' addition is refused. Otherwise tid and itcp are passed to UpDateVehicle with fixed GPS,
    ''' TCP-mode and "0" arguments, and 0 is returned.
    ''' </summary>
    Public Function AddTerminal(tid As String, itcp As TITCP) As Integer
        If Me.ChannelID = 9 And terminalManager.GetTerminalCount > 5 Then
            Return -1
        End If
        terminalManager.UpDateVehicle(tid, itcp, EnumIsValideGps.高精度, EnumTerminalLoginMode.tcp, "0")
        Return 0
    End Function
    Public ReadOnly Property IsSpeaking As Boolean
        Get
            Return Me.isSpeakingValue
        End Get
    End Property

    ''' <summary>
    ''' Grants the normal turn to terminal and is refused during a forced turn. If another terminal
    ''' holds the turn, channel 9 with at most five terminals hands it over at once and discards the
    ''' previous recording without SpeakOverEvent; elsewhere the result is 失败_通道被占用. A repeat
    ''' request from the current speaker returns 失败_您已在通话中 and changes nothing.
    ''' </summary>
    Public Function ReqSpeaking(terminal As String) As EnumVoiceCmdResult
        SyncLock Me
        If Me.IsForceSpeak Then
            Return EnumVoiceCmdResult.失败_当前有人在强插
        End If

        If Me.IsSpeaking Then
            If Me.SpeakingTerminal <> terminal Then
                ' Example: with 4 terminals on channel 9 the takeover is granted; with 6 the
                ' result is 失败_通道被占用.
                If Me.ChannelID = 9 And terminalManager.GetTerminalCount <= 5 Then
                    If Me.isWriteLog Then
                        My.Application.Log.WriteEntry(terminal & " 9频道申请通话，被允许")
                    End If
                    Me.speakingTerminalValue = terminal
                    Me.isSpeakingValue = True
                    ' Resetting speakData and both times starts a fresh recording and a fresh
                    ' three-second idle window.
                    Array.Resize(speakData, 0)
                    Me.SpeakBeginTime = Now
                    Me.lastSpeakingDateValue = Now()
                    '开始启用超时处理定时器
                    With chkIsSpeakingTimer
                        .Interval = 1000
                        .Start()
                    End With

                    Return EnumVoiceCmdResult.成功
                Else
                    Return EnumVoiceCmdResult.失败_通道被占用
                End If

            End If

            Return EnumVoiceCmdResult.失败_您已在通话中
        Else

            Me.speakingTerminalValue = terminal
            Me.isSpeakingValue = True
            Array.Resize(speakData, 0)
            Me.SpeakBeginTime = Now
            Me.lastSpeakingDateValue = Now()
            '开始启用超时处理定时器
            With chkIsSpeakingTimer
                .Interval = 1000
                .Start()
            End With
            If Me.isWriteLog Then
                My.Application.Log.WriteEntry(terminal & " 申请通话，被允许")
            End If
            Return EnumVoiceCmdResult.成功
        End If
        End SyncLock

    End Function
    ''' <summary>
    ''' Only the current normal speaker can end the turn. SpeakOverEvent runs inside the lock before
    ''' the state is cleared, so handlers still see IsSpeaking as True and must not wait on another
    ''' thread that needs this channel. speakData is not emptied here; the next ReqSpeaking empties
    ''' it.
    ''' </summary>
    Public Function EndSpeaking(terminal As String) As EnumVoiceCmdResult
        SyncLock Me
        If Me.IsSpeaking Then
            If Me.SpeakingTerminal = terminal Then
                RaiseEvent SpeakOverEvent(Me, terminal, Me.ChannelID, Me.SpeakBeginTime, Now, speakData)
                Me.isSpeakingValue = False
                Me.speakingTerminalValue = ""
                Return EnumVoiceCmdResult.成功
            Else
                Return EnumVoiceCmdResult.失败_别人在占用通道您无法结束
            End If
        Else
            Return EnumVoiceCmdResult.失败_您未在通话无法结束
        End If
        End SyncLock

    End Function
    ''' <summary>
    ''' Raised when a normal or forced turn ends through EndSpeaking, EndForceSpeak or the timer.
    ''' data is the speakData array that SendVoice has accumulated.
    ''' </summary>
    Public Event SpeakOverEvent(o As Object, tid As String, channelId As Byte, startTime As DateTime, endTime As DateTime, data As Byte())
    ''' <summary>
    ''' Time of the last accepted voice packet or turn start, which the timer compares with Now. The
    ''' constructor overwrites the Date.MinValue initializer.
    ''' </summary>
    Private lastSpeakingDateValue As DateTime = Date.MinValue
    Public ReadOnly Property LastSpeakingDate As DateTime
        Get
            Return lastSpeakingDateValue
        End Get
    End Property
    ''' <summary>
    ''' Turn state. The turn methods and the timer handler change it only while holding the instance
    ''' lock.
    ''' </summary>
    Private forceManValue As String
    Private isForceSpeakValue As Boolean
    Private isSpeakingValue As Boolean
    Private speakingTerminalValue As String
    Public ReadOnly Property SpeakingTerminal As String
        Get
            Return Me.speakingTerminalValue
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return String.Format("ChannelID:{0}, ForceMan:{1}, IsForceSpeak:{2}, IsSpeaking:{3}, LastSpeakingDate:{4}, SpeakBeginTime:{5}, SpeakBeginTime:{6}, SpeakingTerminal:{7}, terminalManagerCount:{8},tidList:{9}", Me.ChannelID, Me.ForceMan, Me.IsForceSpeak, Me.IsSpeaking, Me.LastSpeakingDate, Me.SpeakBeginTime, Me.SpeakBeginTime, Me.SpeakingTerminal, Me.terminalManager.GetTerminalCount, Me.GetTerminalListStr)
    End Function
    ''' <summary>
    ''' Each ID is preceded by a space, for example " T1 T2". If the list is Nothing, the loop
    ''' throws, the exception is logged and "" is returned.
    ''' </summary>
    Public Function GetTerminalListStr() As String
        Try
            Dim sb As New System.Text.StringBuilder
            Dim list = Me.terminalManager.GetTerminalList
            For Each li As ClassTerminalLoginInfo In list
                sb.AppendFormat(" {0}", li.terminalID)
            Next
            Return sb.ToString
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTerminalListStr")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Payload recorded for the current turn. Every size change replaces it with a new array.
    ''' </summary>
    Private speakData() As Byte = New Byte(0) {}
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread. This handler and ReqSpeaking,
    ''' SendVoice, EndSpeaking and the forced-turn methods lock the channel around the shared fields.
    ''' </summary>
    Private Sub chkIsSpeakingTimer_Tick(sender As Object, e As System.EventArgs) Handles chkIsSpeakingTimer.Elapsed
        Try
            SyncLock Me
            If Me.IsSpeaking Then

                ' Example: the last packet 4 seconds ago gives d = 4 > 3, so the turn ends; at 3
                ' seconds it continues.
                Dim d As Integer = DateDiff(DateInterval.Second, Me.lastSpeakingDateValue, Now())

                If d > 3 Then
                    RaiseEvent SpeakOverEvent(Me, Me.SpeakingTerminal, Me.ChannelID, Me.SpeakBeginTime, Now, speakData)

                    Me.isSpeakingValue = False
                    Me.speakingTerminalValue = ""

                End If
            End If

            ' The forced turn is checked separately against the same timestamp, so a leftover
            ' normal turn and a forced turn can both end in one tick.
            If Me.IsForceSpeak Then
                Dim d As Integer = DateDiff(DateInterval.Second, Me.lastSpeakingDateValue, Now())
                If d > 3 Then
                    '强插人重叠结束的处理
                    RaiseEvent SpeakOverEvent(Me, Me.ForceMan, Me.ChannelID, Me.SpeakBeginTime, Now, speakData)

                    '强插责任人发出通讯完毕消息(发送的时候强制主叫按键清除)
                    RaiseEvent RemoveTimeOutForceSpeaker(Me, Me.ForceMan, Me.ChannelID)
                    ' Both events above received ForceMan before it is cleared here, so handlers
                    ' get the forced speaker's ID.
                    Me.isForceSpeakValue = False
                    Me.forceManValue = ""
                End If
            End If
            End SyncLock

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "chkIsSpeakingTimer_Tick")
        End Try

    End Sub
    ''' <summary>
    ''' Raised with the forced speaker's ID and the channel when a forced turn ends, either through
    ''' EndForceSpeak or through the idle timeout.
    ''' </summary>
    Public Event RemoveTimeOutForceSpeaker(o As Object, forceMan As String, reportChanel As Byte)

End Class
End Namespace
