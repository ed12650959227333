Namespace Voice
''' <summary>
''' Takes framed packets from voice terminals and routes each to a per-user ClassTaxiVoiceUserID
''' held in voiceHash, answering most of them through SendAckCmd. Call uploads, driver acceptances
''' and speech end up as events for the host. It also turns text (non-voice) taxi-call rows into
''' calls on a logged-in user and sends acceptance SMS. It keeps call indexes and driver-ack records
''' in two files between runs. INitZipCode must run first because it sets databaseStr and loads the
''' zip and company tables. ReadVoiceHash must run before a user's first login for that user's saved
''' state to be restored.
''' </summary>
<Serializable()> _
Public Class ClassTaxiVoiceManager
    ''' <summary>
    ''' Used only by the two acceptance-success handlers to record an SMS the gateway answered. The
    ''' record holds the call index, the user id, the plate and the text, and is written with
    ''' databaseStr.
    ''' </summary>
    Dim yuJingSmsManager As New ZenriRen.ClassZenrirenYujingSmsManager
    ''' <summary>
    ''' Used only by EndTaxiDriverHttp. When the passenger has cancelled, it inserts an ack row
    ''' whose driver fields are all empty.
    ''' </summary>
    Dim taxiDriverAckInfoManager As New ClassTaxiDriverAckInfoManager
    ''' <summary>
    ''' Created in the constructor and never replaced. Entries are removed by tid when a terminal
    ''' confirms 叫车语音下发 or 非语音叫车下发. The cache itself is handed to BatchEndUpLoadVoice and
    ''' BatchFirstVoice.
    ''' </summary>
    Dim voiceSendCache As ClassTaxiVoiceSendCache 'voice下发数据缓存
    ''' <summary>
    ''' Loaded by INitZipCode. GetServerZipCode maps a departure address to an entry whose
    ''' regionName and cityName select companies for text calls. CompactAddrXian shortens driver
    ''' addresses before they are broadcast or sent by SMS.
    ''' </summary>
    Dim zipCodeManager As New ClassZipCodeManager
    ''' <summary>
    ''' headFlag and endFlag delimit every frame, both when BatchRec parses input and when GetAckCmd
    ''' builds output. BatchRec looks for the first byte equal to headFlag anywhere in the buffer,
    ''' so leading bytes that are not 126 are skipped.
    ''' </summary>
    Const headFlag As Byte = 126
    Const endFlag As Byte = 127
    ''' <summary>
    ''' Keyed by phone number and holding the result of Clone for each list item. A hit refuses a
    ''' voice call at 结束上传接车语音确认 and skips a text-call row in BatchTaxiCallMsgTmpAdd.
    ''' </summary>
    Dim blackPhoneHash As Hashtable = Hashtable.Synchronized(New Hashtable) '存储黑名单表
    ''' <summary>
    ''' Resolves a plate number and an owner mobile from the last 12 characters of a tid when a
    ''' driver accepts a call.
    ''' </summary>
    Dim vehicleInfoManager As New ClassVehicleInfoManager
    ''' <summary>
    ''' Loaded in INitZipCode. It supplies the company list that text calls are matched against. It
    ''' also supplies the company record (name, service phone, isSendSms) that decides whether an
    ''' acceptance SMS is sent.
    ''' </summary>
    Dim taxiCompanyInfoManager As New ClassTaxiCompanyInfoManager
    ''' <summary>
    ''' One ClassTaxiVoiceUserID per user id. ChannelUpdate creates it on the first login or
    ''' heartbeat, and nothing in this class ever removes it. Text calls look it up by companyID, so
    ''' a company receives text calls only while a user with that exact id is present.
    ''' </summary>
    Dim voiceHash As Hashtable = Hashtable.Synchronized(New Hashtable) '写入语音表
    ''' <summary>
    ''' Maps a user id to a ClassTaxiUserIDCallID. SaveVoiceHash adds to it and ReadVoiceHash
    ''' replaces it. InitCallIDByUserID reads and removes a user's entry the first time that user is
    ''' created.
    ''' </summary>
    Dim lastUserIdCallIdHash As Hashtable = Hashtable.Synchronized(New Hashtable)  '上次关闭时候的callid hash
    ''' <summary>
    ''' Maps a user id to the SortedDictionary of driver ack times taken from that user. Unlike the
    ''' call-id table, restoring an entry does not remove it.
    ''' </summary>
    Dim lastDriverAckHash As Hashtable = Hashtable.Synchronized(New Hashtable)  '上次关闭时候的driverack hash
    ''' <summary>
    ''' Both files sit in the application directory. SaveVoiceHash rewrites each one whole
    ''' (FileMode.Create), and ReadVoiceHash loads them back.
    ''' </summary>
    Dim voiceHashFile As String = My.Application.Info.DirectoryPath & "\" & "voiceHash.mem"
    Dim driverAckHashFile As String = My.Application.Info.DirectoryPath & "\" & "driverAckHashFile.mem"
    ''' <summary>
    ''' Empty until INitZipCode runs. Cancellation checks, text calls, SMS records, zone reloads and
    ''' new heartbeat users all read it, so these need INitZipCode to have run first.
    ''' </summary>
    Dim databaseStr As String = ""

    Public Function GetZipCodeManager() As ClassZipCodeManager
        Return zipCodeManager
    End Function
    ''' <summary>
    ''' A Nothing list leaves the current table unchanged. Any other list, even an empty one, clears
    ''' the table and rebuilds it. For duplicate numbers the first entry in the list is kept and
    ''' later ones are ignored.
    ''' </summary>
    Public Sub SetBlackPhoneList(bpl As List(Of ClassTaxiCallPhoneBlack))
        If bpl IsNot Nothing Then
            blackPhoneHash.Clear()
            For Each ctcpb As ClassTaxiCallPhoneBlack In bpl
                If Not blackPhoneHash.ContainsKey(ctcpb.tel) Then blackPhoneHash.Add(ctcpb.tel, ctcpb.Clone)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Concatenates every user's GetPositionList into one new list. The order follows Hashtable
    ''' enumeration and is therefore not defined.
    ''' </summary>
    Public Function GetPositionList() As List(Of ClassSendMsg)
        Dim holder As New List(Of ClassSendMsg)
        Dim o As ClassTaxiVoiceUserID
        For Each o In voiceHash.Values
            holder.AddRange(o.GetPositionList)
        Next
        Return holder
    End Function

    '保存voiceHash文件
    Public Sub SaveVoiceHash()
        ' A user's current call index is stored only when no entry for that user exists yet. After
        ' a first save, a later save in the same run therefore keeps the earlier index. The
        ' driver-ack record, in contrast, is replaced every time. A failure on one user is logged
        ' and the loop moves on to the next.
        Try
            '存储key=useridvalue=ClasstaxiUserIdcallid
            Dim o As ClassTaxiVoiceUserID
            For Each o In voiceHash.Values
                Try
                    ' The Hashtable indexer returns Nothing for a missing key instead of throwing,
                    ' and the check below depends on that.
                    Dim utc As ClassTaxiUserIDCallID = lastUserIdCallIdHash(o.UserId)
                    If utc Is Nothing Then
                        utc = New ClassTaxiUserIDCallID(o.UserId, o.GetCallIndex)
                        lastUserIdCallIdHash.Add(o.UserId, utc)
                        My.Application.Log.WriteEntry(String.Format("保存,userID:{0},callIndex:{1}", utc.UserID, utc.CallID))
                    End If
                    lastDriverAckHash(o.UserId) = o.GetdriverAckRecordHash
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveVoiceHash111")
                End Try
            Next
            ' Both files are written even when the loop logged errors. The tables still hold
            ' entries restored from file for users that never logged in during this run, so those
            ' entries are carried into the next run.
            ModulePublicFunction.SaveMemFileFromHashtable(voiceHashFile, lastUserIdCallIdHash, "SaveVoiceHashFile", IO.FileMode.Create)
            ModulePublicFunction.SaveMemFileFromHashtable(driverAckHashFile, lastDriverAckHash, "SaveDriverAckHashFile", IO.FileMode.Create)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveVoiceHash")
        End Try
    End Sub
    '读取voiceHash文件
    Public Sub ReadVoiceHash()
        ' A file that yields Nothing leaves the current table in place. Otherwise the loaded table
        ' replaces the field entirely, discarding anything added earlier in this run.
        ' InitCallIDByUserID consults the table only when a user is first created, so this must
        ' run before the terminals log in.
        Try
            Dim re As Hashtable = ReadMemFile2Hashtable(voiceHashFile)
            If re IsNot Nothing Then
                lastUserIdCallIdHash = re
            End If
            Dim deHash As Hashtable = ReadMemFile2Hashtable(driverAckHashFile)
            If deHash IsNot Nothing Then
                lastDriverAckHash = deHash
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadVoiceHash")
        End Try
    End Sub
    ''' <summary>
    ''' Raised at the end of INitZipCode with the two loaded managers, and only after both loads
    ''' have returned.
    ''' </summary>
    Public Event DBInitOk(ByVal sender As Object, ByVal zipCodeManager As ClassZipCodeManager, ByVal tci As ClassTaxiCompanyInfoManager)
    ''' <summary>
    ''' Stores the connection string, loads zip codes, then loads companies, then raises DBInitOk.
    ''' There is no Try here, so an exception from either load reaches the caller and DBInitOk is
    ''' not raised.
    ''' </summary>
    Public Sub INitZipCode(ByVal dbStr As String)
        databaseStr = dbStr
        My.Application.Log.WriteEntry("开始初始化Zipcode")
        zipCodeManager.InitFromDB(dbStr)
        My.Application.Log.WriteEntry("结束初始化Zipcode，开始初始化taxicompanyInfo")
        taxiCompanyInfoManager.Init(dbStr)
        My.Application.Log.WriteEntry("结束初始化taxicompanyInfo")

        RaiseEvent DBInitOk(Me, zipCodeManager, taxiCompanyInfoManager)
    End Sub


#Region "初始化查询上次关闭的callid"
    ''' <summary>
    ''' Restores a freshly created user's saved state so its call numbering and driver-ack history
    ''' continue from the last saved run. Zones are reloaded afterwards, whether or not anything was
    ''' saved for this user.
    ''' </summary>
    Public Sub InitCallIDByUserID(ByVal userID As String)
        Try
            Dim ctuci As ClassTaxiUserIDCallID = lastUserIdCallIdHash(userID)

            If Not ctuci Is Nothing Then
                ' The lookup uses the user id stored inside the saved entry, not the userID
                ' parameter.
                Dim u As ClassTaxiVoiceUserID = voiceHash(ctuci.UserID)
                If Not u Is Nothing Then '如果u是nothing呢，也应该将其去掉，因为ctuci可以内存中取得。
                    '如果没有抢到 userid不是nothing，抢到了也最好测试一下
                    If ctuci.CallID > 65530 Then
                        u.SetCallIndex(0)
                    Else
                        u.SetCallIndex(ctuci.CallID)
                    End If
                End If
                ' The entry is removed even when no user was found, so the saved index is used at
                ' most once.
                lastUserIdCallIdHash.Remove(userID)
                '恢复处理司机抢单次数
                Dim lastackHash As SortedDictionary(Of String, Date) = lastDriverAckHash(userID)
                If Not lastackHash Is Nothing Then
                    u.SetdriverAckRecordHash(lastackHash)
                End If
            End If

            ' This runs outside the If, so every new user gets its zone terminals reloaded from
            ' databaseStr.
            ReinitZonesByCompanyId(userID)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitCallIDByUserID" & userID)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Raised by BatchRec when it cannot take a well-formed frame from the buffer. The sender and
    ''' errPacket arguments are both the received buffer.
    ''' </summary>
    Public Event RecErrPacket(ByVal o As Object, ByVal errPacket() As Byte, ByVal remainPacket() As Byte)
    ''' <summary>
    ''' Raised after an acceptance succeeds. It carries the winner's tid, plate and phone, the call
    ''' index, the company user id, the passenger phone, the resolved driver address, the source and
    ''' the position.
    ''' </summary>
    Public Event RecDriverAck(ByVal o As Object, ByVal ackTid As String, ByVal ackVno As String, ByVal ackDriverPhone As String, ByVal callIndex As UInt16, ByVal companyID As String, ByVal callPhoneNum As String, ByVal driverAddr As String, ByVal callSrc As EnumAccessDeviceType, ByVal ackLng As Double, ByVal ackLat As Double)
    ''' <summary>
    ''' Raised for each outcome of a driver acceptance, whether success or failure. On failure most
    ''' text fields are empty strings; on success the last text argument is the SMS text.
    ''' </summary>
    Public Event SendTaxiCallSms(ByVal o As Object, ByVal callPhone As String, ByVal ackTid As String, ByVal ackVno As String, ByVal ackDriverPhone As String, ByVal ackAddr As String, ByVal taxiCompanyName As String, ByVal result As EnumVoiceCmdResult, ByVal callId As UInt16, ByVal companyID As String, ByVal sendSms As String, ByVal callSrc As EnumAccessDeviceType, ByVal lng As Decimal, ByVal lat As Decimal)
    ''' <summary>
    ''' Raised from 人工派单消息转发确认 with the phone number read from the packet, but only when the user
    ''' exists.
    ''' </summary>
    Public Event NeedSendCallPhoneToMobile(ByVal o As Object, ByVal callPhone As String, ByVal ackTid As String)
    ''' <summary>
    ''' Raised for every 申请上传叫车语音确认 with its result code. On success it carries the new call index.
    ''' Coordinates come from the position stored for the terminal, or are 0 when the user is
    ''' unknown.
    ''' </summary>
    Public Event TaxiCall(ByVal o As Object, ByVal phoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal callChannel As Byte, ByVal result As EnumVoiceCmdResult, ByVal callId As UInt16, ByVal companyID As String, ByVal callData As Byte(), ByVal lng As Decimal, ByVal lat As Decimal)
    ''' <summary>
    ''' Re-raised unchanged from each ClassTaxiVoiceUserID through TaxiCallVoiceRcvEndSubEvent.
    ''' </summary>
    Public Event TaxiCallVoiceRcvEnd(ByVal o As Object, ByVal phoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal callChannel As Byte, ByVal result As EnumVoiceCmdResult, ByVal callId As UInt16, ByVal companyID As String, ByVal callData As Byte(), ByVal dbSn As Integer)
    ''' <summary>
    ''' Raised when an acceptance succeeds. The text path fills departure and destination from the
    ''' call-message row; the voice path passes empty strings.
    ''' </summary>
    Public Event NeedSendCallUserinfoToDriver(ByVal sender As Object, ByVal callPhone As String, ByVal depAddr As String, ByVal destAddr As String, ByVal ackTid As String, ByVal ackVno As String)

    ''' <summary>
    ''' Reads and updates the call-message rows. It checks whether the passenger cancelled, writes
    ''' an assigned call index (or -2) back to a row by sn, and fetches addresses after an
    ''' acceptance.
    ''' </summary>
    Dim taxiCallMsgManager As New ClassTaxiCallMsgManager
    ''' <summary>
    ''' Frame layout: head 126, cmd (1 byte), tid (10 bytes read by GetBCDStr), a 5-byte field,
    ''' channel (1), data length (2), data, end flag 127, giving 21 bytes of fixed overhead. For
    ''' example, with the head at index 0 and a length of 3, 24 bytes are needed. If 30 bytes
    ''' arrived, the remaining 6 are parsed by a recursive call.
    ''' </summary>
    Public Sub BatchRec(ByVal recBytes() As Byte, ByVal itcp As TITCP, ByVal isSingleTest As Boolean, ByVal writeFile As Boolean, ByRef remainData() As Byte, ByVal smsCustomerId As Integer, ByVal smsUserName As String, ByVal smsPwd As String, ByVal gaoDeKey As String, ByVal dbStr As String)
        Try
            Dim headIndex As Integer
            Dim flag As Byte
            Dim tid As String
            Dim channelID As Byte
            Dim cmd As EnumVoiceCmd
            Dim data() As Byte
            Dim length As Integer
            Dim isEndFlagRight As Byte
            Dim vno As String
            Dim emptyData(0) As Byte

            ' emptyData is created with one element and then resized to zero length. It is the
            ' empty payload used for every plain ack.
            Array.Resize(emptyData, 0)

            ' Fewer than 21 bytes cannot hold a frame, so the buffer is reported as an error with
            ' an empty remainder.
            If recBytes.Length >= 21 Then
                headIndex = Array.IndexOf(recBytes, headFlag)
                ' Bytes before the first 126 are ignored. If fewer than 21 bytes remain from the
                ' head onward, the buffer is reported as an error.
                If headIndex >= 0 And recBytes.Length - headIndex >= 21 Then
                    flag = recBytes(headIndex)
                    headIndex += 1
                    cmd = recBytes(headIndex)
                    headIndex += 1
                    tid = GetBCDStr(recBytes, 10, headIndex)
                    headIndex += 10
                    ' The 5-byte field is read into vno but passed to BatchRecEntirePacket as its
                    ' userID, so it is the key into voiceHash.
                    vno = GetBCDStr(recBytes, 5, headIndex)
                    headIndex += 5
                    channelID = recBytes(headIndex)
                    headIndex += 1
                    length = GetShortFromByteArray(recBytes, headIndex)
                    headIndex += 2
                    ' At this point headIndex is 20 bytes past the head flag (1+1+10+5+1+2), so
                    ' headIndex - 20 is the head's position. remainData receives everything from
                    ' the frame start to the end of the buffer, for the caller to prepend to its
                    ' next read. For example, with the head at 4, a 30-byte buffer and a length of
                    ' 10: headIndex is 24, 30 < 35, and remainData gets bytes 4 to 29 (26 bytes).
                    If recBytes.Length < length + headIndex + 1 Then
                        remainData = New Byte(recBytes.Length - (headIndex - 20) - 1) {}
                        Array.Copy(recBytes, headIndex - 20, remainData, 0, remainData.Length)
                        Return
                    Else
                        ReDim data(length - 1)
                        Array.Copy(recBytes, headIndex, data, 0, length)
                        headIndex += length
                        ' The check above guarantees the byte after the payload exists. If it is
                        ' not endFlag, the whole buffer is reported and nothing after it is
                        ' parsed.
                        isEndFlagRight = recBytes(headIndex)
                        headIndex += 1
                        If isEndFlagRight = endFlag Then
                            ' Each complete frame is dispatched before the trailing bytes are
                            ' looked at, so frames in one buffer are handled in arrival order.
                            BatchRecEntirePacket(vno, channelID, tid, itcp, writeFile, emptyData, isSingleTest, data, cmd, smsCustomerId, smsUserName, smsPwd, gaoDeKey, dbStr, recBytes)
                            ' Trailing bytes go through BatchRec again with the same ByRef
                            ' remainData. As a result, a partial frame at the end of a multi-frame
                            ' buffer still reaches the caller.
                            If headIndex < recBytes.Length Then
                                Dim newArr(0) As Byte
                                Array.Resize(newArr, recBytes.Length - headIndex)
                                Array.Copy(recBytes, headIndex, newArr, 0, newArr.Length)
                                BatchRec(newArr, itcp, isSingleTest, writeFile, remainData, smsCustomerId, smsUserName, smsPwd, gaoDeKey, dbStr)
                            Else

                            End If
                        Else
                            ' Here remainData is passed along as it came in, not as an empty
                            ' array.
                            RaiseEvent RecErrPacket(recBytes, recBytes, remainData)
                        End If
                    End If
                Else
                    RaiseEvent RecErrPacket(recBytes, recBytes, remainData)
                End If
            Else
                RaiseEvent RecErrPacket(recBytes, recBytes, emptyData)
            End If
        Catch ex As Exception
            ' Any exception is logged with the whole buffer in hex, and remainData keeps whatever
            ' value it had.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceManager_BatchRec:" & BitConverter.ToString(recBytes))
        End Try
    End Sub
    ''' <summary>
    ''' 接收一个完整的包，执行命令
    ''' </summary>
    Private Sub BatchRecEntirePacket(ByVal userID As String, ByVal channelID As Byte, ByVal tid As String, ByVal itcp As TITCP, ByVal writeFile As Boolean, ByVal emptyData() As Byte, ByVal isSingleTest As Boolean, ByVal data() As Byte, ByVal cmd As EnumVoiceCmd, ByVal smsCustomerID As Integer, ByVal smsUserName As String, ByVal smsPwd As String, ByVal gaoDeKey As String, ByVal dbStr As String, ByVal recBytes() As Byte)
        ' Dispatches one complete frame by cmd, where userID is the 5-byte field and tid is the
        ' terminal. Login and heartbeat create the user when it is missing. Most other commands
        ' answer 失败_用户不存在 for an unknown user. Branches that read the payload index data directly,
        ' so a short payload throws and is logged by the outer Catch without any ack being sent.
        Try
            ' Defaults to 失败. Only the branches that compute a result overwrite it.
            Dim result As EnumVoiceCmdResult = EnumVoiceCmdResult.失败
            Select Case cmd
                Case EnumVoiceCmd.登陆确认
                    ' ChannelUpdate either refreshes an existing user's channel or creates the
                    ' user, which also restores the saved call index and reloads zones.
                    result = ChannelUpdate(userID, channelID, tid, itcp, writeFile)
                    ModuleFunction.SendAckCmd(EnumVoiceCmd.登陆确认, result, emptyData, itcp, writeFile, tid)

                Case EnumVoiceCmd.注销
                    result = ChannelDelete(userID, channelID, tid)
                    ModuleFunction.SendAckCmd(EnumVoiceCmd.注销, result, emptyData, itcp, writeFile, tid)

                Case EnumVoiceCmd.频道切换通知确认
                    ' data(0) is the channel being left, and the frame header carries the new one.
                    ' The old channel is removed first. Only if that returns 成功 is the new channel
                    ' registered; otherwise the deletion's failure code becomes the ack.
                    Dim lastChannelID As Byte = data(0)
                    Dim msg As EnumVoiceCmdResult = ChannelDelete(userID, lastChannelID, tid)
                    If msg = EnumVoiceCmdResult.成功 Then
                        result = ChannelUpdate(userID, channelID, tid, itcp, writeFile)
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.频道切换通知确认, result, emptyData, itcp, writeFile, tid)
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.频道切换通知确认, msg, emptyData, itcp, writeFile, tid)
                    End If

                Case EnumVoiceCmd.强插通话确认
                    ' This inner Try logs failures together with the payload and the whole buffer,
                    ' so exceptions here never reach the outer handler.
                    Try
                        Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                        If v IsNot Nothing Then
                            ' Only a terminal on channel 0 may force-speak. Any other channel is
                            ' refused with 失败_您没有强插权限.
                            If channelID <> 0 Then
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.强插通话确认, EnumVoiceCmdResult.失败_您没有强插权限, emptyData, itcp, writeFile, tid)
                                If writeFile Then
                                    My.Application.Log.WriteEntry(String.Format("强插通话,失败_您没有强插权限tid:{0}, channelID:{1}", tid, channelID))
                                End If
                            Else
                                Dim targetChannel As Byte = data(0)
                                ' The result of ReqForceSpeak is the ack code. The broadcast of
                                ' voice content below runs whatever that result was.
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.强插通话确认, v.ReqForceSpeak(targetChannel, tid, itcp, writeFile, emptyData), emptyData, itcp, writeFile, tid)
                                If writeFile Then
                                    My.Application.Log.WriteEntry(String.Format("强插通话,强插通话确认tid:{0}, channelID:{1},targetChannel:{2}", tid, channelID, targetChannel))
                                End If
                                '给所有人发送强插通话内容3
                                If data.Length > 1 Then '可能发来的包不包含通话内容
                                    ' The voice content follows the target-channel byte. For a
                                    ' 5-byte payload, tmpData holds bytes 1 to 4 (4 bytes).
                                    Dim tmpData(data.Length - 1 - 1) As Byte
                                    Array.Copy(data, 1, tmpData, 0, tmpData.Length)
                                    v.SendVoiceMsgToAll(tid, itcp, isSingleTest, writeFile, tmpData, EnumVoiceCmd.其他终端申请通话通知, EnumVoiceCmdResult.成功)
                                End If
                            End If
                        Else
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.强插通话确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                            If writeFile Then
                                My.Application.Log.WriteEntry(String.Format("强插通话确认,失败_失败_用户不存在tid:{0}, channelID:{1}", tid, channelID))
                            End If
                        End If
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, String.Format("强插通话确认,data:{0},recBytes:{1},st:{2}", BitConverter.ToString(data), BitConverter.ToString(recBytes), ex.StackTrace))
                    End Try

                Case EnumVoiceCmd.申请通话确认
                    '得到此用户下的此channel，将此channel下的置为isspeak,将其他的置为not

                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then
                        ' ReqSpeak decides the result. Only a 成功 result broadcasts 其他终端申请通话通知 with
                        ' the original payload and the requesting channel.
                        result = v.ReqSpeak(tid, channelID, itcp)
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.申请通话确认, result, emptyData, itcp, writeFile, tid)
                        If result = EnumVoiceCmdResult.成功 Then
                            '给所有人发送申请通话指令
                            v.SendVoiceMsgToAll(tid, itcp, isSingleTest, writeFile, data, EnumVoiceCmd.其他终端申请通话通知, EnumVoiceCmdResult.成功, channelID)
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.申请通话确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                Case EnumVoiceCmd.结束通话确认
                    '寻找通话频道，将其去掉通话标记 ,如果自己不再上麦，自己去掉，通知其他人自己结束说话
                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then
                        ' The result of EndSpeak is acked exactly as returned.
                        result = v.EndSpeak(tid, channelID, itcp, writeFile)

                        ModuleFunction.SendAckCmd(EnumVoiceCmd.结束通话确认, result, emptyData, itcp, writeFile, tid)
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.结束通话确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If

                Case EnumVoiceCmd.通话确认
                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then
                        ' The payload is wrapped by GetAckCmd into a full frame (head, cmd, 成功,
                        ' length, data, end) before SendVoice passes it on. The sender gets no ack
                        ' on success. A Nothing wrap only happens after an exception inside
                        ' GetAckCmd, and it is answered with 失败_通话内容为空.
                        Dim d() As Byte = GetAckCmd(EnumVoiceCmd.通话确认, EnumVoiceCmdResult.成功, data)
                        If d IsNot Nothing Then
                            v.SendVoice(tid, channelID, d, isSingleTest, writeFile, data)
                        Else
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.通话确认, EnumVoiceCmdResult.失败_通话内容为空, emptyData, itcp, writeFile, tid)
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.通话确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If

                Case EnumVoiceCmd.心跳包确认
                    ' With a short payload the position defaults are 0, 0, 无效, 熄火 and 反转.
                    Dim lng As Double = 0
                    Dim lat As Double = 0
                    Dim isValideGps As EnumIsValideGps = EnumIsValideGps.无效
                    Dim accState As EnumIsPowerOn = EnumIsPowerOn.熄火
                    Dim loadOnState As EnumLoadOnState = EnumLoadOnState.反转

                    ' Reading the position needs at least 11 bytes: lng 4, lat 4, then one byte
                    ' each for validity, acc and load state. Coordinates are divided by 100000, so
                    ' a raw 11345678 becomes 113.45678.
                    If data.Length > 10 Then  '基本不可能，语音服务器貌似都是手台通讯,从此处可修改
                        Dim currIndex As Integer = 0
                        lng = GetDWordFromByte(data, currIndex) / 100000
                        currIndex += 4
                        lat = GetDWordFromByte(data, currIndex) / 100000
                        currIndex += 4
                        isValideGps = data(currIndex)
                        currIndex += 1
                        accState = data(currIndex)
                        currIndex += 1
                        loadOnState = data(currIndex)
                        currIndex += 1
                    End If
                    ' This overload also creates a missing user, so a heartbeat alone can register
                    ' a user without a prior login.
                    result = ChannelUpdate(userID, channelID, tid, itcp, writeFile, lng, lat, isValideGps, accState, loadOnState)
                    ModuleFunction.SendAckCmd(EnumVoiceCmd.心跳包确认, result, emptyData, itcp, writeFile, tid)

                Case EnumVoiceCmd.监听确认
                    '向数据库中加入一条数据 应该判断频道是否为0，不是零是没有权限的
                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then
                        ' data(0) names the channel to listen to. Listening follows the same
                        ' channel-0 rule as force-speak.
                        Dim targetChannel As Byte = data(0)
                        If channelID <> 0 Then
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.监听确认, EnumVoiceCmdResult.失败_您没有监听权限, emptyData, itcp, writeFile, tid)
                        Else
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.监听确认, v.ReqListen(targetChannel, tid, itcp, writeFile, emptyData), emptyData, itcp, writeFile, tid)
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.监听确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                Case EnumVoiceCmd.结束监听确认
                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then

                        If channelID <> 0 Then
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.结束监听确认, EnumVoiceCmdResult.失败_您没有监听权限, emptyData, itcp, writeFile, tid)
                        Else
                            ' This branch is reached only when channelID is 0, so ReqEndListen
                            ' always receives 0 as its channel.
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.结束监听确认, v.ReqEndListen(tid, writeFile, channelID), emptyData, itcp, writeFile, tid)
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.结束监听确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If

                Case EnumVoiceCmd.结束强插确认
                    '取消通话标记，向数据库中写一条数据
                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then
                        If channelID <> 0 Then
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.结束强插确认, EnumVoiceCmdResult.失败_您没有强插权限, emptyData, itcp, writeFile, tid)
                        Else
                            ' As with ending a listen, ReqEndForceSpeak always receives channel 0
                            ' here.
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.结束强插确认, v.ReqEndForceSpeak(tid, writeFile, channelID), emptyData, itcp, writeFile, tid)
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.结束强插确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                Case EnumVoiceCmd.申请上传叫车语音确认
                    '将data保存为一个语音文件，向数据库中写一条数据 
                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then
                        ' cvc is the position stored for this tid. When none exists, a new
                        ' ClassSendMsg is used so that its coordinates can still be read for
                        ' TaxiCall.
                        Dim cvc As ClassSendMsg = v.GetPosition(tid)
                        If cvc Is Nothing Then cvc = New ClassSendMsg
                        ' Call uploads are accepted only on channel 255. Any other channel answers
                        ' 失败_通道不存在 and still raises TaxiCall, with an empty phone and call index
                        ' 0.
                        If channelID = 255 Then
                            Dim currIndex As Integer = 0

                            ' Payload: device type (1), call type (1), a 2-byte field read into
                            ' cbdLenth, phone length (1), phone bytes, then an optional key byte.
                            Dim t As EnumAccessDeviceType = data(currIndex)
                            currIndex += 1
                            Dim callType As Byte = data(currIndex)
                            currIndex += 1
                            Dim cbdLenth As UInt16 = GetShortFromByteArray(data, currIndex)
                            currIndex += 2
                            Dim cbdLength As Byte = data(currIndex)
                            currIndex += 1
                            Dim cpn As String = GetStringFromByteArray(data, cbdLength, currIndex)

                            ' An empty phone number is refused, but TaxiCall is still raised with
                            ' call index 0 and the refusal code.
                            If cpn.Length = 0 Then '如果是邮电词典库坐席端发送的包，则必须填写电话号码
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.申请上传叫车语音确认, EnumVoiceCmdResult.失败_电话号码不能为空, emptyData, itcp, writeFile, tid)
                                RaiseEvent TaxiCall(data, cpn, t, callType, EnumVoiceCmdResult.失败_电话号码不能为空, 0, userID, emptyData, cvc.MyRecLongtitude, cvc.MyRecLatitude)
                            Else
                                currIndex += cbdLength

                                ' The key byte is optional; a missing byte and a 0 both give -1.
                                ' For example, an 11-digit phone puts the key at index 16, and
                                ' data(16) = 3 gives pressKey 3.
                                Dim pressKey As Integer = -1
                                If data.Length > currIndex Then
                                    If data(currIndex) = 0 Then
                                        pressKey = -1
                                    Else
                                        pressKey = data(currIndex)
                                    End If
                                End If
                                ' AddCallVoice assigns the call index that identifies this call
                                ' from now on. It goes back to the terminal as 2 bytes in the ack
                                ' and out through TaxiCall.
                                Dim callIndex As UInt16 = v.AddCallVoice(cpn, t, channelID, userID, pressKey)
                                If pressKey <> -1 Then
                                    My.Application.Log.WriteEntry(String.Format("收到按键：tid:{0}, phonenum:{1}, pressKey:{2}, userID:{3}, channelID:{4}, callIndex:{5}", tid, cpn, pressKey, userID, channelID, callIndex))
                                End If
                                Dim resultData() As Byte = ConvertShortToArray(callIndex)

                                ModuleFunction.SendAckCmd(EnumVoiceCmd.申请上传叫车语音确认, EnumVoiceCmdResult.成功, resultData, itcp, writeFile, tid)
                                RaiseEvent TaxiCall(data, cpn, t, callType, EnumVoiceCmdResult.成功, callIndex, userID, emptyData, cvc.MyRecLongtitude, cvc.MyRecLatitude)
                            End If
                        Else
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.申请上传叫车语音确认, EnumVoiceCmdResult.失败_通道不存在, emptyData, itcp, writeFile, tid)
                            RaiseEvent TaxiCall(data, "", EnumAccessDeviceType.转接器自动发送_语音, 0, EnumVoiceCmdResult.失败_通道不存在, 0, userID, emptyData, cvc.MyRecLongtitude, cvc.MyRecLatitude)
                        End If

                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.申请上传叫车语音确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                        RaiseEvent TaxiCall(data, "", EnumAccessDeviceType.转接器自动发送_语音, 0, EnumVoiceCmdResult.失败_用户不存在, 0, userID, emptyData, 0, 0)
                    End If

                Case EnumVoiceCmd.上传叫车语音确认
                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then
                        If channelID = 255 Then
                            Dim currIndex As Integer = 0
                            Dim t As EnumAccessDeviceType = data(currIndex)
                            currIndex += 1
                            Dim callType As Byte = data(currIndex)
                            currIndex += 1
                            Dim cbdLenth As UInt16 = GetShortFromByteArray(data, currIndex)
                            currIndex += 2
                            Dim cbdLength As Byte = data(currIndex)
                            currIndex += 1
                            Dim cpn As String = GetStringFromByteArray(data, cbdLength, currIndex)
                            If cpn.Length = 0 Then '如果是邮电词典库坐席端发送的包，则必须填写电话号码
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.上传叫车语音确认, EnumVoiceCmdResult.失败_电话号码不能为空, emptyData, itcp, writeFile, tid)
                            Else
                                currIndex += cbdLength
                                ' Everything after the phone is the voice chunk. With 30 bytes of
                                ' data and an 11-digit phone, currIndex is 16 and tmpData holds 14
                                ' bytes. The Boolean returned by AddCallVoice, given the 2-byte
                                ' header field and the chunk, chooses between 成功 and 失败.
                                Dim tmpData(data.Length - currIndex - 1) As Byte
                                Array.Copy(data, currIndex, tmpData, 0, tmpData.Length)
                                Dim r As Boolean = v.AddCallVoice(cbdLenth, tmpData)
                                If r Then
                                    ModuleFunction.SendAckCmd(EnumVoiceCmd.上传叫车语音确认, EnumVoiceCmdResult.成功, emptyData, itcp, writeFile, tid)
                                Else
                                    ModuleFunction.SendAckCmd(EnumVoiceCmd.上传叫车语音确认, EnumVoiceCmdResult.失败, emptyData, itcp, writeFile, tid)
                                End If
                            End If
                        Else
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.上传叫车语音确认, EnumVoiceCmdResult.失败_通道不存在, emptyData, itcp, writeFile, tid)
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.上传叫车语音确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                Case EnumVoiceCmd.结束上传接车语音确认
                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then
                        If channelID = 255 Then
                            Dim currIndex As Integer = 0

                            Dim t As EnumAccessDeviceType = data(currIndex)
                            currIndex += 1
                            ' In this command the second payload byte is read as callChannel and
                            ' passed to BatchEndUpLoadVoice.
                            Dim callChannel As Byte = data(currIndex)
                            currIndex += 1
                            Dim cbdLenth As UInt16 = GetShortFromByteArray(data, currIndex)
                            currIndex += 2
                            Dim cbdLength As Byte = data(currIndex)
                            currIndex += 1
                            Dim cpn As String = GetStringFromByteArray(data, cbdLength, currIndex)


                            If cpn.Length = 0 Then '如果是邮电词典库坐席端发送的包，则必须填写电话号码
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.结束上传接车语音确认, EnumVoiceCmdResult.失败_电话号码不能为空, emptyData, itcp, writeFile, tid)
                                Exit Select
                            End If

                            currIndex += cbdLength

                            ' The blacklist is checked only here; the earlier upload commands in
                            ' this method do not consult it.
                            Dim tpb As ClassTaxiCallPhoneBlack = blackPhoneHash(cpn)
                            If tpb Is Nothing Then
                                ' The terminal is told 成功_正在转发语音中 before forwarding starts.
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.结束上传接车语音确认, EnumVoiceCmdResult.成功_正在转发语音中, emptyData, itcp, writeFile, tid)
                                ' BatchEndUpLoadVoice returns whether forwarding may go ahead. On
                                ' True, the TaxiCallVoiceRcvEnd handler is detached and then
                                ' attached, so this manager stays subscribed once however many
                                ' calls the user makes. BatchFirstVoice then starts sending with
                                ' the same arguments.
                                Dim re As Boolean = v.BatchEndUpLoadVoice(writeFile, cbdLenth, tid, channelID, data, isSingleTest, emptyData, itcp, voiceSendCache, cpn, t, callChannel, -1, 0, 0, taxiCompanyInfoManager)
                                If re Then
                                    '有可能是第一次发送这个callbh
                                    RemoveHandler v.TaxiCallVoiceRcvEnd, AddressOf TaxiCallVoiceRcvEndSubEvent
                                    AddHandler v.TaxiCallVoiceRcvEnd, AddressOf TaxiCallVoiceRcvEndSubEvent
                                    '发送到数据库，返回在线的userid，向其发送数据
                                    v.BatchFirstVoice(writeFile, cbdLenth, tid, channelID, data, isSingleTest, emptyData, itcp, voiceSendCache, cpn, t, callChannel, -1, 0, 0, taxiCompanyInfoManager)
                                Else
                                    '这种情况不存在，因为没有叫车的释放链接会提前返回，不进入batchEndUploadVoice
                                End If
                            Else
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.结束上传接车语音确认, EnumVoiceCmdResult.失败_叫车电话已禁止, emptyData, itcp, writeFile, tid)
                            End If

                        Else
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.结束上传接车语音确认, EnumVoiceCmdResult.失败_通道不存在, emptyData, itcp, writeFile, tid)
                        End If

                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.结束上传接车语音确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If

                Case EnumVoiceCmd.叫车语音下发  '语音下发确认，
                    ' The cache entry for this tid is removed before the user lookup, so a
                    ' confirmation from an unknown user still clears it.
                    voiceSendCache.Remove(EnumVoiceCmd.叫车语音下发, tid)

                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then
                        '客户端传递的是上次发生的序号
                        Dim currIndex As Integer = 0
                        ' Payload: send result (1), the index the terminal last received (2),
                        ' upload result (1). All three go to BatchSendNextVoice together with the
                        ' payload itself.
                        Dim sendRet As Byte = data(currIndex)
                        currIndex += 1
                        Dim sendIndex As UInt16 = GetShortFromByteArray(data, currIndex)
                        currIndex += 2

                        Dim uploadRet As Byte = data(currIndex)
                        currIndex += 1

                        v.BatchSendNextVoice(writeFile, sendIndex, tid, channelID, data, isSingleTest, emptyData, itcp, uploadRet, sendRet)
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                ' A non-voice confirmation only clears the cache entry; no ack is sent.
                Case EnumVoiceCmd.非语音叫车下发
                    Me.voiceSendCache.Remove(EnumVoiceCmd.非语音叫车下发, tid)
                ' This command has an empty branch, so it gets no reply.
                Case EnumVoiceCmd.司机抢单上传
                    '向数据库中写入一条数据,应该先判断callindex是否能被抢
                Case EnumVoiceCmd.司机抢单确认
                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then
                        Dim pointer As Integer = 0
                        ' Payload: call index (2), lng (4), lat (4), navigation flag (1),
                        ' optionally an SMS text with a 1-byte length, then optionally a source
                        ' byte. Coordinates use the same 1/100000 scale as heartbeats.
                        Dim callindex As UInt16 = GetShortFromByteArray(data, pointer)
                        pointer += 2
                        Dim lng As Double = GetDWordFromByte(data, pointer) / 100000
                        pointer += 4
                        Dim lat As Double = GetDWordFromByte(data, pointer) / 100000
                        pointer += 4
                        Dim isNav As Boolean = data(pointer) <> 0
                        pointer += 1
                        Dim callSrc As EnumAccessDeviceType = EnumAccessDeviceType.转接器自动发送_语音
                        ' The optional tail is parsed inside its own Try, so a truncated tail
                        ' keeps the default source instead of aborting. For example, an 11-byte
                        ' payload keeps the default, while 11 bytes followed by 0 and 5 gives
                        ' callSrc 5.
                        Try
                            If data.Length > pointer Then
                                Dim smsCount As Integer = data(pointer)
                                pointer += 1
                                Dim smsLng As String = GetStringFromByteArray(data, smsCount, pointer)
                                pointer += smsCount
                                If data.Length > pointer Then
                                    callSrc = data(pointer)
                                End If
                            End If
                        Catch ex As Exception
                            My.Application.Log.WriteException(ex, TraceEventType.Critical, "classVoiceManager_司机抢单 ")
                        End Try
                        ' Voice sources go to BatchDriverAckVoice and text sources to
                        ' BatchDriverAckNoneVoice. The default 转接器自动发送_语音, and any source not
                        ' listed, matches neither case, so nothing is sent back.
                        Select Case callSrc
                            Case EnumAccessDeviceType.司机手台语音, EnumAccessDeviceType.邮电词典库_语音
                                Me.BatchDriverAckVoice(callindex, writeFile, v, tid, userID, data, dbStr, callSrc, emptyData, lng, lat, itcp, smsPwd, smsCustomerID, smsUserName, isSingleTest, isNav, gaoDeKey, False)
                            Case EnumAccessDeviceType.手机行业网车载终端_WAP, EnumAccessDeviceType.司机短信抢单, EnumAccessDeviceType.邮电词典库_农副_WAP, EnumAccessDeviceType.中山出租电召点抢单
                                Me.BatchDriverAckNoneVoice(callindex, writeFile, v, tid, userID, data, dbStr, callSrc, emptyData, lng, lat, itcp, smsPwd, smsCustomerID, smsUserName, isSingleTest, isNav, gaoDeKey)
                        End Select
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                        RaiseEvent SendTaxiCallSms(data, "", tid, "", "", "", "", EnumVoiceCmdResult.失败_用户不存在, 0, userID, "", EnumAccessDeviceType.未知, 0, 0)
                    End If
                ' Parsing is the same as for 司机抢单确认. The only difference is that voice sources get
                ' forceAck True, and the unknown-user ack still uses the 司机抢单确认 command code.
                Case EnumVoiceCmd.司机抢单上传和确认
                    '向数据库中写入一条数据,应该先判断callindex是否能被抢
                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then
                        Dim pointer As Integer = 0
                        Dim callindex As UInt16 = GetShortFromByteArray(data, pointer)
                        pointer += 2
                        Dim lng As Double = GetDWordFromByte(data, pointer) / 100000
                        pointer += 4
                        Dim lat As Double = GetDWordFromByte(data, pointer) / 100000
                        pointer += 4
                        Dim isNav As Boolean = data(pointer) <> 0
                        pointer += 1
                        Dim callSrc As EnumAccessDeviceType = EnumAccessDeviceType.转接器自动发送_语音
                        Try
                            If data.Length > pointer Then
                                Dim smsCount As Integer = data(pointer)
                                pointer += 1
                                Dim smsLng As String = GetStringFromByteArray(data, smsCount, pointer)
                                pointer += smsCount
                                If data.Length > pointer Then
                                    callSrc = data(pointer)
                                End If
                            End If
                        Catch ex As Exception
                            My.Application.Log.WriteException(ex, TraceEventType.Critical, "classVoiceManager_司机抢单 ")
                        End Try
                        Select Case callSrc
                            Case EnumAccessDeviceType.司机手台语音, EnumAccessDeviceType.邮电词典库_语音
                                Me.BatchDriverAckVoice(callindex, writeFile, v, tid, userID, data, dbStr, callSrc, emptyData, lng, lat, itcp, smsPwd, smsCustomerID, smsUserName, isSingleTest, isNav, gaoDeKey, True)
                            Case EnumAccessDeviceType.手机行业网车载终端_WAP, EnumAccessDeviceType.司机短信抢单, EnumAccessDeviceType.邮电词典库_农副_WAP, EnumAccessDeviceType.中山出租电召点抢单
                                Me.BatchDriverAckNoneVoice(callindex, writeFile, v, tid, userID, data, dbStr, callSrc, emptyData, lng, lat, itcp, smsPwd, smsCustomerID, smsUserName, isSingleTest, isNav, gaoDeKey)
                        End Select
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                        RaiseEvent SendTaxiCallSms(data, "", tid, "", "", "", "", EnumVoiceCmdResult.失败_用户不存在, 0, userID, "", EnumAccessDeviceType.未知, 0, 0)
                    End If
                Case EnumVoiceCmd.人工派单消息转发确认
                    Dim v As ClassTaxiVoiceUserID = voiceHash(userID)
                    If v IsNot Nothing Then
                        Dim currIndex As Integer = 0
                        ' Payload: phone length (1), then the phone in ASCII. The event needs a
                        ' known user, but the ack below is 成功 in every case.
                        Dim phoneLength As Byte = data(currIndex)
                        currIndex += 1
                        Dim phoneNum As String = System.Text.Encoding.ASCII.GetString(data, currIndex, phoneLength)
                        RaiseEvent NeedSendCallPhoneToMobile(data, phoneNum, tid)
                    End If
                    ModuleFunction.SendAckCmd(EnumVoiceCmd.人工派单消息转发确认, EnumVoiceCmdResult.成功, emptyData, itcp, writeFile, tid)

            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, String.Format("BatchRecEntirePacket接收错误,ex.Message:{0}, userID:{1}, channelID:{2}, tid:{3}, data:{4}, cmd:{5}, ex.StackTrace:{6},recBytes:{7}", ex.Message, userID, channelID, tid, BitConverter.ToString(data), cmd, ex.StackTrace, BitConverter.ToString(recBytes)))
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the user's zone terminals using databaseStr. An unknown user is ignored, and errors
    ''' are only logged.
    ''' </summary>
    Public Sub ReinitZonesByCompanyId(ByVal userID As String)
        Try
            Dim cvu As ClassTaxiVoiceUserID = voiceHash(userID)
            If cvu IsNot Nothing Then
                cvu.ReinitZonesTerminals(databaseStr)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReinitZonesByCompanyId")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the call-message row for this call id and phone is marked 用户取消订单. In
    ''' that case it first inserts an ack row with empty driver fields and the current time, then
    ''' removes the call from the user. Callers treat True as the end of the call. Any other state,
    ''' or any exception, returns False.
    ''' </summary>
    Private Function EndTaxiDriverHttp(ByVal dbStr As String, ByVal callID As UInt16, ByVal companyID As String, ByVal callPhone As String, ByVal callSrc As EnumAccessDeviceType, ByVal tcmSn As Integer, ByVal voiceUserId As ClassTaxiVoiceUserID, ByVal bSrc As String) As Boolean
        Try
            Using conn As New SqlClient.SqlConnection(dbStr)
                conn.Open()
                '用户在叫车中取消,并没有赶上司机掉单
                Dim tcm As ClassTaxiCallMsg = taxiCallMsgManager.GetClassByCallIDCallPhone(conn, callID, callPhone)
                ' The check is made on each acceptance and before each text call is sent, so a
                ' cancellation stops the call at whichever step reads it first.
                If tcm.isAcked = EnumTaxiCallAckResult.用户取消订单 Then
                    Dim tcmd As New ClassTaxiDriverAckInfo
                    With tcmd
                        .ackDriverPhone = ""
                        .ackTid = ""
                        .ackVno = ""
                        .callId = callID
                        .companyID = companyID
                        .createDate = Now
                        .callPhoneNum = callPhone
                        .callSrc = callSrc
                        .ackLat = 0
                        .ackLng = 0
                    End With
                    taxiDriverAckInfoManager.Insert(conn, tcmd)

                    voiceUserId.RemoveCallVoice(callID)
                    My.Application.Log.WriteEntry(String.Format("收到用户取消叫车，srcIndex:{0}, callID:{1}, companyID:{2}, callPhone:{3}, callSrc:{4}, sn:{5},bsrc:{6}", callID, callID, companyID, callPhone, callSrc, tcmSn, bSrc))
                    Return True
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EndTaxiDriverHttp")
        End Try
        Return False
    End Function
    Public Sub BatchTaxiCallMsgTmpAdd(ByVal tcmList As List(Of ClassTaxiCallMsg), ByVal writeFile As Boolean, ByVal isSingleTest As Boolean)
        Try
            My.Application.Log.WriteEntry(String.Format("测试文本叫车"))
            For Each tcm As ClassTaxiCallMsg In tcmList
                ' Only rows in state 添加 are handled; all other rows are skipped.
                If tcm.oprState <> EnumDatabaseOprState.添加 Then
                    Continue For
                End If
                Dim phoneNum As String = tcm.callPhone
                ' A blacklisted number is logged and its row skipped, with nothing written back to
                ' the database.
                Dim tcp As ClassTaxiCallPhoneBlack = blackPhoneHash(phoneNum)
                My.Application.Log.WriteEntry(String.Format("判断{0}是不是禁用叫车电话，禁用列表数量:{1},tcm:{2}", phoneNum, blackPhoneHash.Count, tcm.ToString))
                If tcp Is Nothing Then
                    My.Application.Log.WriteEntry(String.Format("判断{0}不是禁用叫车电话", phoneNum))
                    Dim smsCompanyInfoList As New List(Of ClassTaxiCompanyInfo)
                    '叫车起始地址的邮编
                    Dim depZipCode As ClassZipCode = zipCodeManager.GetServerZipCode(tcm.depAddr)
                    If depZipCode IsNot Nothing Then
                        '将邮编对应的地址置为客户端，其他地址设定为对端
                        '即使没有设定server地址，也应该把客户端地址取出来,这样在显示内存时不至于把客户端地址显示成空
                        Dim departureAddr As String = tcm.depAddr
                        Dim destAddr As String = tcm.destAddr

                        '根据地址将企业选出，此处有bug，如有两个企业在同一个区，matchNum=2...
                        Dim tciList As List(Of ClassTaxiCompanyInfo) = taxiCompanyInfoManager.GetCompanyInfoList
                        Dim findInRegionName As Boolean = False
                        For Each tci As ClassTaxiCompanyInfo In tciList
                            If tci.addr.Contains(depZipCode.regionName) Then
                                smsCompanyInfoList.Add(tci)
                                departureAddr = ModulePublicFunction.GetCompactAddr(departureAddr, depZipCode.regionName)
                                destAddr = ModulePublicFunction.GetCompactAddr(destAddr, depZipCode.regionName)
                                findInRegionName = True
                            End If
                        Next
                        If Not findInRegionName Then
                            For Each tci As ClassTaxiCompanyInfo In tciList
                                If tci.addr.Contains(depZipCode.cityName) Then
                                    smsCompanyInfoList.Add(tci)
                                    departureAddr = ModulePublicFunction.GetCompactAddr(departureAddr, depZipCode.regionName)
                                    destAddr = ModulePublicFunction.GetCompactAddr(destAddr, depZipCode.regionName)
                                    findInRegionName = True
                                End If
                            Next
                        End If
                        ' With no company found, the thread sleeps 3 seconds and -2 is written to
                        ' the row along with the departure address. Exit Sub then ends the whole
                        ' batch, leaving later rows in tcmList unprocessed in this call.
                        If Not findInRegionName Then
                            My.Application.Log.WriteEntry(String.Format("{0}在系统中没有找到对应的邮编2,depLng:{1}, depLat:{2}, phoneNum:{3}", tcm.depAddr, tcm.depLng, tcm.depLat, phoneNum))
                            '程序延迟3秒，避免程序死循环时cpu使用率太高
                            Threading.Thread.Sleep(3000)
                            Dim cc As Integer = taxiCallMsgManager.Update(databaseStr, -2, tcm.sn, departureAddr)
                            Exit Sub
                        End If

                        ' Companies are tried in match order. The first one for which
                        ' BatchNonVoiceCall returns True takes the call, and the rest are not
                        ' tried.
                        For Each ctci As ClassTaxiCompanyInfo In smsCompanyInfoList
                            Dim re As Boolean = BatchNonVoiceCall(ctci, tcm, phoneNum, departureAddr, destAddr, writeFile, isSingleTest)
                            If re Then
                                '只要循环中有一个找到memHash时，那么就不再查找，并且返回，不发短信服务，如果所有的都没找到，那么需要考虑发短信
                                Exit For
                            End If
                        Next
                    Else
                        My.Application.Log.WriteEntry(String.Format("{0}在系统中没有找到对应的邮编1,depLng:{1}, depLat:{2}, phoneNum:{3}", tcm.depAddr, tcm.depLng, tcm.depLat, phoneNum))
                        Continue For
                    End If
                Else
                    My.Application.Log.WriteEntry(String.Format("判断{0}是禁用叫车电话", phoneNum))
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchTaxiCallMsgTmpAdd" & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Turns a text call into a call on the company's logged-in user. It assigns a call index,
    ''' stores it in the row, builds a text payload, and feeds it through the same end-of-upload and
    ''' first-send path that voice calls use. It returns True once the user exists, whether or not
    ''' forwarding was allowed. It returns False when the company id is not in voiceHash, when the
    ''' passenger has already cancelled, or on an exception.
    ''' </summary>
    Public Function BatchNonVoiceCall(ByVal companyInfo As ClassTaxiCompanyInfo, ByVal tcm As ClassTaxiCallMsg, ByVal phoneNum As String, ByVal depAddr As String, ByVal dstAddr As String, ByVal writeFile As Boolean, ByVal isSingleTest As Boolean) As Boolean
        Try
            My.Application.Log.WriteEntry(String.Format("找到对应的企业信息，depAddr:{0}, depLng:{1}, depLat:{2}, phoneNum:{3},companyID:{4}", tcm.depAddr, tcm.depLng, tcm.depLat, phoneNum, companyInfo.companyID))
            Dim u As ClassTaxiVoiceUserID = voiceHash(companyInfo.companyID)
            '文字叫车时，我们只取companyid，客户端不报上来，只取companyid
            If u IsNot Nothing Then
                '模拟一个叫车通道，将此通道发送给终端,将一些必要信息添加到sm
                Dim callIndex As UInt16 = u.AddCallVoice(phoneNum, tcm.callSrc, 0, u.UserId, -1)
                Dim msg As String
                Dim cpn As String = phoneNum
                Dim recChannelID As Byte = 255  '固定值
                Dim data() As Byte
                ReDim data(0)
                Array.Resize(data, 0)
                Dim callType As Byte = 0
                ' Text parts in order: the call type, the appointment text (only for 预约叫车,
                ' formatted to month, day, hour and minute), the 从 marker and the departure, the 到
                ' marker and the destination, then the call content if any. Parts that are empty
                ' leave adjacent commas.
                msg = String.Format("{0},{3},从{1},到,{2},{4}", tcm.callType, depAddr, dstAddr, IIf(tcm.callType = EnumTaxiCallType.预约叫车, "预约日期:" & tcm.callDate.ToString("MM月dd日 HH时mm分"), ""), IIf(tcm.callContent.Length > 0, "叫车内容:" & tcm.callContent, ""))
                My.Application.Log.WriteEntry(String.Format("生成叫车信息{0}", msg))
                ' The thread blocks for 3 seconds before the call index is written into the row
                ' with sn tcm.sn.
                Threading.Thread.Sleep(3000)
                Dim result As Integer = taxiCallMsgManager.Update(databaseStr, callIndex, tcm.sn, depAddr)
                My.Application.Log.WriteEntry(String.Format("taxiCallMsgManager update,影响个数:{0},callId:{1}, phoneNum:{2}, callChannel:{3}, result:{4}, companyID:{5},dbsn:{6}", result, callIndex, phoneNum, recChannelID, 0, companyInfo.companyID, tcm.sn))
                '向数据库中写一条acede记录，并且向scm写入一条消息
                Dim renData() As Byte = ConvertStringToArray(msg)
                ' rcvData layout: callSrc (1), call index (2), text length (2), text. A 40-byte
                ' text gives 45 bytes, with the text starting at offset 5.
                Dim rcvData(5 + renData.Length - 1) As Byte
                Dim index As Integer = 0
                rcvData(index) = tcm.callSrc
                index += 1
                Dim tmp() As Byte = ConvertShortToArray(callIndex)
                Array.Copy(tmp, 0, rcvData, index, tmp.Length)
                index += 2
                tmp = ConvertShortToArray(renData.Length)
                Array.Copy(tmp, 0, rcvData, index, tmp.Length)
                index += 2
                Array.Copy(renData, 0, rcvData, index, renData.Length)

                ' If the passenger cancelled meanwhile, Exit Function returns the default False,
                ' so BatchTaxiCallMsgTmpAdd goes on to the next matching company.
                Dim isb2b As Boolean = EndTaxiDriverHttp(databaseStr, callIndex, companyInfo.companyID, tcm.callPhone, tcm.callSrc, tcm.sn, u, "batchTaxiCallMsgTmpAdd")
                If isb2b Then Exit Function
                ' Compared with the voice path, the phone number fills the tid position and no
                ' connection is passed. The row's sn and departure coordinates replace the -1, 0,
                ' 0 used there.
                Dim isAllowSendVoiceData As Boolean = u.BatchEndUpLoadVoice(writeFile, callIndex, cpn, recChannelID, rcvData, isSingleTest, data, Nothing, voiceSendCache, phoneNum, tcm.callSrc, callType, tcm.sn, tcm.depLng, tcm.depLat, taxiCompanyInfoManager)
                My.Application.Log.WriteEntry(String.Format("收到下发文本叫车,userID:{0}, channelID:{1}, callSrc:{2}, callChannel:{3}, srcIndex:{4}, phonenum:{5},isAllowSendVoiceData:{6}", u.UserId, recChannelID, tcm.callSrc, callType, callIndex, phoneNum, isAllowSendVoiceData))
                If isAllowSendVoiceData Then
                    My.Application.Log.WriteEntry(String.Format("允许下发文本叫车"))
                    RemoveHandler u.TaxiCallVoiceRcvEnd, AddressOf TaxiCallVoiceRcvEndSubEvent
                    AddHandler u.TaxiCallVoiceRcvEnd, AddressOf TaxiCallVoiceRcvEndSubEvent
                    u.BatchFirstVoice(writeFile, callIndex, cpn, recChannelID, rcvData, isSingleTest, data, Nothing, voiceSendCache, phoneNum, tcm.callSrc, callType, tcm.sn, tcm.depLng, tcm.depLat, taxiCompanyInfoManager)
                Else
                    My.Application.Log.WriteEntry(String.Format("不准下发文本叫车，可能在缓存"))
                End If
                ' True here does not mean the call was forwarded; it means a logged-in user
                ' handled it.
                Return True
            Else
                '没找到对应的voiceUser，所以可以直接结束通话
                My.Application.Log.WriteEntry(String.Format("但是，在语音表中没有企业对应的登陆信息,companyID:{0}", companyInfo.companyID))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchNonVoiceCall" & ex.StackTrace)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Writes one block per user: the id, the channel details and the position count. Returns an
    ''' empty string if anything throws.
    ''' </summary>
    Public Function GetDetailsInfo() As String
        Try

            Dim sb As New System.Text.StringBuilder
            Dim o As ClassTaxiVoiceUserID

            For Each o In voiceHash.Values
                sb.AppendLine(String.Format("用户:{0}", o.UserId))
                sb.AppendLine(o.GetChannelHashDetails)
                sb.AppendLine("positionCount:" & o.GetPositionHashCount)
            Next
            Return sb.ToString
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDetailsInfo")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Handles an acceptance from a text source. An unknown call gets 失败_叫车语音不存在, and a call
    ''' already taken gets 失败_订单已被抢 with the winner's plate. If neither applies, a cancelled call
    ''' gets 乘客取消订单. Otherwise the vehicle is looked up and SetCallVoiceAcked decides the winner,
    ''' reporting back through the NoneVoice events wired just before it.
    ''' </summary>
    Public Sub BatchDriverAckNoneVoice(ByVal srcIndex As UInt16, ByVal writeFile As Boolean, ByVal voiceUserId As ClassTaxiVoiceUserID, ByVal tid As String, ByVal userID As String, ByVal data() As Byte, ByVal dbStr As String, ByVal callSrc As EnumAccessDeviceType, ByVal emptyData() As Byte, ByVal lng As Double, ByVal lat As Double, ByVal itcp As TITCP, ByVal smsPwd As String, ByVal smsCustomerID As Integer, ByVal smsUserName As String, ByVal isSingleTest As Boolean, ByVal isNav As Boolean, ByVal gaoDeKey As String)
        Try
            ' srcIndex is the call index the driver sent. GetCallVoice returns the matching call,
            ' or Nothing if the user has no such call.
            Dim cvc As ClassTaxiCallVoiceChannel = voiceUserId.GetCallVoice(srcIndex)

            If cvc IsNot Nothing Then
                Dim lastVoiceByteIndex As Integer = 0
                If Not cvc.IsAcked Then
                    '司机确认,向voice表中写入一条记录，并在callmsg表中写入一条记录
                    '不管发送确认失败还是成功，都要退出此次叫车
                    Dim isb2b As Boolean = EndTaxiDriverHttp(databaseStr, srcIndex, userID, cvc.callPhoneNum, callSrc, -1, voiceUserId, "batchTaxiCallMsgTmpAdd")
                    If isb2b Then
                        Dim crm As String = "乘客取消订单"
                        Dim crmData() As Byte = ConvertStringToArray(crm)

                        ' Cancellation payload: call index (2), text length (1), text bytes.
                        Dim sendData(3 + crmData.Length - 1) As Byte
                        Dim sendIndex As Byte() = ConvertShortToArray(srcIndex)
                        Array.Copy(sendIndex, 0, sendData, lastVoiceByteIndex, sendIndex.Length)
                        lastVoiceByteIndex += sendIndex.Length

                        sendData(lastVoiceByteIndex) = crmData.Length
                        lastVoiceByteIndex += 1
                        Array.Copy(crmData, 0, sendData, lastVoiceByteIndex, crmData.Length)

                        My.Application.Log.WriteEntry("开始处理司机确认")
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.乘客取消订单, EnumVoiceCmdResult.成功, sendData, itcp, writeFile, tid)
                        My.Application.Log.WriteEntry(String.Format("{0}叫车111，乘客取消订单,但已被车牌号{1}终端号{2}抢走3,sendbytes:{3}", tid, cvc.AckVno, cvc.AckTid, BitConverter.ToString(sendData)))
                        RaiseEvent SendTaxiCallSms(data, cvc.callPhoneNum, tid, "", "", "", "", EnumVoiceCmdResult.失败_乘客取消订单, cvc.CallIndex, userID, "", callSrc, lng, lat)
                    Else
                        Dim tmpBytes() As Byte
                        Dim sendData(3 + cvc.callPhoneNum.Length - 1) As Byte
                        Dim sendIndex As Byte() = ConvertShortToArray(srcIndex)
                        Array.Copy(sendIndex, 0, sendData, lastVoiceByteIndex, sendIndex.Length)
                        lastVoiceByteIndex += sendIndex.Length
                        sendData(lastVoiceByteIndex) = cvc.callPhoneNum.Length
                        lastVoiceByteIndex += 1
                        tmpBytes = ConvertStringToArray(cvc.callPhoneNum)
                        Array.Copy(tmpBytes, 0, sendData, lastVoiceByteIndex, tmpBytes.Length)
                        ' Vehicles are looked up by the last 12 characters of the tid. No match
                        ' leaves the plate and owner phone empty, but the acceptance still goes
                        ' ahead.
                        Dim vi As ClassVehicleInfo = vehicleInfoManager.GetVehicleInfoByTid(Right(tid, 12), dbStr, True, False, -1)
                        Dim vno As String = ""
                        Dim depDevicePhone As String = ""
                        If vi IsNot Nothing Then
                            vno = vi.VehicleNO
                            depDevicePhone = vi.OwnerMobileTelephone
                        Else
                            My.Application.Log.WriteEntry(String.Format("没有找到对应的车辆信息NoneVoice,tid:{0}, userID:{1}, srcIndex:{2}", tid, userID, srcIndex))
                        End If
                        ' The order of this array must match how the four SendQiangDan handlers
                        ' unpack o: user id, channel, user, SMS name, password, customer id,
                        ' single-test flag, nav flag, source, map key, connection string.
                        Dim aryParam As Object = New Object() {userID, cvc, voiceUserId, smsUserName, smsPwd, smsCustomerID, isSingleTest, isNav, callSrc, gaoDeKey, dbStr}
                        RemoveHandler voiceUserId.SendQiangDanSuccessAckToDriverNoneVoice, AddressOf SendQiangDanSuccessAckToDriverNonVoice
                        AddHandler voiceUserId.SendQiangDanSuccessAckToDriverNoneVoice, AddressOf SendQiangDanSuccessAckToDriverNonVoice
                        RemoveHandler voiceUserId.SendQiangDanFailAckToDriverNoneVoice, AddressOf SendQiangDanFailAckToDriverNonVoice
                        AddHandler voiceUserId.SendQiangDanFailAckToDriverNoneVoice, AddressOf SendQiangDanFailAckToDriverNonVoice
                        ' This path passes mode 2, where the voice path passes 1, and forceAck is
                        ' always False for text sources.
                        voiceUserId.SetCallVoiceAcked(srcIndex, tid, vno, aryParam, 2, lng, lat, itcp, data, cvc.callPhoneNum, depDevicePhone, userID, False)

                    End If

                Else
                    '返回一个抢单失败
                    Dim tmpBytes() As Byte
                    ' Failure payload: call index (2), plate length (1), plate bytes. A 7-byte
                    ' plate gives 10 bytes.
                    tmpBytes = ConvertStringToArray(cvc.AckVno)
                    Dim sendData(3 + tmpBytes.Length - 1) As Byte
                    Dim sendIndex As Byte() = ConvertShortToArray(srcIndex)
                    Array.Copy(sendIndex, 0, sendData, lastVoiceByteIndex, sendIndex.Length)
                    lastVoiceByteIndex += sendIndex.Length
                    sendData(lastVoiceByteIndex) = tmpBytes.Length
                    lastVoiceByteIndex += 1
                    Array.Copy(tmpBytes, 0, sendData, lastVoiceByteIndex, tmpBytes.Length)
                    lastVoiceByteIndex += sendIndex.Length
                    ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_订单已被抢, sendData, itcp, writeFile, tid)
                    RaiseEvent SendTaxiCallSms(data, cvc.callPhoneNum, tid, "", "", "", "", EnumVoiceCmdResult.失败_订单已被抢, cvc.CallIndex, userID, "", callSrc, lng, lat)

                End If
            Else
                '向其返回一个不存在的失败
                ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                RaiseEvent SendTaxiCallSms(data, "", tid, "", "", "", "", EnumVoiceCmdResult.失败_叫车语音不存在, srcIndex, userID, "", callSrc, lng, lat)
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchDriverAckNoneVoice:" & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the text path, but the call must have stored voice data. A call whose
    ''' CallVoiceData is Nothing or empty is answered 失败_叫车语音不存在, and there is no cancellation
    ''' check. forceAck is passed through from the command that arrived.
    ''' </summary>
    Public Sub BatchDriverAckVoice(ByVal srcIndex As UInt16, ByVal writeFile As Boolean, ByVal voiceUserId As ClassTaxiVoiceUserID, ByVal tid As String, ByVal userID As String, ByVal oridata() As Byte, ByVal dbStr As String, ByVal callSrc As EnumAccessDeviceType, ByVal emptyData() As Byte, ByVal lng As Double, ByVal lat As Double, ByVal itcp As TITCP, ByVal smsPwd As String, ByVal smsCustomerID As Integer, ByVal smsUserName As String, ByVal isSingleTest As Boolean, ByVal isNav As Boolean, ByVal gaoDeKey As String, ByVal forceAck As Boolean)
        Try
            Dim cvc As ClassTaxiCallVoiceChannel = voiceUserId.GetCallVoice(srcIndex)

            If cvc IsNot Nothing Then
                Dim lastVoiceByteIndex As Integer = 0
                ' Both checks must pass before acceptance is attempted. An empty voice list gets a
                ' failure carrying the plate, while a Nothing list gets an empty payload.
                If Not cvc.CallVoiceData Is Nothing Then
                    If cvc.CallVoiceData.Count > 0 Then
                        '只要callid转入queue中，则认为语音确认被处理了，只要开始接单则认为接单失败
                        If Not cvc.IsAcked Then
                            '司机确认,向voice表中写入一条记录，并在callmsg表中写入一条记录
                            '不管发送确认失败还是成功，都要退出此次叫车
                            Dim vi As ClassVehicleInfo = vehicleInfoManager.GetVehicleInfoByTid(Right(tid, 12), dbStr, True, False, -1)
                            Dim vno As String = ""
                            Dim depDevicePhone As String = ""
                            If vi IsNot Nothing Then
                                vno = vi.VehicleNO
                                depDevicePhone = vi.OwnerMobileTelephone
                            Else
                                My.Application.Log.WriteEntry(String.Format("没有找到对应的车辆信息,tid:{0}, userID:{1}, srcIndex:{2}", tid, userID, srcIndex))
                            End If
                            ' Same parameter order as the text path. The handlers are detached and
                            ' then attached, so each user holds one subscription per handler
                            ' however often drivers accept.
                            Dim aryParam As Object = New Object() {userID, cvc, voiceUserId, smsUserName, smsPwd, smsCustomerID, isSingleTest, isNav, callSrc, gaoDeKey, dbStr}
                            RemoveHandler voiceUserId.SendQiangDanSuccessAckToDriverVoice, AddressOf SendQiangDanSucessAckToDriver
                            RemoveHandler voiceUserId.SendQiangDanFailAckToDriverVoice, AddressOf SendQiangDanFailAckToDriver
                            AddHandler voiceUserId.SendQiangDanSuccessAckToDriverVoice, AddressOf SendQiangDanSucessAckToDriver
                            AddHandler voiceUserId.SendQiangDanFailAckToDriverVoice, AddressOf SendQiangDanFailAckToDriver
                            ' Mode 1 marks the voice path for SetCallVoiceAcked, which then raises
                            ' either the voice success event or the voice fail event.
                            voiceUserId.SetCallVoiceAcked(srcIndex, tid, vno, aryParam, 1, lng, lat, itcp, oridata, cvc.callPhoneNum, depDevicePhone, userID, forceAck)
                        Else
                            '返回一个抢单失败
                            Dim tmpBytes() As Byte
                            tmpBytes = ConvertStringToArray(cvc.AckVno)
                            Dim sendData(3 + tmpBytes.Length - 1) As Byte
                            Dim sendIndex As Byte() = ConvertShortToArray(srcIndex)
                            Array.Copy(sendIndex, 0, sendData, lastVoiceByteIndex, sendIndex.Length)
                            lastVoiceByteIndex += sendIndex.Length
                            sendData(lastVoiceByteIndex) = tmpBytes.Length
                            lastVoiceByteIndex += 1
                            Array.Copy(tmpBytes, 0, sendData, lastVoiceByteIndex, tmpBytes.Length)
                            lastVoiceByteIndex += sendIndex.Length
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_订单已被抢, sendData, itcp, writeFile, tid)
                            RaiseEvent SendTaxiCallSms(oridata, cvc.callPhoneNum, tid, "", "", "", "", EnumVoiceCmdResult.失败_订单已被抢, cvc.CallIndex, userID, "", callSrc, lng, lat)
                        End If
                    Else
                        '返回一个抢单失败
                        Dim tmpBytes() As Byte
                        tmpBytes = ConvertStringToArray(cvc.AckVno)
                        Dim sendData(3 + tmpBytes.Length - 1) As Byte
                        Dim sendIndex As Byte() = ConvertShortToArray(srcIndex)
                        Array.Copy(sendIndex, 0, sendData, lastVoiceByteIndex, sendIndex.Length)
                        lastVoiceByteIndex += sendIndex.Length
                        sendData(lastVoiceByteIndex) = tmpBytes.Length
                        lastVoiceByteIndex += 1
                        Array.Copy(tmpBytes, 0, sendData, lastVoiceByteIndex, tmpBytes.Length)
                        lastVoiceByteIndex += sendIndex.Length
                        ' Unlike the unknown-call case, this failure carries the plate payload.
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_叫车语音不存在, sendData, itcp, writeFile, tid)
                        RaiseEvent SendTaxiCallSms(oridata, cvc.callPhoneNum, tid, "", "", "", "", EnumVoiceCmdResult.失败_叫车语音不存在, cvc.CallIndex, userID, "", callSrc, lng, lat)
                    End If
                Else
                    '向其返回一个不存在的失败
                    ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                    RaiseEvent SendTaxiCallSms(oridata, cvc.callPhoneNum, tid, "", "", "", "", EnumVoiceCmdResult.失败_叫车语音不存在, cvc.CallIndex, userID, "", callSrc, lng, lat)
                End If
            Else
                '向其返回一个不存在的失败
                ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                RaiseEvent SendTaxiCallSms(oridata, "", tid, "", "", "", "", EnumVoiceCmdResult.失败_叫车语音不存在, srcIndex, userID, "", callSrc, lng, lat)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, String.Format("BatchDriverAckVoice:StackTrace:{0}", ex.StackTrace))
        End Try
    End Sub
    ''' <summary>
    ''' Raised by the user when another driver won a text-source call. o is the array built at
    ''' acceptance. It sends 失败_订单已被抢 with the winner's plate from ackVno to this driver's tid.
    ''' Logging follows the constructor's flag.
    ''' </summary>
    Public Sub SendQiangDanFailAckToDriverNonVoice(ByVal o As Object, ByVal cav As ClassCallAckVehicle, ByVal ackVno As String, ByVal ackTid As String)

        Try
            Dim curIndex As Integer = 0
            Dim vnoByte() As Byte = ConvertStringToArray(ackVno)
            ' sendData(2 + n) has n + 3 bytes: index (2), length (1), plate.
            Dim sendData(2 + vnoByte.Length) As Byte
            Dim srcIndex As UInt16 = cav.callIndex
            Dim itcp As TITCP = cav.itcp
            Dim tid As String = cav.tid
            Dim oridata() As Byte = cav.oriData
            Dim callPhoneNum As String = cav.callPhoneNum

            Dim callIndex As Integer = 0
            ' o is indexed late-bound, and indexes 0 to 10 follow the order of aryParam. Only the
            ' user id, the channel and the source are used below.
            Dim userID As String = CStr(o(callIndex))
            callIndex += 1
            Dim cvc As ClassTaxiCallVoiceChannel = o(callIndex)
            callIndex += 1
            Dim voiceUserId As ClassTaxiVoiceUserID = o(callIndex)
            callIndex += 1
            Dim smsUserName As String = o(callIndex)
            callIndex += 1
            Dim smsPwd As String = o(callIndex)
            callIndex += 1
            Dim smsCustomerID As Integer = o(callIndex)
            callIndex += 1
            Dim isSingleTest As Boolean = o(callIndex)
            callIndex += 1
            Dim isNav As Boolean = o(callIndex)
            callIndex += 1
            Dim callSrc As EnumAccessDeviceType = o(callIndex)
            callIndex += 1
            Dim gaoDeKey As String = o(callIndex)
            callIndex += 1
            Dim dbStr As String = o(callIndex)
            callIndex += 1


            Dim srcIndexData() As Byte = ConvertShortToArray(srcIndex)
            Array.Copy(srcIndexData, 0, sendData, curIndex, srcIndexData.Length)
            curIndex += srcIndexData.Length
            sendData(curIndex) = vnoByte.Length
            curIndex += 1
            Array.Copy(vnoByte, 0, sendData, curIndex, vnoByte.Length)
            curIndex += srcIndexData.Length
            ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_订单已被抢, sendData, itcp, _isWriteFileLog, tid)
            ' The call index comes from the channel object, and the coordinates come from cav.
            RaiseEvent SendTaxiCallSms(oridata, callPhoneNum, tid, "", "", "", "", EnumVoiceCmdResult.失败_订单已被抢, cvc.CallIndex, userID, "", callSrc, cav.lng, cav.lat)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendQiangDanFailAckToDriverNonVoice")
        End Try

    End Sub

    '无需语音下时，在此处应该发送终端，手机电话号码的确认
    Public Sub SendQiangDanSuccessAckToDriverNonVoice(ByVal o As Object, ByVal cav As ClassCallAckVehicle)
        ' Order: ack the winner with the passenger phone; fetch the addresses and raise
        ' NeedSendCallUserinfoToDriver; reverse-geocode the driver when isNav is set; broadcast
        ' 派单已被抢 with plate and address; raise RecDriverAck; release queued messages; then send or
        ' skip the SMS according to company settings, and raise SendTaxiCallSms.
        Try

            Dim itcp As TITCP = cav.itcp
            Dim oridata As Byte() = cav.oriData
            Dim vno As String = cav.vno
            Dim tid As String = cav.tid
            Dim lng As Decimal = cav.lng
            Dim lat As Decimal = cav.lat
            Dim driverPhoneNum As String = cav.driverPhoneNum

            Dim srcIndex As UInt16 = cav.callIndex

            Dim sendIndex As Integer = 0
            Dim tmpBytes() As Byte
            ' Ack payload: call index (2), phone length (1), phone bytes.
            Dim sendData(3 + cav.callPhoneNum.Length - 1) As Byte

            tmpBytes = ConvertShortToArray(srcIndex)
            Array.Copy(tmpBytes, 0, sendData, sendIndex, tmpBytes.Length)
            sendIndex += tmpBytes.Length
            sendData(sendIndex) = cav.callPhoneNum.Length
            sendIndex += 1
            tmpBytes = ConvertStringToArray(cav.callPhoneNum)
            Array.Copy(tmpBytes, 0, sendData, sendIndex, tmpBytes.Length)

            Dim isWriteLog As Boolean = _isWriteFileLog
            My.Application.Log.WriteEntry("开始处理司机确认")
            ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.成功, sendData, itcp, isWriteLog, tid)

            Dim callIndex As Integer = 0
            Dim userID As String = CStr(o(callIndex))
            callIndex += 1
            Dim cvc As ClassTaxiCallVoiceChannel = o(callIndex)
            callIndex += 1
            Dim voiceUserId As ClassTaxiVoiceUserID = o(callIndex)
            callIndex += 1
            Dim smsUserName As String = o(callIndex)
            callIndex += 1
            Dim smsPwd As String = o(callIndex)
            callIndex += 1
            Dim smsCustomerID As Integer = o(callIndex)
            callIndex += 1
            Dim isSingleTest As Boolean = o(callIndex)
            callIndex += 1
            Dim isNav As Boolean = o(callIndex)
            callIndex += 1
            Dim callSrc As EnumAccessDeviceType = o(callIndex)
            callIndex += 1
            Dim gaoDeKey As String = o(callIndex)
            callIndex += 1
            Dim dbStr As String = o(callIndex)
            callIndex += 1

            ' This uses databaseStr. A missing row leaves both addresses empty.
            Dim tcm As ClassTaxiCallMsg = taxiCallMsgManager.GetClassByCallIDCallPhone(databaseStr, srcIndex, cvc.callPhoneNum)
            Dim taxiDepAddr As String = ""
            Dim taxiDest As String = ""
            If Not tcm Is Nothing Then
                taxiDepAddr = tcm.depAddr
                taxiDest = tcm.destAddr
            End If

            ' sendData is handed to the event here and later replaced by ReDim Preserve, which
            ' allocates a new array, so handlers keep the ack payload.
            RaiseEvent NeedSendCallUserinfoToDriver(sendData, cvc.callPhoneNum, taxiDepAddr, taxiDest, tid, vno)

            Dim driverAddr As String = ""
            '如果是抢单短信下发

            If isNav Then
                '查询地址
                Dim getAddr As New GaoDe.ClassGetGaoDeAddrSync()
                ' Uses the acceptance coordinates. Only an info value of "ok" (any case) sets the
                ' address, formed as the formatted address plus the first road if there is one.
                Dim addr As GaoDe.GaoDeAddrResult = getAddr.GetAddr(gaoDeKey, lng, lat, 0)
                If isWriteLog Then
                    My.Application.Log.WriteEntry(String.Format("去查地址准备发送短信到{0},lng:{1},lat:{2}", cvc.callPhoneNum, lng, lat))
                End If
                If addr.info.ToLower = "ok" Then
                    Dim rage As GaoDe.regeocode = addr.regeocode
                    driverAddr = rage.formatted_address
                    If rage.roads.Length > 0 Then
                        driverAddr &= " " & rage.roads(0).ToString
                    End If
                    If isWriteLog Then
                        My.Application.Log.WriteEntry(String.Format("地址{1}查询到，准备发送短信到{0},lng:{2},lat:{3}", cvc.callPhoneNum, driverAddr, lng, lat))
                    End If
                End If
            End If
            ' ASCII commas and semicolons become their full-width forms, so the address carries
            ' neither into the broadcast or the SMS. CompactAddrXian then shortens it.
            driverAddr = driverAddr.Replace(",", "，").Replace(";", "；")
            driverAddr = zipCodeManager.CompactAddrXian(driverAddr)

            Dim renData() As Byte = ConvertStringToArray(vno)
            ' Broadcast payload: callSrc (1), call index (2), plate length (1), plate, address
            ' length (1), address. ReDim Preserve(3 + n) gives n + 4 bytes, so a 7-byte plate
            ' gives 11 bytes.
            ReDim Preserve sendData(3 + renData.Length)
            sendIndex = 0

            sendData(sendIndex) = cvc.CallSrc
            sendIndex += 1
            tmpBytes = ConvertShortToArray(cvc.CallIndex)
            Array.Copy(tmpBytes, 0, sendData, sendIndex, tmpBytes.Length)
            sendIndex += tmpBytes.Length
            sendData(sendIndex) = renData.Length
            sendIndex += 1
            Array.Copy(renData, 0, sendData, sendIndex, renData.Length)
            sendIndex += renData.Length

            ' ReDim to (old length + m) adds m + 1 bytes. For an 11-byte array and a 30-byte
            ' address that gives 42 bytes, with the length at index 11 and the address in bytes 12
            ' to 41.
            renData = ConvertStringToArray(driverAddr)
            ReDim Preserve sendData(sendData.Length + renData.Length)
            sendData(sendIndex) = renData.Length
            sendIndex += 1
            Array.Copy(renData, 0, sendData, sendIndex, renData.Length)

            ' Sent as 派单已被抢 through SendVoiceMsgToAll, using the winner's AckTid from the channel
            ' object.
            voiceUserId.SendVoiceMsgToAll(cvc.AckTid, itcp, isSingleTest, isWriteLog, sendData, EnumVoiceCmd.派单已被抢, EnumVoiceCmdResult.成功)
            My.Application.Log.WriteEntry("结束处理司机确认")
            RaiseEvent RecDriverAck(oridata, tid, vno, driverPhoneNum, cvc.CallIndex, userID, cvc.callPhoneNum, driverAddr, callSrc, lng, lat)

            '只有当司机确认成功后才将未处理的传单消息发送出去,会导致客户端已经接收后退出叫车.
            voiceUserId.BatchSendQueueOnAck()
            Dim servicephone As String = ""
            Dim serviceAddr As String = ""
            Dim ctci As ClassTaxiCompanyInfo = taxiCompanyInfoManager.GetCompanyInfoByCompanyID(userID)
            If Not ctci Is Nothing Then
                serviceAddr = ctci.companyName
                servicephone = ctci.servicePhone
                ' An SMS is sent only when the company has isSendSms set, and only the sent text
                ' has '#' removed. A non-Nothing gateway result is recorded with the call index,
                ' user id and plate. The other two branches only raise SendTaxiCallSms, with a
                ' suffix on the text.
                If ctci.isSendSms Then
                    Dim cs As String = String.Format("您好:{3}接单{0}司机:{1}{0}位置:{2}{0}{5}【{4}】", vbCrLf, driverPhoneNum, driverAddr, vno, serviceAddr, servicephone).Replace("#", "")
                    Dim smsManager As New LcqxtSms.ClassLcqxtSmsManager
                    ' The channel object is passed as the last argument, so it travels with the
                    ' SMS request.
                    Dim resultSms As LcqxtSms.ClassLcqxtReturnsms = smsManager.SendSms(smsCustomerID, smsUserName, smsPwd, cvc.callPhoneNum, cs, cvc)
                    If resultSms IsNot Nothing Then
                        With resultSms
                            If cvc IsNot Nothing Then
                                Dim gys As New ZenriRen.ClassZenrirenYujingSms
                                With gys
                                    .createDate = Now
                                    .Doc_Number = cvc.CallIndex
                                    .yuJingSite = userID
                                    .yuJingContent = cs
                                    .rcvPhone = cvc.callPhoneNum
                                    .userName = cvc.AckVno
                                    .userRole = 1
                                End With
                                yuJingSmsManager.Insert(databaseStr, gys)
                            Else
                                My.Application.Log.WriteEntry(String.Format("cvc is nothing,{0}", resultSms.ToString))
                            End If
                        End With
                    End If
                    RaiseEvent SendTaxiCallSms(oridata, cvc.callPhoneNum, tid, vno, driverPhoneNum, driverAddr, serviceAddr, EnumVoiceCmdResult.成功, cvc.CallIndex, userID, cs, callSrc, lng, lat)
                    If isWriteLog Then
                        My.Application.Log.WriteEntry(String.Format("sendSms1:{0}, lng:{1}, lat:{2}", cs, lng, lat))
                    End If
                Else
                    Dim cs As String = String.Format("您好:{3}接单{0}司机:{1}{0}位置:{2}{0}{5}【{4}】--短信禁发", vbCrLf, driverPhoneNum, driverAddr, vno, serviceAddr, servicephone)
                    RaiseEvent SendTaxiCallSms(oridata, cvc.callPhoneNum, tid, vno, driverPhoneNum, driverAddr, serviceAddr, EnumVoiceCmdResult.成功, cvc.CallIndex, userID, cs, callSrc, lng, lat)
                End If
            Else
                Dim cs As String = String.Format("您好:{3}接单{0}司机:{1}{0}位置:{2}{0}{5}【{4}】--企业信息不全", vbCrLf, driverPhoneNum, driverAddr, vno, serviceAddr, servicephone)
                RaiseEvent SendTaxiCallSms(oridata, cvc.callPhoneNum, tid, vno, driverPhoneNum, driverAddr, serviceAddr, EnumVoiceCmdResult.成功, cvc.CallIndex, userID, cs, callSrc, lng, lat)
                If isWriteLog Then
                    My.Application.Log.WriteEntry(String.Format("sendSms3:{0}, lng:{1}, lat:{2}", cs, lng, lat))
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendQiangDanSuccessAckToDriverNonVoice" & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Voice-path counterpart of the text fail handler. It sends 失败_订单已被抢 with the winner's plate
    ''' to this driver. Of the unpacked array, only the user id and the source are used.
    ''' </summary>
    Public Sub SendQiangDanFailAckToDriver(ByVal o As Object, ByVal cav As ClassCallAckVehicle, ByVal ackVno As String, ByVal ackTid As String)
        Try

            Dim clientreqIndex As UInt16 = cav.callIndex
            Dim itcp As TITCP = cav.itcp
            Dim tid As String = cav.tid
            Dim oridata() As Byte = cav.oriData

            Dim curIndex As Integer = 0
            Dim vnoByte() As Byte = ConvertStringToArray(ackVno)
            ' Same size rule as the text path: n + 3 bytes for an n-byte plate.
            Dim sendData(2 + vnoByte.Length) As Byte


            Dim clientreqIndexData() As Byte = ConvertShortToArray(clientreqIndex)
            Array.Copy(clientreqIndexData, 0, sendData, curIndex, clientreqIndexData.Length)
            curIndex += clientreqIndexData.Length
            sendData(curIndex) = vnoByte.Length
            curIndex += 1
            Array.Copy(vnoByte, 0, sendData, curIndex, vnoByte.Length)
            curIndex += clientreqIndexData.Length

            Dim index As Integer = 0
            Dim userID As String = CStr(o(index))
            index += 1
            Dim cvc As ClassTaxiCallVoiceChannel = o(index)
            index += 1
            Dim voiceUserId As ClassTaxiVoiceUserID = o(index)
            index += 1
            Dim smsUserName As String = o(index)
            index += 1
            Dim smsPwd As String = o(index)
            index += 1
            Dim smsCustomerID As Integer = o(index)
            index += 1
            Dim isSingleTest As Boolean = o(index)
            index += 1
            Dim isNav As Boolean = o(index)
            index += 1
            Dim callSrc As EnumAccessDeviceType = o(index)
            index += 1
            Dim gaoDeKey As String = o(index)
            index += 1
            Dim dbStr As String = o(index)
            index += 1
            ' The call index in the event comes from cav here, while the text handler takes it
            ' from the channel object.
            ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_订单已被抢, sendData, itcp, _isWriteFileLog, tid)
            RaiseEvent SendTaxiCallSms(oridata, cav.callPhoneNum, tid, "", "", "", "", EnumVoiceCmdResult.失败_订单已被抢, cav.callIndex, userID, "", callSrc, cav.lng, cav.lat)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendQiangDanFailAckToDriver" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Voice-path success handler, differing from the text one in four ways. A Nothing cav is
    ''' logged and ignored. NeedSendCallUserinfoToDriver gets empty addresses. The broadcast and
    ''' queue release sit in their own Try, so RecDriverAck and the SMS still happen if they fail.
    ''' The SMS section is guarded separately as well.
    ''' </summary>
    Public Sub SendQiangDanSucessAckToDriver(ByVal o As Object, ByVal cav As ClassCallAckVehicle)
        Try
            ' Checked before anything is read, because every field below comes from cav.
            If cav Is Nothing Then
                My.Application.Log.WriteEntry("SendQiangDanSucessAckToDriver cav is nothing")
                Exit Sub
            End If

            Dim itcp As TITCP = cav.itcp
            Dim oridata As Byte() = cav.oriData
            Dim vno As String = cav.vno
            Dim tid As String = cav.tid
            Dim lng As Decimal = cav.lng
            Dim lat As Decimal = cav.lat
            Dim driverPhoneNum As String = cav.driverPhoneNum

            Dim srcIndex As UInt16 = cav.callIndex

            Dim callIndex As Integer = 0
            Dim userID As String = CStr(o(callIndex))
            callIndex += 1
            Dim cvc As ClassTaxiCallVoiceChannel = o(callIndex)
            callIndex += 1
            Dim voiceUserId As ClassTaxiVoiceUserID = o(callIndex)
            callIndex += 1
            Dim smsUserName As String = o(callIndex)
            callIndex += 1
            Dim smsPwd As String = o(callIndex)
            callIndex += 1
            Dim smsCustomerID As Integer = o(callIndex)
            callIndex += 1
            Dim isSingleTest As Boolean = o(callIndex)
            callIndex += 1
            Dim isNav As Boolean = o(callIndex)
            callIndex += 1
            Dim callSrc As EnumAccessDeviceType = o(callIndex)
            callIndex += 1
            Dim gaoDeKey As String = o(callIndex)
            callIndex += 1
            Dim dbStr As String = o(callIndex)
            callIndex += 1

            Dim lastVoiceByteIndex As Integer = 0
            Dim tmpBytes() As Byte
            Dim sendData(3 + cav.callPhoneNum.Length - 1) As Byte

            tmpBytes = ConvertShortToArray(srcIndex)
            Array.Copy(tmpBytes, 0, sendData, lastVoiceByteIndex, tmpBytes.Length)
            lastVoiceByteIndex += tmpBytes.Length
            sendData(lastVoiceByteIndex) = cav.callPhoneNum.Length
            lastVoiceByteIndex += 1

            tmpBytes = ConvertStringToArray(cav.callPhoneNum)
            Array.Copy(tmpBytes, 0, sendData, lastVoiceByteIndex, tmpBytes.Length)

            '发送下发命令给客户端
            Dim isWriteLog As Boolean = _isWriteFileLog
            '确认发送
            ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.成功, sendData, itcp, isWriteLog, tid)
            ' No call-message lookup is made on this path, so the departure and destination are
            ' empty strings.
            RaiseEvent NeedSendCallUserinfoToDriver(sendData, cvc.callPhoneNum, "", "", tid, vno)

            Dim driverAddr As String = ""
            ' Reverse geocoding follows the same rules as the text path: only an "ok" answer sets
            ' the address.
            If isNav Then
                '查询地址
                Dim getAddr As New GaoDe.ClassGetGaoDeAddrSync()
                Dim addr As GaoDe.GaoDeAddrResult = getAddr.GetAddr(gaoDeKey, lng, lat, 0)
                If isWriteLog Then
                    My.Application.Log.WriteEntry(String.Format("去查地址准备发送短信到{0},lng:{1},lat:{2}", cvc.callPhoneNum, lng, lat))
                End If
                If addr.info.ToLower = "ok" Then
                    Dim rage As GaoDe.regeocode = addr.regeocode
                    driverAddr = rage.formatted_address
                    If rage.roads.Length > 0 Then
                        driverAddr &= " " & rage.roads(0).ToString
                    End If
                    If isWriteLog Then
                        My.Application.Log.WriteEntry(String.Format("地址{1}查询到，准备发送短信到{0},lng:{2},lat:{3}", cvc.callPhoneNum, driverAddr, lng, lat))
                    End If
                End If
            End If
            driverAddr = driverAddr.Replace(",", "，").Replace(";", "；")
            driverAddr = zipCodeManager.CompactAddrXian(driverAddr)

            Dim renData() As Byte
            ' If the payload build or the broadcast fails, it is only logged, and the handler goes
            ' on to raise RecDriverAck and send the SMS.
            Try

                renData = ConvertStringToArray(vno)
                ReDim Preserve sendData(3 + renData.Length)
                lastVoiceByteIndex = 0
                sendData(lastVoiceByteIndex) = cvc.CallSrc
                lastVoiceByteIndex += 1
                tmpBytes = ConvertShortToArray(cvc.CallIndex)
                Array.Copy(tmpBytes, 0, sendData, lastVoiceByteIndex, tmpBytes.Length)
                lastVoiceByteIndex += tmpBytes.Length
                sendData(lastVoiceByteIndex) = renData.Length
                lastVoiceByteIndex += 1
                Array.Copy(renData, 0, sendData, lastVoiceByteIndex, renData.Length)
                lastVoiceByteIndex += renData.Length


                ' An empty plate is only logged; the broadcast still goes out with a plate length
                ' of 0.
                If renData.Length = 0 Then
                    My.Application.Log.WriteEntry(String.Format("车牌号长度为0，222，ackvno:{0},userid:{1},callindex:{2},vehicleno:{3}", cvc.AckVno, userID, cvc.CallIndex, vno))
                End If


                renData = ConvertStringToArray(driverAddr)
                ReDim Preserve sendData(sendData.Length + renData.Length)
                sendData(lastVoiceByteIndex) = renData.Length
                lastVoiceByteIndex += 1
                Array.Copy(renData, 0, sendData, lastVoiceByteIndex, renData.Length)

                voiceUserId.SendVoiceMsgToAll(cvc.AckTid, itcp, isSingleTest, isWriteLog, sendData, EnumVoiceCmd.派单已被抢, EnumVoiceCmdResult.成功)
                voiceUserId.BatchSendQueueOnAck()

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendQiangDanSucessAckToDriver1111:" & ex.StackTrace)
            End Try
            ' Raised outside the inner Try, so it happens even if the broadcast failed.
            RaiseEvent RecDriverAck(oridata, tid, vno, driverPhoneNum, cvc.CallIndex, userID, cvc.callPhoneNum, driverAddr, callSrc, lng, lat)

            Dim servicephone As String = ""
            Dim serviceAddr As String = ""
            Dim ctci As ClassTaxiCompanyInfo = taxiCompanyInfoManager.GetCompanyInfoByCompanyID(userID)
            ' Company lookup and SMS follow the same three branches as the text path, but under
            ' their own Try.
            Try


                If Not ctci Is Nothing Then
                    serviceAddr = ctci.companyName
                    servicephone = ctci.servicePhone
                    If ctci.isSendSms Then
                        Dim cs As String = String.Format("您好:{3}接单{0}司机:{1}{0}位置:{2}{0}{5}【{4}】", vbCrLf, driverPhoneNum, driverAddr, vno, serviceAddr, servicephone).Replace("#", "")
                        Dim smsManager As New LcqxtSms.ClassLcqxtSmsManager
                        Dim resultSms As LcqxtSms.ClassLcqxtReturnsms = smsManager.SendSms(smsCustomerID, smsUserName, smsPwd, cvc.callPhoneNum, cs, cvc)
                        If resultSms IsNot Nothing Then
                            With resultSms
                                If cvc IsNot Nothing Then
                                    Dim gys As New ZenriRen.ClassZenrirenYujingSms
                                    With gys
                                        .createDate = Now
                                        .Doc_Number = cvc.CallIndex
                                        .yuJingSite = userID
                                        .yuJingContent = cs
                                        .rcvPhone = cvc.callPhoneNum
                                        .userName = cvc.AckVno
                                        .userRole = 1
                                    End With
                                    yuJingSmsManager.Insert(databaseStr, gys)
                                Else
                                    My.Application.Log.WriteEntry(String.Format("cvc is nothing,{0}", resultSms.ToString))
                                End If
                            End With
                        End If
                        RaiseEvent SendTaxiCallSms(oridata, cvc.callPhoneNum, tid, vno, driverPhoneNum, driverAddr, serviceAddr, EnumVoiceCmdResult.成功, cvc.CallIndex, userID, cs, callSrc, lng, lat)
                        If isWriteLog Then
                            My.Application.Log.WriteEntry(String.Format("sendSms1:{0}, lng:{1}, lat:{2}", cs, lng, lat))
                        End If
                    Else
                        Dim cs As String = String.Format("您好:{3}接单{0}司机:{1}{0}位置:{2}{0}{5}【{4}】--短信禁发", vbCrLf, driverPhoneNum, driverAddr, vno, serviceAddr, servicephone)
                        RaiseEvent SendTaxiCallSms(oridata, cvc.callPhoneNum, tid, vno, driverPhoneNum, driverAddr, serviceAddr, EnumVoiceCmdResult.成功, cvc.CallIndex, userID, cs, callSrc, lng, lat)
                        If isWriteLog Then
                            My.Application.Log.WriteEntry(String.Format("sendSms2:{0}, lng:{1}, lat:{2}", cs, lng, lat))
                        End If
                    End If
                Else
                    Dim cs As String = String.Format("您好:{3}接单{0}司机:{1}{0}位置:{2}{0}{5}【{4}】--企业信息不全", vbCrLf, driverPhoneNum, driverAddr, vno, serviceAddr, servicephone)
                    RaiseEvent SendTaxiCallSms(oridata, cvc.callPhoneNum, tid, vno, driverPhoneNum, driverAddr, serviceAddr, EnumVoiceCmdResult.成功, cvc.CallIndex, userID, cs, callSrc, lng, lat)
                    If isWriteLog Then
                        My.Application.Log.WriteEntry(String.Format("sendSms3:{0}, lng:{1}, lat:{2}", cs, lng, lat))
                    End If
                End If

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendQiangDanSucessAckToDriver2222:" & ex.StackTrace)
            End Try

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendQiangDanSucessAckToDriver:" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the user's event unchanged to this manager's listeners.
    ''' </summary>
    Public Sub TaxiCallVoiceRcvEndSubEvent(ByVal o As Object, ByVal phoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal callChannel As Byte, ByVal result As EnumVoiceCmdResult, ByVal callId As UInt16, ByVal companyID As String, ByVal callData() As Byte, ByVal dbSn As Integer)
        RaiseEvent TaxiCallVoiceRcvEnd(o, phoneNum, callSrc, callChannel, result, callId, companyID, callData, dbSn)
    End Sub

    ''' <summary>
    ''' Builds a reply frame of 6 + n bytes: head, cmd, result, length high byte, length low byte,
    ''' data, end. With 3 data bytes the length bytes are 0 and 3, the data fills indexes 5 to 7,
    ''' and the end flag is at index 8. Any exception returns Nothing.
    ''' </summary>
    Public Function GetAckCmd(ByVal cmd As EnumVoiceCmd, ByVal result As EnumVoiceCmdResult, ByVal data() As Byte) As Byte()
        Try
            Dim returnData(5 + data.Length) As Byte
            Dim index As Integer = 0
            returnData(index) = headFlag
            index += 1
            returnData(index) = cmd
            index += 1
            returnData(index) = result
            index += 1
            '语音分包时，data包含在最后的帧内，或者不包含数据
            Dim dataLength As UInt16 = data.Length
            returnData(index) = ((dataLength And &HFF00) >> 8)
            index += 1
            returnData(index) = (dataLength And &HFF)
            index += 1
            Array.Copy(data, 0, returnData, index, data.Length)
            index += data.Length
            returnData(index) = endFlag
            Return returnData
            '0 126 头  1 11动作指令 2 结果 3 4 包长度 5不定长数据 n 1 包尾
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceManager_GetAckCmd")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' For an existing user, returns that user's ChannelUpdate result. A new user is created,
    ''' hooked to userCallAck, added to voiceHash, restored by InitCallIDByUserID, hooked to
    ''' speakOver, and answered 成功.
    ''' </summary>
    Public Function ChannelUpdate(ByVal userID As String, ByVal channelId As Byte, ByVal tid As String, ByVal itcp As TITCP, ByVal isWriteLog As Boolean) As EnumVoiceCmdResult
        Try
            If Not voiceHash Is Nothing Then
                Dim u As ClassTaxiVoiceUserID = voiceHash(userID)
                If Not u Is Nothing Then
                    Return u.ChannelUpdate(tid, channelId, itcp, isWriteLog)
                Else
                    ' This login overload builds the user without a position or databaseStr.
                    u = New ClassTaxiVoiceUserID(userID, tid, channelId, itcp, isWriteLog)
                    RemoveHandler u.userCallAckEvent, AddressOf userCallAck
                    AddHandler u.userCallAckEvent, AddressOf userCallAck
                    voiceHash.Add(userID, u)
                    ' InitCallIDByUserID reads the user back from voiceHash, so the Add must come
                    ' first.
                    InitCallIDByUserID(userID)
                    RemoveHandler u.speakOverEvent, AddressOf SubSpeakOverEvent
                    AddHandler u.speakOverEvent, AddressOf SubSpeakOverEvent
                    Return EnumVoiceCmdResult.成功
                End If
            Else
                Return EnumVoiceCmdResult.失败_内存表未初始化
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceManager_ChannelUpdate")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
    ''' <summary>
    ''' Heartbeat overload. A new user receives the reported position and databaseStr through the
    ''' constructor; otherwise it follows the same order as the login overload.
    ''' </summary>
    Public Function ChannelUpdate(ByVal userID As String, ByVal channelId As Byte, ByVal tid As String, ByVal itcp As TITCP, ByVal isWriteLog As Boolean, ByVal lng As Double, ByVal lat As Double, ByVal isValide As EnumIsValideGps, ByVal accState As EnumIsPowerOn, ByVal loadOnState As EnumLoadOnState) As EnumVoiceCmdResult
        Try
            If Not voiceHash Is Nothing Then
                Dim u As ClassTaxiVoiceUserID = voiceHash(userID)
                If Not u Is Nothing Then
                    Return u.ChannelUpdate(tid, channelId, itcp, isWriteLog, lng, lat, isValide, accState, loadOnState)
                Else
                    ' The position defaults set in the heartbeat branch reach here when the
                    ' payload was short.
                    u = New ClassTaxiVoiceUserID(userID, tid, channelId, itcp, isWriteLog, lng, lat, isValide, accState, loadOnState, databaseStr)
                    RemoveHandler u.userCallAckEvent, AddressOf userCallAck
                    AddHandler u.userCallAckEvent, AddressOf userCallAck
                    voiceHash.Add(userID, u)
                    InitCallIDByUserID(userID)
                    RemoveHandler u.speakOverEvent, AddressOf SubSpeakOverEvent
                    AddHandler u.speakOverEvent, AddressOf SubSpeakOverEvent

                    Return EnumVoiceCmdResult.成功
                End If
            Else
                Return EnumVoiceCmdResult.失败_内存表未初始化
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceManager_ChannelUpdate")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function


    ''' <summary>
    ''' Re-raises a user's call-ack event unchanged as userCallAckEvent.
    ''' </summary>
    Public Sub userCallAck(ByVal o As Object, ByVal callDate As Date, ByVal callIndex As UInt16, ByVal callPhoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal userID As String, ByVal acked As EnumTaxiCallAckResult)
        RaiseEvent userCallAckEvent(o, callDate, callIndex, callPhoneNum, callSrc, userID, acked)
    End Sub
    Public Event userCallAckEvent(ByVal o As Object, ByVal callDate As Date, ByVal callIndex As UInt16, ByVal callPhoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal userID As String, ByVal acked As EnumTaxiCallAckResult)

    ''' <summary>
    ''' Re-raises a user's speak-over event unchanged as SpeakOverEvent.
    ''' </summary>
    Public Sub SubSpeakOverEvent(ByVal o As Object, ByVal tid As String, ByVal channelId As Byte, ByVal startTime As Date, ByVal endTime As Date, ByVal data() As Byte, ByVal userID As String)
        RaiseEvent SpeakOverEvent(o, tid, channelId, startTime, endTime, data, userID)
    End Sub
    Public Event SpeakOverEvent(ByVal o As Object, ByVal tid As String, ByVal channelId As Byte, ByVal startTime As Date, ByVal endTime As Date, ByVal data() As Byte, ByVal userID As String)

    ''' <summary>
    ''' Returns the user's ChannelDelete result, or 失败_用户不存在 if the user is missing. The user object
    ''' stays in voiceHash either way.
    ''' </summary>
    Public Function ChannelDelete(ByVal userID As String, ByVal channelId As Byte, ByVal tid As String) As EnumVoiceCmdResult
        Try
            If Not voiceHash Is Nothing Then
                Dim sirg As ClassTaxiVoiceUserID = voiceHash(userID)
                If Not sirg Is Nothing Then
                    Return sirg.ChannelDelete(tid, channelId)
                Else
                    Return EnumVoiceCmdResult.失败_用户不存在
                End If
            Else
                Return EnumVoiceCmdResult.失败_内存表未初始化
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceManager_ChannelDelete")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
    ''' <summary>
    ''' Logs an SMS gateway result. sendObj is cast to the call channel, matching the last argument
    ''' given to SendSms above.
    ''' </summary>
    Private Sub smsManager_sendOver(sender As Object, sendResult As LcqxtSms.ClassLcqxtReturnsms, sendObj As Object)
        Try
            Dim cvc As ClassTaxiCallVoiceChannel = sendObj
            If sendResult IsNot Nothing Then
                With sendResult
                    If cvc IsNot Nothing Then
                        My.Application.Log.WriteEntry(String.Format("{0}短信发送结果{1}", cvc.callPhoneNum, .ToString, cvc.ToString))
                    Else
                        My.Application.Log.WriteEntry(String.Format("cvc is nothing,{0}", .ToString))
                    End If
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "smsManager_sendOver")
        End Try
    End Sub

    ''' <summary>
    ''' The acceptance handlers read this flag because their event signatures carry no log flag of
    ''' their own.
    ''' </summary>
    Dim _isWriteFileLog As Boolean = False
    ''' <summary>
    ''' This is the only place voiceSendCache is assigned, and it receives the same log flag.
    ''' </summary>
    Sub New(ByVal isWriteLog As Boolean)
        _isWriteFileLog = isWriteLog
        voiceSendCache = New ClassTaxiVoiceSendCache(isWriteLog)
    End Sub
End Class
End Namespace
