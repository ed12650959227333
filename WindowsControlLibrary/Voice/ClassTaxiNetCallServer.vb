Imports WindowsControlLibrary.GaoDe
Namespace Voice
''' <summary>
''' Server side of a UDP taxi-call protocol. Raw bytes given to BatchRec are put back together into
''' frames by packetManager. packetManager_RecEntirePacket then parses each frame and dispatches on
''' its command byte to handlers for position, multimedia, login, calling, grabbing, pickup,
''' finishing, rating, cancelling, group changes and forwarding. Replies are framed by Escape and
''' are never sent from this class: every outgoing frame leaves through the NeedSendToTerminal
''' event, so the host must handle that event before anything reaches a terminal.
''' </summary>
Public Class ClassTaxiNetCallServer
    Dim tempGroupManager As New ClassTempGroupManager '枢纽上动态群组数据表
    Dim tempGroupIngManager As New ClassTempGroupingManager '在线组用户数据表
    Dim taxiRunningInfoManager As New ClassTaxiRunningInfoManager '出租车运营信息表
    Dim taxiFeeSetManager As New ClassTaxiFeeSetManager '出租车计费设置
    Dim planetManager As New ClassPlanetDataManager '行车计费图形计费数据定位点数据
    Dim historyRoadInfoManager As New ClassHistoryRoadInfoManager '历史轨迹表
    ''' <summary>
    ''' Two-byte start marker of a frame. The same array goes to packetManager for splitting
    ''' incoming data, and Escape copies it to the front of every outgoing frame, so changing it
    ''' changes both directions at once.
    ''' </summary>
    Dim headBytes As Byte() = {125, 125}
    ''' <summary>
    ''' Two-byte end marker. packetManager uses it to find the end of incoming frames, and Escape
    ''' writes it as the last two bytes of every outgoing frame.
    ''' </summary>
    Dim endBytes As Byte() = {126, 126}
    Dim vehicleInfoManager As New ClassVehicleInfoManager
    ''' <summary>
    ''' Splits received bytes into whole frames using the two markers. VB runs field initializers in
    ''' declaration order, so headBytes and endBytes are already set when this is constructed.
    ''' Moving this line above them would hand Nothing to the constructor.
    ''' </summary>
    Private WithEvents packetManager As New ClassBatchEntirePacket(headBytes, endBytes)
    ''' <summary>
    ''' File next to the executable; SaveCmdHash writes sendCmdList here and ReadCmdHash reads it
    ''' back.
    ''' </summary>
    Private cmdHashFile As String = My.Application.Info.DirectoryPath & "\udpCmd.mem"
    ''' <summary>
    ''' Set only by the constructor. In this class it gates just the log lines around the GaoDe
    ''' address lookup in the grab handler.
    ''' </summary>
    Private writeLog As Boolean
    '黑名单电话缓存表
    Dim blackPhoneHash As Hashtable = Hashtable.Synchronized(New Hashtable)

    '用户手机号汉显修正助手
    Dim zipCodeManager As New ClassZipCodeManager
    ''' <summary>
    ''' Used to resolve the company ID in a passenger call; SetZipCodeManager can replace this
    ''' instance.
    ''' </summary>
    Dim taxiCompanyInfoManager As New ClassTaxiCompanyInfoManager
    ''' <summary>
    ''' Used here only to record the no-service result of a passenger call.
    ''' </summary>
    Dim taxiCallMsgManager As New ClassTaxiCallMsgManager
    ''' <summary>
    ''' Resolves a driver's registration from a terminal ID or phone. Position, grab, pickup, finish
    ''' and driver-cancel handling all depend on it, and SetZipCodeManager can replace it.
    ''' </summary>
    Dim taxiCallUserManager As New ClassTaxiCallUserinfoManager
    ''' <summary>
    ''' Connection string passed to every manager lookup and insert; it stays empty until the
    ''' constructor sets it.
    ''' </summary>
    Dim _databaseStr As String = ""
    ''' <summary>
    ''' Key passed to ClassGetGaoDeAddrSync.GetAddr when the address of a grabbing driver is looked
    ''' up.
    ''' </summary>
    Dim _gaoDeKey As String = ""
    '刷卡交易事件
    Public Event RecDataTrans(sender As Object, dataTransType As EnumDataTransType, dstObj As String, transData As Byte(), transEntireData() As Byte, deviceType As EnumAccessDeviceType, userType As EnumClientUserType)
    '语音电话呼入事件
    Public Event RecClientAck(sender As Object, cmd As EnumAppUdpCmd, ackSerialNo As UInt16, recAUB As ClassAppCommBasic)
    '临时分组 信息变化通知应答
    Public Event RecTempGroupChangeEvent(sender As Object, tempGroupID As Integer, tempGroupName As String, oprState As EnumDatabaseOprState, oprMan As String, clientType As EnumAccessDeviceType, userType As EnumClientUserType, oriTid As String)
    '多媒体信息事件
    Public Event RecMultimedia(sender As Object, pos As ClassSendMsg, multiFlag As String, mt As EnumMultiMediaType, recAUB As ClassAppCommBasic)
    Public Event RecMultimediaGroup(sender As Object, pos As ClassSendMsg, multiFlag As String, mt As EnumMultiMediaType, groupStr As String, recAUB As ClassAppCommBasic, srcObjId As String)
    Public Event RecMultimediaUser(sender As Object, pos As ClassSendMsg, multiFlag As String, mt As EnumMultiMediaType, groupStr As String, recAUB As ClassAppCommBasic, srcObjId As String)

    '定位信息事件
    Public Event RecPosition(sender As Object, pos As ClassSendMsg, recAUB As ClassAppCommBasic, dstObj As String, dstType As EnumDataTransType, vehicleSN As Integer)
    '文本信息下发事件
    Public Event RecTaxiCallMsg(sender As Object, pos As ClassSendMsg, callMsg As ClassTaxiCallMsg, callInfoBytes() As Byte, result As EnumTaxiCallAckResult, callIndex As Integer, deviceType As EnumAccessDeviceType)

    '司机应答抢单
    Public Event RecDriverAckOrder(sender As Object, pos As ClassSendMsg, callIndex As UShort, result As EnumTaxiCallAckResult, ackVno As String, auccm As ClassAndroidUdpClientCallMsg, deviceType As EnumAccessDeviceType, driverAddr As String)

    '司机取消订单接收
    Public Event RecDriverCancelOrder(sender As Object, callIndex As UShort, cancelReason As EnumCancelReason, companyId As String, auucm As ClassAndroidUdpClientCallMsg, result As EnumTaxiCallAckResult, deviceType As EnumAccessDeviceType)
    '乘客取消订单
    Public Event RecPassengerCancelOrder(sender As Object, callIndex As UShort, cancelReason As EnumCancelReason, companyId As String, auucm As ClassAndroidUdpClientCallMsg, result As EnumTaxiCallAckResult, deviceType As EnumAccessDeviceType)

    ''' <summary>
    ''' Pending outgoing commands. The key is the terminal ID and the value is a synchronized
    ''' Hashtable that maps a frame serial number to the framed bytes. SendCommandToTer adds entries
    ''' and RemoveCmdBySerialNo drops single ones. The tail of packetManager_RecEntirePacket
    ''' re-sends from it, and SaveCmdHash/ReadCmdHash persist it.
    ''' </summary>
    Dim sendCmdList As Hashtable = Hashtable.Synchronized(New Hashtable)
    '正在登录的终端列表
    Dim tm As New ClassTerminalLoginInfoManager
    ''' <summary>
    ''' A Nothing list leaves the current blacklist untouched. Otherwise the table is cleared and
    ''' rebuilt from clones keyed by tel. When two entries share a phone, the first one wins and
    ''' later ones are skipped instead of throwing on Add.
    ''' </summary>
    Sub SetBlackPhoneList(ByVal bpl As List(Of ClassTaxiCallPhoneBlack))
        If Not bpl Is Nothing Then
            blackPhoneHash.Clear()
            For Each b As ClassTaxiCallPhoneBlack In bpl
                If Not blackPhoneHash.ContainsKey(b.tel) Then blackPhoneHash.Add(b.tel, b.Clone)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Swaps the default instances made at field initialization for caller-owned ones, so the
    ''' lookups here see whatever the caller has loaded. Packets handled before this call use the
    ''' default instances.
    ''' </summary>
    Sub SetZipCodeManager(ByVal _zipCodeManager As ClassZipCodeManager, ByVal _taxiCompanyInfoManager As ClassTaxiCompanyInfoManager, ByVal _taxiCallUserManager As ClassTaxiCallUserinfoManager)
        zipCodeManager = _zipCodeManager
        taxiCompanyInfoManager = _taxiCompanyInfoManager
        taxiCallUserManager = _taxiCallUserManager
    End Sub
    ''' <summary>
    ''' Only stores the settings; all managers are created by the field initializers, so nothing
    ''' touches the database here.
    ''' </summary>
    Sub New(ByVal writeFile As Boolean, ByVal dbStr As String, ByVal gaoDeKey As String)
        writeLog = writeFile
        _databaseStr = dbStr
        _gaoDeKey = gaoDeKey
    End Sub
    ''' <summary>
    ''' Backing counter for GetSerialNo; it starts at 0, so the first serial handed out is 1.
    ''' </summary>
    Dim _serialNo As Integer = 0
    ''' <summary>
    ''' Serials count up and wrap. From 65530 the counter moves to 65531 and returns it; the next
    ''' call sees a value above 65530, resets to 0 and returns 0. Values therefore run from 0 to
    ''' 65531. Escape stamps each outgoing frame with the result, and sendCmdList uses it as the
    ''' per-terminal key.
    ''' </summary>
    Function GetSerialNo() As UInt16
        If _serialNo > 65530 Then
            _serialNo = 0
        Else
            Threading.Interlocked.Add(_serialNo, 1)
        End If
        GetSerialNo = _serialNo
    End Function
    '收到了组包后的数据, 准备解密
    Sub BatchRec(ByVal recBytes As Byte(), ByVal ar As UdpClientStateObject)
        Try
            ' Whole frames come back through the RecEntirePacket event. The handler casts the
            ' event sender to UdpClientStateObject, so packetManager must raise it with the ar
            ' passed here.
            packetManager.BatchEntirePacket(recBytes, ar)
        Catch ex As Exception
            ' A malformed buffer is logged with a hex dump of the whole input instead of raising
            ' to the caller.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRec:" & BitConverter.ToString(recBytes))
        End Try
    End Sub

    ''' <summary>
    ''' Holds per-company call state: call indexes, the call table, driver positions and distance
    ''' searches. Its NeedSendTimeOutEvent is handled at the end of this class.
    ''' </summary>
    Public WithEvents companyManager As New ClassAndroidUdpCompanyManager

    ''' <summary>
    ''' Persists the company call state through companyManager so it can be reloaded with
    ''' ReadCompanyHash.
    ''' </summary>
    Sub SaveCompanyHash()
        companyManager.SaveHash()
    End Sub
    ''' <summary>
    ''' Reloads what SaveCompanyHash stored into the same companyManager instance.
    ''' </summary>
    Sub ReadCompanyHash()
        companyManager.ReadHash()
    End Sub


    ''' <summary>
    ''' The only way bytes leave this class. Handlers receive the target address and the frame; most
    ''' raisers pass the frame itself as sender too.
    ''' </summary>
    Event NeedSendToTerminal(ByVal sender As Object, ByVal ip As String, ByVal port As Integer, ByVal sendBytes As Byte())
    '获取正在登录的终端列
#Region "在线终端列表"
    ''' <summary>
    ''' The first line is the count, then one terminal ID per line, each with a trailing comma.
    ''' </summary>
    Function GetLoginTerminalList() As String
        Dim sb As New Text.StringBuilder
        sb.AppendLine("共计:" & tm.GetTerminalCount)
        For Each terInfo As ClassTerminalLoginInfo In tm.GetTerminalList
            sb.AppendLine(String.Format("{0},", terInfo.terminalID))
        Next
        GetLoginTerminalList = sb.ToString
    End Function
#End Region
    ''' <summary>
    ''' Reads the fixed position block starting at i and advances i by 24 bytes. Because i is ByRef,
    ''' the caller's offset ends up just past the block, ready for the command-specific fields that
    ''' follow. The fields are a 7-byte date, 4-byte longitude and latitude, 2-byte speed and
    ''' altitude, a 1-byte GPS flag, a 2-byte angle, a 1-byte load flag and a 1-byte voltage.
    ''' </summary>
    Function BatchPosition(ByRef i As Integer, ByVal tidIMEI As String, ByVal entirePacket As Byte(), ByVal ip As String, ByVal port As Integer) As ClassSendMsg
        Dim sm As New ClassSendMsg
        Dim angle As Short
        With sm
            .MyTerminalID = tidIMEI
            .SystemTime = Now
            .MyRecDate = GetDateFromBCDStr(entirePacket, i)
            i += 7
            ' The 4-byte value is scaled by 1/100000, so a read value of 10812345 becomes
            ' 108.12345; GetQiangDanDriverAckBytes and GetCallResultACKBytes apply the reverse
            ' factor when writing coordinates.
            .MyRecLongtitude = GetBCDStr(entirePacket, 4, i) / 100000
            i += 4
            .MyRecLatitude = GetBCDStr(entirePacket, 4, i) / 100000
            i += 4
            ' Speed is scaled by 1/10, so 523 becomes 52.3.
            .MyRecSpeed = GetBCDStr(entirePacket, 2, i) / 10
            i += 2
            .altitude = GetShortFromByteArray(entirePacket, i)
            i += 2
            .IsValideGpsInfo = entirePacket(i)
            i += 1
            ' A negative angle is stored as 0, so only 0 and up reach MyRecAngel.
            angle = GetShortFromByteArray(entirePacket, i)
            If angle < 0 Then
                .MyRecAngel = 0
            Else
                .MyRecAngel = angle
            End If
            i += 2
            .IsLoadOn = entirePacket(i)
            .MyRemoteHostIP = ip
            .MyRemotePort = port
            i += 1
            ' The voltage byte is divided by 100, so 215 becomes 2.15.
            .voltage = entirePacket(i) / 100
            i += 1
            .MySendInfoSeq = 0
            .MyProtocolNo = AckInfo.RecIntervalPosition
        End With
        ' Passes the sender's address, GPS flag and coordinates on every position-carrying packet,
        ' using the values already parsed into sm.
        tm.UpDateVehicle(tidIMEI, ip, port, Nothing, sm.IsValideGpsInfo, EnumTerminalLoginMode.udp, sm.MyRecLongtitude, sm.MyRecLatitude, 0)
        BatchPosition = sm
    End Function
    ''' <summary>
    ''' Every frame has the same header, read here in order: start marker, 2-byte serial, command,
    ''' user type, device type, a length byte with ASCII terminal ID, and a 2-byte body length. The
    ''' Select then parses the body from the running offset. Each branch must advance offset exactly
    ''' as the sender laid out the fields, because later reads depend on it. Exceptions in branches
    ''' without their own Try land in the outer catch and get no reply.
    ''' </summary>
    Private Sub packetManager_RecEntirePacket(sender As Object, entirePacket As Byte()) Handles packetManager.RecEntirePacket
        Try

            Dim ua As UdpClientStateObject = sender
            Dim remoteIp As String = ua.RemoteIp
            Dim remotePort As Integer = ua.RemotePort
            ' Offset 2 skips the start marker, which packetManager leaves at the front of
            ' entirePacket.
            Dim offset As Integer = 2
            Dim sn As UInt16 = GetShortFromByteArray(entirePacket, offset)
            offset += 2
            Dim cmd As EnumAppUdpCmd = entirePacket(offset)
            offset += 1
            Dim cuserType As EnumClientUserType = entirePacket(offset)
            offset += 1
            Dim deviceType As EnumAccessDeviceType = entirePacket(offset)
            offset += 1
            Dim tidLen As Byte = entirePacket(offset)
            offset += 1
            Dim tid As String = System.Text.ASCIIEncoding.ASCII.GetString(entirePacket, offset, tidLen)
            offset += tidLen
            Dim vehicleSn As Integer = -1
            ' Looks up the sender's vehicle once per packet. vehicleSn stays -1 when none is
            ' found, and vi is reused later by the grab, finish and rating branches.
            Dim vi As ClassVehicleInfo = vehicleInfoManager.GetVehicleInfoByTid(tid, _databaseStr, False, False, -1)
            If Not vi Is Nothing Then vehicleSn = vi.Vsn
            ' The body length is read and skipped; the branches parse their fields from offset
            ' directly.
            Dim entirePacketLen As UInt16 = GetShortFromByteArray(entirePacket, offset)
            offset += 2

            Dim al() As Byte = ModulePacket.ConvertShortToArray(sn)
            ' Bundles the header and the raw frame so event handlers get the same context for
            ' every command.
            Dim aub As New ClassAppCommBasic With {.cmd = cmd, .cuserType = cuserType, _
                               .deviceType = deviceType, .ip = remoteIp, .port = remotePort,
                               .recBytes = entirePacket, .serialNo = sn, .tidImei = tid}

            Select Case cmd
                Case EnumAppUdpCmd.上传定位信息
                    '做位置查询
                    Dim pos As ClassSendMsg = BatchPosition(offset, tid, entirePacket, remoteIp, remotePort)
                    RaiseEvent RecPosition(sender, pos, aub, "", EnumDataTransType.无, vehicleSn)
                    ' Phone device types need nothing more. Dispatch device types have their
                    ' position handed to the company object of the driver's registration. Other
                    ' device types are only logged.
                    Select Case deviceType
                        Case EnumAccessDeviceType.兆能汽车_实电话, EnumAccessDeviceType.兆能汽车_虚电话
                        Case EnumAccessDeviceType.兆能汽车_实调度, EnumAccessDeviceType.兆能汽车_虚调度
                            Dim auu As ClassTaxiCallUserinfo = taxiCallUserManager.GetDriverInfoByPhone(tid)
                            If Not auu Is Nothing Then
                                Dim auc As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(auu.companyID)
                                If Not auc Is Nothing Then auc.DriversPositionUpdate(pos)
                            Else
                                My.Application.Log.WriteEntry(String.Format("{0},tid:{1}上传数据，但无对应注册信息", deviceType, tid))
                            End If
                        Case Else
                            My.Application.Log.WriteEntry(String.Format("{0},tid:{1}上传数据，没有处理", deviceType, tid))
                    End Select

                    ' The reply echoes the request serial sn so the terminal can match it.
                    SendCommandAckToTer(EnumAppUdpCmd.上传定位信息应答, remoteIp, remotePort, tid, deviceType, cuserType, EnumTaxiCallAckResult.已应答_成功确认, sn)
                ' The position is acknowledged before the target group is read. The target is a
                ' length byte followed by that many bytes, starting right after the position
                ' block.
                Case EnumAppUdpCmd.上传定位信息到分组
                    Dim pos As ClassSendMsg = BatchPosition(offset, tid, entirePacket, remoteIp, remotePort)

                    SendCommandAckToTer(EnumAppUdpCmd.上传定位信息到分组应答, remoteIp, remotePort, tid, deviceType, cuserType, EnumTaxiCallAckResult.已应答_成功确认, sn)
                    Dim sendBytesCount As Byte = entirePacket(offset)
                    offset += 1
                    Dim sendTid As String = GetStringFromByteArray(entirePacket, sendBytesCount, offset)
                    '转发定位数据
                    RaiseEvent RecPosition(sender, pos, aub, sendTid, EnumDataTransType.转发给分组, vehicleSn)

                ' Same layout as the group case, but the event is raised first and the
                ' acknowledgement follows it.
                Case EnumAppUdpCmd.上传定位信息到用户
                    Dim pos As ClassSendMsg = BatchPosition(offset, tid, entirePacket, remoteIp, remotePort)

                    Dim sendBytesCount As Byte = entirePacket(offset)
                    offset += 1
                    Dim sendTid As String = GetStringFromByteArray(entirePacket, sendBytesCount, offset)
                    '转发定位数据
                    RaiseEvent RecPosition(sender, pos, aub, sendTid, EnumDataTransType.转发给用户, vehicleSn)
                    SendCommandAckToTer(EnumAppUdpCmd.上传定位信息到用户应答, remoteIp, remotePort, tid, deviceType, cuserType, EnumTaxiCallAckResult.已应答_成功确认, sn)
                ' The body is the position block, a media type byte and a length-prefixed path.
                ' This variant only raises RecMultimedia; it sends no reply.
                Case EnumAppUdpCmd.上传多媒体信息
                    Dim pos As ClassSendMsg = BatchPosition(offset, tid, entirePacket, remoteIp, remotePort)
                    Dim mt As EnumMultiMediaType = entirePacket(offset)
                    offset += 1
                    Dim pathlen As Byte = entirePacket(offset)
                    offset += 1
                    Dim path As String = GetStringFromByteArray(entirePacket, pathlen, offset)
                    '上传多媒体信息 事件传递
                    RaiseEvent RecMultimedia(Me, pos, path, mt, aub)

                Case EnumAppUdpCmd.上传多媒体信息到分组
                    Dim pos As ClassSendMsg = BatchPosition(offset, tid, entirePacket, remoteIp, remotePort)
                    Dim mt As EnumMultiMediaType = entirePacket(offset)
                    offset += 1
                    Dim pathlen As Byte = entirePacket(offset)
                    offset += 1
                    Dim path As String = GetStringFromByteArray(entirePacket, pathlen, offset)

                    ' Skips over the path so the group ID that follows it can be read.
                    offset += pathlen
                    Dim groupTidLen As Byte = entirePacket(offset)
                    offset += 1
                    Dim grouptid As String = GetStringFromByteArray(entirePacket, groupTidLen, offset)
                    '上传多媒体信息到分组信息 事件传递
                    RaiseEvent RecMultimediaGroup(Me, pos, path, mt, grouptid, aub, tid)
                    SendCommandMultiMediaAckToTer(EnumAppUdpCmd.上传多媒体信息到分组应答, remoteIp, remotePort, tid, deviceType, cuserType, EnumTaxiCallAckResult.已应答_成功确认, sn, path)
                ' Same layout as the group upload. It raises RecMultimediaUser and sends no reply.
                Case EnumAppUdpCmd.上传多媒体信息到用户
                    Dim pos As ClassSendMsg = BatchPosition(offset, tid, entirePacket, remoteIp, remotePort)
                    Dim mt As EnumMultiMediaType = entirePacket(offset)
                    offset += 1
                    Dim pathlen As Byte = entirePacket(offset)
                    offset += 1
                    Dim path As String = GetStringFromByteArray(entirePacket, pathlen, offset)

                    offset += pathlen
                    Dim groupTidLen As Byte = entirePacket(offset)
                    offset += 1
                    Dim grouptid As String = GetStringFromByteArray(entirePacket, groupTidLen, offset)
                    '上传多媒体信息到用户信息 事件传递
                    RaiseEvent RecMultimediaUser(Me, pos, path, mt, grouptid, aub, tid)
                ' The reply comes first, then the sender's address goes to tm.UpDateVehicle with
                ' an invalid GPS flag and zero coordinates, because a login carries no position.
                Case EnumAppUdpCmd.终端登录
                    SendCommandAckToTer(EnumAppUdpCmd.终端登录应答, remoteIp, remotePort, tid, deviceType, cuserType, EnumTaxiCallAckResult.已应答_成功确认, sn)
                    tm.UpDateVehicle(tid, ua.RemoteIp, ua.RemotePort, Nothing, EnumIsValideGps.无效, EnumTerminalLoginMode.udp, 0, 0, 0)
                    '其他有应答的命令
                Case EnumAppUdpCmd.通知司机有乘客叫车 _
                , EnumAppUdpCmd.司机回报_忽略叫车消息 _
                , EnumAppUdpCmd.司机回报_拒绝叫车 _
                , EnumAppUdpCmd.通知乘客司机身份及车辆信息应答

                    ' These are terminals' replies to frames sent earlier. The body starts with
                    ' the serial being answered, which is passed on so a handler can match it, for
                    ' example through RemoveCmdBySerialNo.
                    Dim ackSerialNo As UInt16 = GetShortFromByteArray(entirePacket, offset)
                    RaiseEvent RecClientAck(Me, cmd, ackSerialNo, aub)
                ' Passenger call. The body is parsed into cm, then checked against the blacklist
                ' and the company table. The call is registered under a new call index, sent to
                ' nearby approved drivers, and acknowledged to the passenger. Every path ends in a
                ' reply of 乘客叫车应答, including the catch block.
                Case EnumAppUdpCmd.乘客叫车

                    Try
                        Dim cm As New ClassTaxiCallMsg
                        Dim pos As ClassSendMsg = BatchPosition(offset, tid, entirePacket, remoteIp, remotePort)
                        '剩下是callInfo的信息
                        Dim callInfo(entirePacket.Length - offset - 3 - 3 - 1) As Byte
                        Array.Copy(entirePacket, offset, callInfo, 0, callInfo.Length)
                        '起始地坐标
                        With cm
                            ' Departure and destination each have scaled 4-byte coordinates
                            ' followed by a length-prefixed address.
                            .depLng = GetBCDStr(entirePacket, 4, offset) / 100000
                            offset += 4
                            .depLat = GetBCDStr(entirePacket, 4, offset) / 100000
                            offset += 4
                            Dim l As Byte = entirePacket(offset)
                            offset += 1
                            .depAddr = GetStringFromByteArray(entirePacket, l, offset)
                            offset += l
                            '目的地坐标
                            .destLng = GetBCDStr(entirePacket, 4, offset) / 100000
                            offset += 4

                            .destLat = GetBCDStr(entirePacket, 4, offset) / 100000
                            offset += 4
                            l = entirePacket(offset)
                            offset += 1
                            .destAddr = GetStringFromByteArray(entirePacket, l, offset)
                            offset += l
                            .personCount = entirePacket(offset)
                            offset += 1
                            .callType = entirePacket(offset)
                            offset += 1
                            .yuYueDate = GetDateFromBCDStr(entirePacket, offset)
                            offset += 7
                            .xiaoFei = entirePacket(offset)
                            offset += 1
                            ' A 3-byte value divided by 100, so 1234 gives 12.34.
                            .navDistance = GetBCDStr(entirePacket, 3, offset) / 100
                            .callPhone = tid
                            offset += 3

                            l = entirePacket(offset)
                            offset += 1
                            .callLng = pos.MyRecLongtitude
                            .callLat = pos.MyRecLatitude
                            .callSrc = deviceType
                            ' Drops the trailing company-ID length byte and the company ID.
                            ' Continuing the example, with a 6-byte company ID the 94 bytes shrink
                            ' to 87, so drivers get the call details without the company ID.
                            Dim asi(callInfo.Length - l - 1 - 1) As Byte
                            Array.Copy(callInfo, 0, asi, 0, asi.Length)
                            callInfo = asi
                            .companyID = GetStringFromByteArray(entirePacket, l, offset)

                            '首先判断该叫车消息是否在黑名单列表
                            Dim tcpb As ClassTaxiCallPhoneBlack = CType(blackPhoneHash.Item(.callPhone), ClassTaxiCallPhoneBlack)
                            If tcpb Is Nothing Then
                                My.Application.Log.WriteEntry(String.Format("判断{0}不是禁用叫车电话", .callPhone))
                                ' The company ID from the packet must exist in the company table;
                                ' otherwise the call is refused as having no local service.
                                Dim tci As ClassTaxiCompanyInfo = taxiCompanyInfoManager.GetClassByCompanyID(_databaseStr, .companyID)
                                If tci Is Nothing Then
                                    My.Application.Log.WriteEntry(String.Format("{0}在系统中没有找到对应的邮编3,depLng:{1}, depLat:{2}, phoneNum:{3}", .depAddr, .depLng, .depLat, .callPhone))
                                    ' Records the refusal with -2 before replying. RecTaxiCallMsg
                                    ' also gets -2 as the call index, while the passenger's reply
                                    ' carries call index 0.
                                    Dim updateResult As Integer = taxiCallMsgManager.Update(_databaseStr, -2, .sn, .depAddr)
                                    SendCommandCallMsgAckToTer(EnumAppUdpCmd.乘客叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, EnumTaxiCallAckResult.当地无服务, sn, "当地没有开通此服务", 0)
                                    RaiseEvent RecTaxiCallMsg(Me, pos, cm, callInfo, EnumTaxiCallAckResult.当地无服务, -2, deviceType)
                                    Exit Try
                                End If
                                ' The company object is fetched by the ID from the packet before
                                ' companyID is overwritten with the table's value.
                                ' GetNextCallIndex supplies the ID that every later grab, pickup,
                                ' finish, rating and cancel uses.
                                Dim auc As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(cm.companyID)
                                Dim callIndex As UShort = auc.GetNextCallIndex
                                .companyID = tci.companyID
                                .callID = callIndex
                                My.Application.Log.WriteEntry(String.Format("找到对应的企业信息，depAddr:{0}, depLng:{1}, depLat:{2}, phoneNum:{3},callIndex:{4}", .depAddr, .depLng, .depLat, .callPhone, callIndex))

                                ' The call must be stored before drivers are notified, because a
                                ' grab can only find it through GetCallHash.
                                auc.AddCallHash(callIndex, cm, tid)
                                RaiseEvent RecTaxiCallMsg(Me, pos, cm, callInfo, EnumTaxiCallAckResult.已应答_成功确认, callIndex, deviceType)

                                ' The search radius widens from 0.5 to 0.7, 1 and 1.5 while fewer
                                ' than 10 positions are found, and the last result is sorted
                                ' nearest first. For example, 4 hits at 0.5, 7 at 0.7 and 12 at 1
                                ' stops at radius 1 with 12 drivers.
                                Dim auus As List(Of ClassSendMsg) = auc.GetSmListByDistance(pos.MyRecLongtitude, pos.MyRecLatitude, 0.5)
                                If auus.Count < 10 Then
                                    auus = auc.GetSmListByDistance(pos.MyRecLongtitude, pos.MyRecLatitude, 0.7)
                                    If auus.Count < 10 Then
                                        auus = auc.GetSmListByDistance(pos.MyRecLongtitude, pos.MyRecLatitude, 1)
                                        If auus.Count < 10 Then
                                            auus = auc.GetSmListByDistance(pos.MyRecLongtitude, pos.MyRecLatitude, 1.5)
                                        End If
                                    End If
                                    My.Application.Log.WriteEntry("定位终端数量：" & auus.Count)
                                    auus.Sort(Function(sm1 As ClassSendMsg, sm2 As ClassSendMsg) sm1.Distance.CompareTo(sm2.Distance))
                                Else
                                    auus.Sort(Function(sm1 As ClassSendMsg, sm2 As ClassSendMsg) sm1.Distance.CompareTo(sm2.Distance))
                                    My.Application.Log.WriteEntry("定位终端数量11：" & auus.Count)
                                End If
                                Dim auui As New List(Of String)
                                '选择周围的司机发送短信
                                For Each sm As ClassSendMsg In auus
                                    Dim au As ClassTaxiCallUserinfo = taxiCallUserManager.GetDriverInfoByPhone(sm.MyTerminalID)
                                    If Not au Is Nothing AndAlso au.reviewStatus = EnumReviewStatus.审核通过 Then
                                        auui.Add(sm.MyTerminalID)
                                        My.Application.Log.WriteEntry(String.Format("{0}审核通过,tidlist:{1}", sm.MyTerminalID, auui.Count))
                                    Else
                                        My.Application.Log.WriteEntry(String.Format("{0}审核未通过,tidlist:{1}", sm.MyTerminalID, auui.Count))
                                    End If
                                Next
                                '发送通知到司机端,给司机端发送
                                SendCallMsgToDriver(auui, cm, callInfo, callIndex)
                                ' Saves exactly the list that was notified. The grab handler tells
                                ' these drivers the order is taken, and a passenger cancel before
                                ' any grab tells these drivers the order is cancelled.
                                Dim callHash As ClassAndroidUdpClientCallMsg = auc.GetCallHash(callIndex)
                                callHash.SaveDriverListSendedTo(callIndex, auui)
                                '发送命令应答到用户端
                                SendCommandCallMsgAckToTer(EnumAppUdpCmd.乘客叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, EnumTaxiCallAckResult.已应答_成功确认, sn, "", callIndex)

                            Else
                                '电话是黑名单，发送叫车失败到客户端
                                My.Application.Log.WriteEntry(String.Format("判断{0}是禁用叫车电话", .callPhone))
                                SendCommandCallMsgAckToTer(EnumAppUdpCmd.乘客叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, EnumTaxiCallAckResult.失败_已禁用, sn, "叫车电话已禁止", 0)
                                RaiseEvent RecTaxiCallMsg(Me, pos, cm, callInfo, EnumTaxiCallAckResult.失败_已禁用, -2, deviceType)
                                Exit Try
                            End If
                        End With


                    Catch ex As Exception

                        ' Any failure while parsing or dispatching still answers the passenger
                        ' with 未知_失败 and call index 0.
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "packetManager_ recEntirePacket" & ex.StackTrace)
                        SendCommandCallMsgAckToTer(EnumAppUdpCmd.乘客叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, EnumTaxiCallAckResult.未知_失败, sn, "", 0)
                    End Try
                ' Driver grab. The body is the position block followed by the 2-byte call index.
                ' The driver's registration, the company and the call are resolved in turn; each
                ' missing piece gets its own failure reply and a RecDriverAckOrder event with a
                ' Nothing call.
                Case EnumAppUdpCmd.司机抢单
                    Try
                        Dim pos As ClassSendMsg = BatchPosition(offset, tid, entirePacket, remoteIp, remotePort)
                        Dim callIndex As UShort = GetShortFromByteArray(entirePacket, offset)
                        Dim auu As ClassTaxiCallUserinfo = taxiCallUserManager.GetDriverInfoByPhone(pos.MyTerminalID)
                        If auu Is Nothing Then
                            My.Application.Log.WriteEntry(String.Format("收到司机抢单，但没有找到司机的注册信息，tid:{0},callIndex:{1},deviceType:{2}, cuserType:{3}", pos.MyTerminalID, callIndex, deviceType, cuserType))
                            Dim ackContent As Byte() = GetQiangDanDriverAckBytes(EnumTaxiCallAckResult.失败_未找到司机信息, callIndex, sn, "", 0, 0, "")
                            SendCommandAckToTer(EnumAppUdpCmd.司机抢单应答, remoteIp, remotePort, tid, deviceType, cuserType, ackContent, sn)
                            RaiseEvent RecDriverAckOrder(Me, pos, callIndex, EnumTaxiCallAckResult.失败_未找到司机信息, "", Nothing, deviceType, "")
                            Exit Try
                        End If

                        Dim auc As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(auu.companyID)
                        If auc Is Nothing Then
                            My.Application.Log.WriteEntry(String.Format("收到司机抢单，但没有找到对应的企业信息，tid:{0},callIndex:{1},deviceType:{2}, cuserType:{3},ClassTaxiCallUserinfo:{4}",
                                                                        pos.MyTerminalID, callIndex, deviceType, cuserType, auu.ToString))
                            Dim ackContent As Byte() = GetQiangDanDriverAckBytes(EnumTaxiCallAckResult.失败_未找到企业信息, callIndex, sn, "", 0, 0, "")
                            SendCommandAckToTer(EnumAppUdpCmd.司机抢单应答, remoteIp, remotePort, tid, deviceType, cuserType, ackContent, sn)
                            RaiseEvent RecDriverAckOrder(Me, pos, callIndex, EnumTaxiCallAckResult.失败_未找到企业信息, "", Nothing, deviceType, "")
                            Exit Try
                        End If
                        ' GetCallHash returns Nothing for an index the company no longer holds,
                        ' which is answered as 失败_订单已失效.
                        Dim callHash As ClassAndroidUdpClientCallMsg = auc.GetCallHash(callIndex)
                        If callHash Is Nothing Then
                            Dim ackcontent As Byte() = GetQiangDanDriverAckBytes(EnumTaxiCallAckResult.失败_订单已失效, callIndex, sn, "", 0, 0, "")
                            SendCommandAckToTer(EnumAppUdpCmd.司机抢单应答, remoteIp, remotePort, tid, deviceType, cuserType, ackcontent, sn)
                            RaiseEvent RecDriverAckOrder(Me, pos, callIndex, EnumTaxiCallAckResult.失败_订单已失效, "", Nothing, deviceType, "")
                            Exit Try
                        End If
                        ' Only a call still at 未知_失败 can be grabbed. The first grab marks it
                        ' 已应答_成功确认 before any reply is sent, so a second driver handled after this
                        ' point falls into the Else branch.
                        Dim callAlreadyAcked As EnumTaxiCallAckResult = callHash.isAcked
                        If callAlreadyAcked = EnumTaxiCallAckResult.未知_失败 Then
                            callHash.SetAcked(EnumTaxiCallAckResult.已应答_成功确认)

                            Dim ackContent As Byte() = GetQiangDanDriverAckBytes(EnumTaxiCallAckResult.已应答_成功确认, callIndex, sn, callHash.passengerTid, callHash.depLng, callHash.depLat, callHash.callPhone)
                            SendCommandAckToTer(EnumAppUdpCmd.司机抢单应答, remoteIp, remotePort, tid, deviceType, cuserType, ackContent, sn)
                            Dim driverVno As String = tid
                            ' The plate number comes from the vehicle found by the packet's
                            ' terminal ID; without one the terminal ID stands in as driverVno.
                            If Not vi Is Nothing Then
                                driverVno = vi.VehicleNO
                            End If


                            ' Tells the passenger who took the order. Both the driver-ID and
                            ' driver-phone fields are filled with the grabbing driver's terminal
                            ' ID.
                            Dim callResult As Byte() = GetCallResultACKBytes(callIndex, driverVno, pos.MyTerminalID, pos.MyTerminalID, pos)
                            callHash.ackVno = driverVno
                            callHash.ackTid = tid
                            SendCommandToTer(EnumAppUdpCmd.通知乘客抢单结果, callResult, callHash.passengerTid, deviceType, cuserType)
                            ' Every other driver that received the call is told 失败_订单已被抢, which
                            ' uses the list saved when the call went out.
                            Dim auui As List(Of String) = callHash.GetTidListSendCalInfoToDriver(callIndex)
                            Dim qiangDanAckToOther As Byte() = GetQiangDanAckToOther(callIndex, EnumTaxiCallAckResult.失败_订单已被抢)
                            For Each otherTid As String In auui
                                SendCommandToTer(EnumAppUdpCmd.通知司机抢单结果, qiangDanAckToOther, otherTid, deviceType, cuserType)
                            Next
                            ' After the notices the call moves to 失败_正在接乘客途中. A later grab is
                            ' answered with that state, and the passenger-cancel Select treats it
                            ' as an other state.
                            callHash.isAcked = EnumTaxiCallAckResult.失败_正在接乘客途中
                            Dim sms As String = ""
                            Dim getSmsAddr As ClassGetGaoDeAddrSync = New ClassGetGaoDeAddrSync
                            ' Reverse-geocodes the driver's position. On an "ok" answer the text
                            ' is the formatted address plus the first road name, if any. On any
                            ' other answer sms stays empty.
                            Dim gaoResultSms As GaoDeAddrResult = getSmsAddr.GetAddr(_gaoDeKey, pos.MyRecLongtitude, pos.MyRecLatitude, 0)
                            If writeLog Then My.Application.Log.WriteEntry(String.Format("去查地址准备发送短信到{0},lng:{1},lat:{2}", callHash.callPhone, pos.MyRecLongtitude, pos.MyRecLatitude))


                            If gaoResultSms.info.ToLower = "ok" Then
                                Dim r As regeocode = gaoResultSms.regeocode

                                sms = r.formatted_address
                                If r.roads.Length > 0 Then
                                    sms += " " + r.roads(0).ToString
                                End If

                                If writeLog Then My.Application.Log.WriteEntry(String.Format("地址{1}查询到，准备发送短信到{0},lng:{2},lat:{3}", callHash.callPhone, sms, pos.MyRecLongtitude, pos.MyRecLatitude))
                            End If
                            ' ASCII commas and semicolons are turned into their full-width forms
                            ' before the address is compacted and handed to RecDriverAckOrder.
                            sms = sms.Replace(",", "，").Replace(";", "；")

                            '尝试压缩短信地址
                            sms = zipCodeManager.CompactAddrXian(sms)
                            RaiseEvent RecDriverAckOrder(Me, pos, callIndex, EnumTaxiCallAckResult.已应答_成功确认, driverVno, callHash, deviceType, sms)

                        Else  '无论是已抢占还是已取消，都认为是失败的抢
                            ' The losing driver gets the call's current state as the result, with
                            ' empty passenger fields, which makes a 15-byte body.
                            Dim ackContent As Byte() = GetQiangDanDriverAckBytes(callHash.isAcked, callIndex, sn, "", 0, 0, "")
                            SendCommandAckToTer(EnumAppUdpCmd.司机抢单应答, remoteIp, remotePort, tid, deviceType, cuserType, ackContent, sn)
                        End If
                        ' Runs after a won grab and a lost grab alike, but not on the early exits,
                        ' which leave the Try.
                        callHash.RemoveSendCallInfoToDriver(tid, callIndex)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "司机抢单:" & ex.StackTrace)
                    End Try
                ' Pickup confirmation. The start time is set on the company's call. The reply is
                ' sent even when the driver is unknown, because it sits outside the inner Try.
                Case EnumAppUdpCmd.司机确认接到乘客
                    Dim pos As ClassSendMsg = BatchPosition(offset, tid, entirePacket, remoteIp, remotePort)
                    Dim callIndex As UShort = GetShortFromByteArray(entirePacket, offset)
                    Try
                        Dim auu As ClassTaxiCallUserinfo = taxiCallUserManager.GetDriverInfoByPhone(tid)
                        If Not auu Is Nothing Then
                            Dim auc As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(auu.companyID)
                            auc.SetStartDate(Now, callIndex)
                        Else
                            My.Application.Log.WriteEntry(String.Format("{0}未找到对应的注册信息,cmd:{1}", tid, cmd))
                        End If

                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "司机确认接到乘客:" & ex.StackTrace)
                    End Try

                    ' The reply body is the echoed serial followed by the call index.
                    SendCommandAckToTer(EnumAppUdpCmd.司机确认接到乘客应答, remoteIp, remotePort, tid, deviceType, cuserType, GetPassengerOnCarAckBytes(callIndex, sn), sn)

                ' Order end. The call's end time is set, and the track between its start and end
                ' times is measured. A fee is computed from the vehicle's fee settings, then both
                ' the driver and the passenger are told the distance and fee. A running record is
                ' inserted and the history track write is queued.
                Case EnumAppUdpCmd.司机确认订单结束
                    Try
                        Dim pos As ClassSendMsg = BatchPosition(offset, tid, entirePacket, remoteIp, remotePort)
                        Dim callIndex As UShort = GetShortFromByteArray(entirePacket, offset)

                        offset += 2
                        Dim payMode As EnumTaxiPayMode = entirePacket(offset)
                        Dim auu As ClassTaxiCallUserinfo = taxiCallUserManager.GetDriverInfoByPhone(tid)
                        If auu Is Nothing Then
                            My.Application.Log.WriteEntry(String.Format("{0}未找到对应的注册信息,cmd:{1}", tid, cmd))
                            ' Exit Select leaves the whole command Select, so when a lookup fails
                            ' the driver gets no reply and only the resend step and the log line
                            ' run.
                            Exit Select
                        End If

                        Dim auc As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(auu.companyID)
                        If auc Is Nothing Then
                            My.Application.Log.WriteEntry(String.Format("{0}未找到对应的企业信息,cmd:{1},companyID:{2}", tid, cmd, auu.companyID))
                            Exit Select
                        End If
                        Dim callHash As ClassAndroidUdpClientCallMsg = auc.GetCallHash(callIndex)
                        If callHash Is Nothing Then
                            My.Application.Log.WriteEntry(String.Format("{0}未找到对应的叫车信息,cmd:{1},companyID:{2}", tid, cmd, auu.companyID))
                            Exit Select
                        End If
                        ' Set before any fee work, so the call counts as finished even if a later
                        ' step fails.
                        callHash.isAcked = EnumTaxiCallAckResult.失败_订单已结束

                        auc.SetEndDate(Now, callIndex)
                        vi = vehicleInfoManager.GetVehicleInfoByVno(callHash.ackVno, _databaseStr, True, False, -1)
                        If vi Is Nothing Then
                            My.Application.Log.WriteEntry(String.Format("{0}未找到对应的auccm ackvno信息,cmd:{1},companyID:{2},ackVno:{3}", tid, cmd, auu.companyID, callHash.ackVno))
                            Exit Select
                        End If
                        ' The track points come from the vehicle that grabbed the call (ackVno)
                        ' and not from the sending terminal, for the call's start-to-end window.
                        Dim smList As List(Of ClassSendMsg) = planetManager.GetPlanetDataByVehicleSn(vi.Vsn, _databaseStr, callHash.startTime, callHash.endTime, "", False, True, False)
                        If smList Is Nothing Then
                            My.Application.Log.WriteEntry(String.Format("{0}未找到对应的ackvno定位信息,cmd:{1},companyID:{2},ackVno:{3}", tid, cmd, auu.companyID, vi.VehicleNO))
                            Exit Select
                        End If
                        ' Distance is taken from the track points. It is both billed and stored,
                        ' and GetDDOverAckBytes sends it with two decimals.
                        Dim distance As Decimal = GetDistanceFromSmList(smList)
                        Dim fee As Decimal = 0
                        Dim tfsr As ClassTaxiFeeSetReport = taxiFeeSetManager.GetClassByTid(_databaseStr, vi.TId)
                        If Not tfsr Is Nothing Then
                            Dim tfs As ClassTaxiFeeSet = tfsr.ToTaxiFeeSet
                            If Not tfs Is Nothing Then
                                ' Left and Right take two characters each, so "2300" and "23:00"
                                ' both give 23 and 00. A value such as "900" gives hour 90, which
                                ' New DateTime rejects; the catch block logs that, and no reply
                                ' goes out.
                                Dim nightStartHour As Integer = Left(tfs.nightStartTime, 2)
                                Dim nightStartMinute As Integer = Right(tfs.nightStartTime, 2)
                                Dim nightStartTime As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, nightStartHour, nightStartMinute, 0)
                                Dim nightEndHour As Integer = Left(tfs.nightEndTime, 2)
                                Dim nightEndMinute As Integer = Right(tfs.nightEndTime, 2)
                                Dim nightEndTime As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, nightEndHour, nightEndMinute, 0)
                                nightEndTime = DateAdd(DateInterval.Day, 1, nightEndTime)
                                ' The window runs from today's start time to tomorrow's end time.
                                ' If the time now is before today's end time, the window moves
                                ' back a day. For a 23:00–05:00 window, 02:00 uses last night's
                                ' window and counts as night, while 14:00 lies outside tonight's
                                ' window and counts as day.
                                If Now < DateAdd(DateInterval.Day, -1, nightEndTime) Then
                                    nightStartTime = DateAdd(DateInterval.Day, -1, nightStartTime)
                                    nightEndTime = DateAdd(DateInterval.Day, -1, nightEndTime)
                                End If
                                ' Only the distance beyond startDistance is charged per unit: 8
                                ' with startDistance 3 bills 5, and anything up to 3 bills 0.
                                Dim nightCount As Decimal = IIf(distance > tfs.startDistance, distance - tfs.startDistance, 0)
                                ' Both ends are exclusive, so a finish at exactly the night start
                                ' time is billed at day rates.
                                If Now > nightStartTime And Now < nightEndTime Then
                                    fee = tfs.nightPrice * nightCount + tfs.nightStartPrice + callHash.xiaoFei
                                    With tfs
                                        My.Application.Log.WriteEntry(String.Format("distance:{0}, nightPrice:{1}, startDistance:{2}, nightStartPrice:{3}, xiaoFei:{4},nightStartTime:{5}, nightEndTime:{6},fee:{7}", _
                                                                                    distance, .nightPrice, .startDistance, .nightStartPrice, callHash.xiaoFei, .nightStartTime, .nightEndTime, fee))
                                    End With

                                Else
                                    ' With dayStartPrice 10, dayPrice 2, 5 billed units and
                                    ' xiaoFei 5, the fee is 10 + 10 + 5 = 25.
                                    fee = tfs.dayStartPrice + tfs.dayPrice * nightCount + callHash.xiaoFei
                                    With tfs
                                        My.Application.Log.WriteEntry(String.Format("distance:{0}, dayPrice:{1}, startDistance:{2}, dayStartPrice:{3}, xiaoFei:{4},fee:{5}", _
                                                                                    distance, .dayPrice, .startDistance, .dayStartPrice, callHash.xiaoFei, fee))
                                    End With

                                End If
                            Else
                                My.Application.Log.WriteEntry(String.Format("{0}未找到对应的信息,tfs is nothing,cmd:{1},companyID:{2},ackVno:{3}", tid, cmd, auu.companyID, vi.TId))
                            End If
                        Else
                            My.Application.Log.WriteEntry(String.Format("{0}未找到对应的taxiFeeSetReport信息,cmd:{1},companyID:{2},ackVno:{3}", tid, cmd, auu.companyID, vi.TId))
                        End If
                        ' A negative result is sent and stored as 0. With no fee settings the fee
                        ' also stays 0.
                        If fee <= 0 Then fee = 0
                        ' This overload writes the echoed serial first, then the call index,
                        ' distance and fee.
                        SendCommandAckToTer(EnumAppUdpCmd.司机确认订单结束应答, remoteIp, remotePort, tid, deviceType, cuserType, GetDDOverAckBytes(callIndex, sn, distance, fee), sn)
                        Dim tri As New ClassTaxiRunningInfo
                        With tri
                            .beginDate = callHash.startTime '行车开始时间
                            .endAddr = callHash.destAddr
                            .endDate = callHash.endTime
                            .endLat = callHash.destLat
                            .endLng = callHash.destLng
                            .startAddr = callHash.depAddr
                            .startLat = callHash.depLat
                            .startLng = callHash.depLng
                            .vehicleNo = callHash.ackVno
                            .countDistance = distance
                            .createDate = Now
                            .currentCarNumber = 0
                            .extendFei = 0
                            .loadOffDistance = 0
                            .terminalID = tid
                            .tradeFei = fee
                            .tradeType = payMode
                            .weiTimeSecond = 0
                            .yingYunZheng = auu.companyID
                            .dianZhaoID = callIndex
                            .yingYunID = vi.Vsn
                            .zhiGeZheng = callHash.callPhone

                        End With
                        ' Stores the finished trip built from the call's stored addresses,
                        ' coordinates and times, with the computed distance and fee and the pay
                        ' mode from the packet.
                        taxiRunningInfoManager.Insert(_databaseStr, tri)
                        ' The three-argument overload leaves out the serial, so the passenger gets
                        ' an 8-byte body of call index, distance and fee.
                        SendCommandToTer(EnumAppUdpCmd.通知乘客订单结束并提示付款, GetDDOverAckBytes(callIndex, distance, fee), callHash.passengerTid, deviceType, cuserType)
                        If Not callHash Is Nothing Then
                            Dim arguements As Object = New Object() {callHash.companyID, callIndex, callHash, fee, smList, distance}
                            ' The track is filtered and written on a thread-pool thread so the
                            ' packet handler does not wait for it. The array order must match what
                            ' BatchWriteHistoryDataThread reads back.
                            System.Threading.ThreadPool.QueueUserWorkItem(New System.Threading.WaitCallback(AddressOf BatchWriteHistoryDataThread), arguements)
                        End If
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "司机确认订单结束" & ex.StackTrace)
                    End Try
                ' More terminal replies to earlier frames; like the group above, the answered
                ' serial is read and passed on through RecClientAck.
                Case EnumAppUdpCmd.司机应答_取消订单 _
                , EnumAppUdpCmd.用户应答_取消订单 _
                , EnumAppUdpCmd.通知乘客司机身份及车辆信息 _
                , EnumAppUdpCmd.通知乘客抢单结果 _
                , EnumAppUdpCmd.通知司机抢单结果 _
                , EnumAppUdpCmd.通知订单已取消 _
                , EnumAppUdpCmd.通知乘客订单结束并提示付款
                    Dim ackSerialNo As UInt16 = GetShortFromByteArray(entirePacket, offset)
                    RaiseEvent RecClientAck(Me, cmd, ackSerialNo, aub)
                ' Group change. The body is the operation byte, a length-prefixed operator name, a
                ' 4-byte group ID and a length-prefixed group name.
                Case EnumAppUdpCmd.临时分组变化
                    Dim oprState As EnumDatabaseOprState = entirePacket(offset)
                    offset += 1
                    Dim oprManLen As Byte = entirePacket(offset)
                    offset += 1
                    Dim oprMan As String = GetStringFromByteArray(entirePacket, oprManLen, offset)
                    offset += oprManLen
                    Dim tempGroupID As Integer = GetInt32FromByteArray(entirePacket, offset)
                    offset += 4
                    Dim tempGroupNameLen As Byte = entirePacket(offset)
                    offset += 1
                    Dim tempGroupName As String = GetStringFromByteArray(entirePacket, tempGroupNameLen, offset)
                    '枢纽修改了临时分组信息，广播此通知到所有分组内的用户。
                    Dim tvs As List(Of ClassVehicleInfo) = tempGroupIngManager.GetVehicleListByGroupID(_databaseStr, tempGroupID)
                    If Not tvs Is Nothing Then
                        For Each tv As ClassVehicleInfo In tvs
                            If tv.TId <> tid Then
                                Dim tli As ClassTerminalLoginInfo = tm.IsContainsTerminal(tv.TId)
                                If Not tli Is Nothing Then
                                    SendTempGroupChangeToTer(tli.tIP, tli.tPort, tv.TId, deviceType, cuserType, oprMan, tempGroupID, tempGroupName, oprState)
                                End If
                            End If
                        Next
                    End If

                    ' The raw frame, not Me, is passed as the event sender here.
                    RaiseEvent RecTempGroupChangeEvent(entirePacket, tempGroupID, tempGroupName, oprState, oprMan, deviceType, cuserType, tid)
                    SendCommandAckToTer(EnumAppUdpCmd.临时分组变化通知应答, remoteIp, remotePort, tid, deviceType, cuserType, EnumTaxiCallAckResult.已应答_成功确认, sn)
                ' Rating. The call is resolved through the company ID carried in the packet. The
                ' running record is updated only when the call's phone equals the sender's
                ' terminal ID and its grabbing vehicle exists. The comment text itself only
                ' appears in log lines.
                Case EnumAppUdpCmd.用户评价
                    Try
                        Dim callIndex As UShort = GetShortFromByteArray(entirePacket, offset)
                        offset += 2
                        Dim pingJia As EnumPingJiaQi = entirePacket(offset)
                        offset += 1
                        Dim pjNrLen As Byte = entirePacket(offset)
                        offset += 1
                        Dim pjNr As String = GetStringFromByteArray(entirePacket, pjNrLen, offset)
                        offset += pjNrLen
                        Dim companyIDLen As Byte = entirePacket(offset)
                        offset += 1
                        Dim companyID As String = GetStringFromByteArray(entirePacket, companyIDLen, offset)
                        My.Application.Log.WriteEntry(String.Format("callIndex:{0}, pingJia:{1}, pingJiaContent:{2}, companyID:{3},tidImei:{4}", callIndex, pingJia, pjNr, companyID, tid))

                        Dim auc As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(companyID)
                        If Not auc Is Nothing Then
                            Dim acmc As ClassAndroidUdpClientCallMsg = auc.GetCallHash(callIndex)
                            ' A call belonging to another phone is answered the same as a missing
                            ' call, with 失败_订单已失效.
                            If Not acmc Is Nothing AndAlso acmc.callPhone = tid Then
                                vi = vehicleInfoManager.GetVehicleInfoByVno(acmc.ackVno, _databaseStr, True, False, -1)
                                If Not vi Is Nothing Then
                                    ' Matches the running record by call index, phone and company
                                    ' over the window from the call date to one minute after the
                                    ' end time; zero matched rows are answered as 失败_更新失败.
                                    Dim updateCount As Integer = taxiRunningInfoManager.Update(_databaseStr, callIndex, acmc.callPhone, acmc.callDate, DateAdd(DateInterval.Minute, 1, acmc.endTime), companyID, vi.Vsn, pingJia)

                                    If updateCount > 0 Then
                                        SendCommandAckToTer(EnumAppUdpCmd.用户评价应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.已应答_成功确认), sn)
                                    Else
                                        SendCommandAckToTer(EnumAppUdpCmd.用户评价应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.失败_更新失败), sn)
                                        My.Application.Log.WriteEntry("用户评价 失败_更新失败" & String.Format("callIndex:{0}, pingJia:{1}, pingJiaContent:{2}, companyID:{3},tidImei:{4}", callIndex, pingJia, pjNr, companyID, tid))
                                    End If
                                Else
                                    SendCommandAckToTer(EnumAppUdpCmd.用户评价应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.失败_未找到对应车辆), sn)
                                    My.Application.Log.WriteEntry("用户评价 失败_未找到对应车辆" & String.Format("callIndex:{0}, pingJia:{1}, pingJiaContent:{2}, companyID:{3},tidImei:{4},ackVno:{5}", callIndex, pingJia, pjNr, companyID, tid, acmc.ackVno))
                                End If
                            Else
                                SendCommandAckToTer(EnumAppUdpCmd.用户评价应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.失败_订单已失效), sn)
                                My.Application.Log.WriteEntry("用户评价 失败_订单已失效" & String.Format("callIndex:{0}, pingJia:{1}, pingJiaContent:{2}, companyID:{3},tidImei:{4}", callIndex, pingJia, pjNr, companyID, tid))
                            End If
                        Else
                            SendCommandAckToTer(EnumAppUdpCmd.用户评价应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.失败_未找到企业信息), sn)
                            My.Application.Log.WriteEntry("用户评价 失败_未找到企业信息" & String.Format("callIndex:{0}, pingJia:{1}, pingJiaContent:{2}, companyID:{3},tidImei:{4}", callIndex, pingJia, pjNr, companyID, tid))
                        End If

                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "用户评价:" & ex.StackTrace)
                    End Try
                ' Driver cancel. Every reply path here sends two frames: first the specific
                ' result, then 已应答_成功确认, both echoing the same request serial.
                Case EnumAppUdpCmd.司机取消叫车
                    Try
                        Dim callIndex As UShort = GetShortFromByteArray(entirePacket, offset)
                        offset += 2
                        Dim cancelReason As EnumCancelReason = entirePacket(offset)
                        Dim auu As ClassTaxiCallUserinfo = taxiCallUserManager.GetDriverInfoByPhone(tid)
                        If auu Is Nothing Then
                            My.Application.Log.WriteEntry(String.Format("司机取消叫车，但没有找到司机的注册信息，tid:{0},callIndex:{1},deviceType:{2}, cuserType:{3}", tid, callIndex, deviceType, cuserType))
                            SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.失败_未找到司机信息), sn)
                            SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.已应答_成功确认), sn)
                            RaiseEvent RecDriverCancelOrder(Me, callIndex, cancelReason, "", Nothing, EnumTaxiCallAckResult.失败_未找到司机信息, deviceType)
                            Exit Try
                        End If

                        Dim auc As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(auu.companyID)
                        If auc Is Nothing Then
                            My.Application.Log.WriteEntry(String.Format("司机取消叫车，但没有找到对应的企业信息，tid:{0},callIndex:{1},deviceType:{2}, cuserType:{3},ClassTaxiCallUserinfo:{4}",
                                                                        tid, callIndex, deviceType, cuserType, auu.ToString))
                            SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.失败_未找到企业信息), sn)
                            SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.已应答_成功确认), sn)

                            RaiseEvent RecDriverCancelOrder(Me, callIndex, cancelReason, auu.companyID, Nothing, EnumTaxiCallAckResult.失败_未找到企业信息, deviceType)
                            Exit Try
                        End If
                        Dim callHash As ClassAndroidUdpClientCallMsg = auc.GetCallHash(callIndex)

                        If Not callHash Is Nothing Then
                            ' The passenger (the call's phone) is told the order is cancelled. The
                            ' 3-byte body carries callIndex in the slot GetNormalAckBytes names
                            ' serialNO, followed by the cancel reason.
                            SendCommandToTer(EnumAppUdpCmd.通知订单已取消, GetNormalAckBytes(callIndex, cancelReason), callHash.callPhone, deviceType, cuserType)
                            SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.已应答_成功确认), sn)

                            ' Moving the call to 司机取消订单 makes later grabs fail and sends a later
                            ' passenger cancel to the other-state branch.
                            callHash.SetAcked(EnumTaxiCallAckResult.司机取消订单)

                            RaiseEvent RecDriverCancelOrder(Me, callIndex, cancelReason, auu.companyID, callHash, EnumTaxiCallAckResult.已应答_成功确认, deviceType)
                        Else
                            My.Application.Log.WriteEntry(String.Format("司机取消叫车，但没有找到订单，tid:{0},callIndex:{1},deviceType:{2}, cuserType:{3},ClassTaxiCallUserinfo:{4}",
                                                                        tid, callIndex, deviceType, cuserType, auu.ToString))
                            SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.失败_未找到订单), sn)
                            SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.已应答_成功确认), sn)

                            RaiseEvent RecDriverCancelOrder(Me, callIndex, cancelReason, auu.companyID, callHash, EnumTaxiCallAckResult.失败_未找到订单, deviceType)
                        End If


                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "司机取消叫车:" & ex.StackTrace)

                    End Try
                ' Passenger cancel. The body is the call index, a reason byte, and a length byte
                ' (named phoneNumLen) with the company ID. RecPassengerCancelOrder is raised with
                ' 已应答_成功确认 whether or not the call was found.
                Case EnumAppUdpCmd.乘客取消叫车
                    Try
                        Dim callIndex As UShort = GetShortFromByteArray(entirePacket, offset)
                        offset += 2
                        Dim cancelReason As EnumCancelReason = entirePacket(offset)
                        offset += 1
                        Dim phoneNumLen As Byte = entirePacket(offset)
                        offset += 1
                        Dim companyid As String = GetStringFromByteArray(entirePacket, phoneNumLen, offset)
                        Dim auc As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(companyid)
                        Dim callHash As ClassAndroidUdpClientCallMsg = auc.GetCallHash(callIndex)
                        ' A call whose phone differs from the sender is treated as not found, so
                        ' one passenger cannot cancel another's order.
                        If Not callHash Is Nothing AndAlso callHash.callPhone <> tid Then
                            My.Application.Log.WriteEntry(String.Format("乘客取消叫车，订单不属于该乘客，tid:{0},callIndex:{1},companyID:{2}", tid, callIndex, companyid))
                            callHash = Nothing
                        End If
                        If Not callHash Is Nothing Then
                            ' A grabbed call (已应答_成功确认 or 司机抢到订单) notifies only the grabbing
                            ' terminal. A call nobody has grabbed (未知_失败) notifies every driver it
                            ' was sent to. Both then mark it 用户取消订单.
                            Select Case callHash.isAcked
                                Case EnumTaxiCallAckResult.已应答_成功确认, EnumTaxiCallAckResult.司机抢到订单
                                    '订单已抢到或已被取消，再次通知司机已取消.
                                    SendCommandToTer(EnumAppUdpCmd.通知订单已取消, GetNormalAckBytes(callIndex, EnumTaxiCallAckResult.用户取消订单), callHash.ackTid, deviceType, cuserType)
                                    SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.已应答_成功确认), sn)
                                    callHash.SetAcked(EnumTaxiCallAckResult.用户取消订单)
                                Case EnumTaxiCallAckResult.未知_失败
                                    Dim driverList As List(Of String) = callHash.GetTidListSendCalInfoToDriver(callIndex)
                                    For Each otherTid As String In driverList
                                        SendCommandToTer(EnumAppUdpCmd.通知订单已取消, GetNormalAckBytes(callIndex, EnumTaxiCallAckResult.用户取消订单), otherTid, deviceType, cuserType)
                                    Next
                                    SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.已应答_成功确认), sn)
                                    callHash.SetAcked(EnumTaxiCallAckResult.用户取消订单)

                                ' Any other state, such as a driver cancel or a finished order, is
                                ' left unchanged and reported back, followed by a success frame.
                                Case Else
                                    '司机已取消，或已完成
                                    SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, callHash.isAcked), sn)
                                    SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.已应答_成功确认), sn)
                            End Select
                        Else
                            SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.失败_未找到订单), sn)
                            SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.已应答_成功确认), sn)
                        End If
                        RaiseEvent RecPassengerCancelOrder(Me, callIndex, cancelReason, companyid, callHash, EnumTaxiCallAckResult.已应答_成功确认, deviceType)


                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "乘客取消叫车:" & ex.StackTrace)
                        ' On an exception the passenger still gets a pair of frames: 系统服务失败, then
                        ' 已应答_成功确认.
                        SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.系统服务失败), sn)
                        SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, remoteIp, remotePort, tid, deviceType, cuserType, GetNormalAckBytes(sn, EnumTaxiCallAckResult.已应答_成功确认), sn)

                    End Try
                ' Data forwarding. The body is a forward type, a length-prefixed ASCII target ID
                ' and a 2-byte length with payload. The whole body is also kept as transEntireData
                ' so SendTransData can send it on unchanged.
                Case EnumAppUdpCmd.数据转发
                    Try
                        ' Copies from the forward type up to three bytes before the frame end; in
                        ' frames built by Escape those three are the skipped byte and the end
                        ' marker. With a 60-byte frame and offset 20, 37 bytes are kept.
                        Dim transEntireData(entirePacket.Length - offset - 3 - 1) As Byte
                        Array.Copy(entirePacket, offset, transEntireData, 0, transEntireData.Length)
                        Dim dataTransType As EnumDataTransType = entirePacket(offset)
                        offset += 1
                        Dim dstObjIdLen As Byte = entirePacket(offset)
                        offset += 1
                        Dim dstObjId As String = GetStringFromByteArrayAscii(entirePacket, dstObjIdLen, offset)
                        offset += dstObjIdLen

                        Dim transLen As UInt16 = GetShortFromByteArray(entirePacket, offset)
                        offset += 2
                        ' A transLen of 0 gives an empty array; a transLen beyond the frame makes
                        ' Array.Copy throw, which is logged and gets no reply.
                        Dim transData(transLen - 1) As Byte
                        Array.Copy(entirePacket, offset, transData, 0, transLen)

                        RaiseEvent RecDataTrans(Me, dataTransType, dstObjId, transData, transEntireData, deviceType, cuserType)
                        SendCommandAckToTer(EnumAppUdpCmd.数据转发应答, remoteIp, remotePort, tid, deviceType, cuserType, EnumTaxiCallAckResult.已应答_成功确认, sn)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "数据转发:" & ex.StackTrace)
                    End Try

            End Select
            '收到指令应答的终端，如果在发送列表中，则从发送列表中删除，因已收到其应答
            If sendCmdList.Contains(tid) Then
                ' Whenever a packet arrives from a terminal with pending commands, the first entry
                ' in Hashtable enumeration order is raised again to the address the packet came
                ' from. Nothing is removed here; entries leave only through RemoveCmdBySerialNo.
                Dim ht As Hashtable = sendCmdList(tid)
                Dim htEnumerator As IDictionaryEnumerator = ht.GetEnumerator
                Dim kvp As Object
                While htEnumerator.MoveNext
                    kvp = htEnumerator.Current
                    Dim de As DictionaryEntry = kvp
                    RaiseEvent NeedSendToTerminal(de.Value, remoteIp, remotePort, de.Value)
                    Exit While
                End While
            End If
            ' Every handled packet is logged with its command name and a hex dump, after the reply
            ' and resend steps.
            My.Application.Log.WriteEntry(String.Format("cmd:{4},{0},ip:{1},port:{2},entirePacket:{3}", tid, remoteIp, remotePort, BitConverter.ToString(entirePacket), [Enum].GetName(GetType(EnumAppUdpCmd), cmd)))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "packetManager_RecEntirePacket:" & BitConverter.ToString(entirePacket))
        End Try
    End Sub
    ''' <summary>
    ''' Thread-pool entry point. It unpacks the object array in the order the finish handler built
    ''' it, using late binding to index o.
    ''' </summary>
    Sub BatchWriteHistoryDataThread(ByVal o As Object)
        Dim companyID As String = o(0)
        Dim callIndex As UInt16 = o(1)
        Dim auccm As ClassAndroidUdpClientCallMsg = o(2)
        Dim fee As Decimal = o(3)
        Dim smList As List(Of ClassSendMsg) = o(4)
        Dim distance As Decimal = o(5)
        BatchWriteHistoryData(companyID, callIndex, auccm, fee, smList, distance)
    End Sub
    ''' <summary>
    ''' Writes the trip track for a finished call once. The record is looked up by call index, phone
    ''' and vehicle, and a new one is inserted only when none exists, so a repeated finish does not
    ''' duplicate it. Failures are logged and never reach the caller's thread.
    ''' </summary>
    Sub BatchWriteHistoryData(ByVal companyID As String, ByVal callIndex As UInt16, _
                              ByVal auccm As ClassAndroidUdpClientCallMsg, _
                              ByVal fee As Decimal, ByVal smList As List(Of ClassSendMsg), ByVal distance As Decimal)
        Try
            If auccm Is Nothing Then
                My.Application.Log.WriteEntry(String.Format("auccm is nothing companyID:{0}, callIndex:{1}, fee:{2}, smList.Count:{3}, distance:{4}", companyID, callIndex, fee, smList.Count, distance))
                Exit Sub
            End If
            If historyRoadInfoManager Is Nothing Then
                My.Application.Log.WriteEntry("historyRoadInfoManager is nothing")
                Exit Sub
            End If
            ' A track already stored for this call, phone and vehicle means the insert below is
            ' skipped.
            Dim hri As ClassHistoryRoadInfo = historyRoadInfoManager.GetClassByRoadNameTidVehicleno(_databaseStr, callIndex, auccm.callPhone, auccm.ackVno)
            If hri Is Nothing Then
                '不存在
                hri = New ClassHistoryRoadInfo
                ' An upper bound of -1 makes a zero-length array, so a call with no track points
                ' is stored with empty roadPoints.
                Dim pointArray(-1) As Byte
                If Not smList Is Nothing Then
                    '过滤定位点
                    smList = ModulePublicFunction.FilterByAngle(smList)
                    smList = ModulePublicFunction.FilterByLng(smList)
                    smList = ModulePublicFunction.FilterByLat(smList)
                    smList = ModulePublicFunction.FilterByK(smList)
                    For Each sm As ClassSendMsg In smList
                        ' Each point takes 8 bytes, longitude first and then latitude, each
                        ' written into a 4-byte slot. Three points give 24 bytes, and the array
                        ' grows with ReDim Preserve once per point.
                        Dim tempLngLatBytes(7) As Byte
                        Dim lngBytes() As Byte = ConvertSingleToArray(sm.MyRecLongtitude)
                        Array.Copy(lngBytes, 0, tempLngLatBytes, 0, lngBytes.Length)
                        lngBytes = ConvertSingleToArray(sm.MyRecLatitude)
                        Array.Copy(lngBytes, 0, tempLngLatBytes, 4, lngBytes.Length)
                        Dim pointArrayCount As Integer = pointArray.Length
                        ReDim Preserve pointArray(pointArray.Length + tempLngLatBytes.Length - 1)
                        Array.Copy(tempLngLatBytes, 0, pointArray, pointArrayCount, tempLngLatBytes.Length)
                    Next sm
                    My.Application.Log.WriteEntry("smlist isnot nothing")
                End If
                With hri
                    .createDate = Now
                    .departure = auccm.depAddr
                    .destination = auccm.destAddr
                    .distance = distance
                    ' Duration is the seconds between the call's start and end times set by the
                    ' pickup and finish handlers.
                    .duration = DateDiff(DateInterval.Second, auccm.startTime, auccm.endTime)
                    .endDate = auccm.endTime
                    ' For example, company "A1", index 7 and phone "p" give "A1-7-p".
                    .roadName = auccm.companyID & "-" & callIndex & "-" & auccm.callPhone
                    .roadPoints = pointArray
                    .startDate = auccm.startTime
                    .terminalid = auccm.ackTid
                    .vehicleno = auccm.ackVno
                    .send_Company = auccm.companyID
                    .distanceInPrice = auccm.navDistance
                    .set_Price = fee
                    .goods_name = auccm.callPhone
                    .goods_description = auccm.passengerTid
                    .details = String.Format("{0},{1},{2},{3}", auccm.depLng, auccm.depLat, auccm.destLng, auccm.destLat)
                    .category_type = callIndex
                    .isBest = 0
                    My.Application.Log.WriteEntry("写入历史线路数据" & hri.ToString)
                End With
                historyRoadInfoManager.Insert(_databaseStr, hri)
            Else
                My.Application.Log.WriteEntry(String.Format("历史线路数据已存在,callIndex:{0},callPhone:{1},companyid:{2}", callIndex, auccm.callPhone, companyID))
                '已存在
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchWriteHistoryData" & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Four bytes: the echoed serial, then the call index; used as the pickup reply body.
    ''' </summary>
    Function GetPassengerOnCarAckBytes(ByVal callINdex As UInt16, ByVal ackSerialNo As UInt16) As Byte()
        Dim offset As Integer
        Dim ackContent(3) As Byte
        offset = 0
        Dim tempBytes As Byte() = ConvertShortToArray(ackSerialNo)
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        tempBytes = ConvertShortToArray(callINdex)
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        GetPassengerOnCarAckBytes = ackContent
    End Function
    ''' <summary>
    ''' Ten bytes: serial, call index, distance and fee. The buffer size leaves 3 bytes for each
    ''' GetBCDArray result with 6 digits.
    ''' </summary>
    Function GetDDOverAckBytes(ByVal callINdex As UInt16, ByVal ackSerialNo As UInt16, ByVal distance As Decimal, ByVal fee As Decimal) As Byte()
        Dim offset As Integer
        Dim ackContent(9) As Byte
        offset = 0
        Dim tempBytes As Byte() = ConvertShortToArray(ackSerialNo)
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        tempBytes = ConvertShortToArray(callINdex)
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        ' The value is scaled by 100 and truncated, so 8.237 becomes 823 and 25.5 becomes 2550.
        tempBytes = GetBCDArray(Int(distance * 100), 6, "GetDDOverAckBytes")
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        tempBytes = GetBCDArray(Int(fee * 100), 6, "GetDDOverAckBytes1")
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        GetDDOverAckBytes = ackContent
    End Function
    ''' <summary>
    ''' The passenger version without a serial: 8 bytes of call index, distance and fee.
    ''' </summary>
    Function GetDDOverAckBytes(ByVal callINdex As UInt16, ByVal distance As Decimal, ByVal fee As Decimal) As Byte()
        Dim offset As Integer
        Dim ackContent(7) As Byte
        offset = 0
        Dim tempBytes As Byte() = ConvertShortToArray(callINdex)
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        tempBytes = GetBCDArray(Int(distance * 100), 6, "GetDDOverAckBytes")
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        tempBytes = GetBCDArray(Int(fee * 100), 6, "GetDDOverAckBytes1")
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        GetDDOverAckBytes = ackContent
    End Function
    ''' <summary>
    ''' Three bytes: a 2-byte number and a 1-byte result. Callers also use it with a call index and
    ''' a cancel reason in these two slots.
    ''' </summary>
    Function GetNormalAckBytes(ByVal serialNO As UInt16, ByVal ackResult As EnumTaxiCallAckResult) As Byte()
        Dim offset As Integer
        Dim ackContent(2) As Byte
        offset = 0
        Dim tempBytes As Byte() = ConvertShortToArray(serialNO)
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        ackContent(offset) = ackResult
        GetNormalAckBytes = ackContent
    End Function
    ''' <summary>
    ''' Three bytes, call index then result; sent to drivers who lost a grab.
    ''' </summary>
    Function GetQiangDanAckToOther(ByVal callINdex As UInt16, ByVal ackResult As EnumTaxiCallAckResult) As Byte()
        Dim offset As Integer
        Dim ackContent(2) As Byte
        offset = 0
        Dim tempBytes As Byte() = ConvertShortToArray(callINdex)
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        ackContent(offset) = ackResult
        GetQiangDanAckToOther = ackContent
    End Function
    ''' <summary>
    ''' Reply to the grabbing driver with passenger details. The failure paths pass empty strings
    ''' and zero coordinates, which gives a 15-byte body.
    ''' </summary>
    Function GetQiangDanDriverAckBytes(ByVal qdResult As EnumTaxiCallAckResult, ByVal callIndex As UInt16, ByVal akcSerialNo As UInt16, ByVal passengerTid As String, ByVal passengerDepartLng As Decimal, passengerDepartLat As Decimal, ByVal passengerPhone As String) As Byte()
        Dim offset As Integer
        Dim passengerTidBytes() As Byte = System.Text.ASCIIEncoding.ASCII.GetBytes(passengerTid)
        Dim passengerPhoneBytes() As Byte = System.Text.ASCIIEncoding.ASCII.GetBytes(passengerPhone)
        offset = 0
        ' The size is 15 bytes plus both strings: serial 2, result 1, call index 2, tid length 1,
        ' coordinates 4 + 4, phone length 1. It relies on each 8-digit GetBCDArray result being 4
        ' bytes.
        Dim ackContent((2 + 4) _
                       + passengerTidBytes.Length + 4 + 4 _
                       + 1 + passengerPhoneBytes.Length - 1) As Byte
        Dim tempBytes As Byte() = ConvertShortToArray(akcSerialNo)
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        ackContent(offset) = qdResult
        offset += 1
        tempBytes = ConvertShortToArray(callIndex)
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        ackContent(offset) = passengerTidBytes.Length
        offset += 1
        Array.Copy(passengerTidBytes, 0, ackContent, offset, passengerTidBytes.Length)
        offset += passengerTidBytes.Length
        ' The coordinate is scaled by 100000 and truncated, so 108.123456 becomes 10812345, the
        ' reverse of the scaling in BatchPosition.
        tempBytes = GetBCDArray(Int(passengerDepartLng * 100000.0), 8, "GetQiangDanDriverAckBytes")
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        tempBytes = GetBCDArray(Int(passengerDepartLat * 100000.0), 8, "GetQiangDanDriverAckBytes1")
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        ackContent(offset) = passengerPhoneBytes.Length
        offset += 1
        Array.Copy(passengerPhoneBytes, 0, ackContent, offset, passengerPhoneBytes.Length)
        GetQiangDanDriverAckBytes = ackContent
    End Function
    ''' <summary>
    ''' 发送乘客端要显示的叫车结果字节数组
    ''' </summary>
    ''' <param name="ackVno">车辆信息</param>
    ''' <param name="driverTid">司机terminalID</param>
    ''' <param name="driverSm">司机定位信息</param>
    ''' <remarks></remarks>
    Function GetCallResultACKBytes(ByVal callIndex As UInt16, ByVal ackVno As String, ByVal driverTid As String, ByVal driverPhone As String, ByVal driverSm As ClassSendMsg) As Byte()
        Dim ackVnoBytes() As Byte = ConvertStringToArray(ackVno)
        Dim driverTidBytes() As Byte = ConvertStringToArray(driverTid)
        Dim driverPhoneBytes() As Byte = ConvertStringToArray(driverPhone)
        Dim offset As Integer
        ' The size is 13 bytes plus three strings: call index 2, three length bytes, and
        ' coordinates 4 + 4. The strings go through ConvertStringToArray rather than ASCII as in
        ' GetQiangDanDriverAckBytes.
        Dim ackContent(3 + ackVnoBytes.Length + 1 + driverTidBytes.Length + 4 + 4 + 1 + driverPhoneBytes.Length - 1) As Byte
        offset = 0

        Dim tempBytes As Byte() = ConvertShortToArray(callIndex)
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        ackContent(offset) = ackVnoBytes.Length
        offset += 1
        Array.Copy(ackVnoBytes, 0, ackContent, offset, ackVnoBytes.Length)
        offset += ackVnoBytes.Length
        ackContent(offset) = driverTidBytes.Length
        offset += 1
        Array.Copy(driverTidBytes, 0, ackContent, offset, driverTidBytes.Length)
        offset += driverTidBytes.Length
        tempBytes = GetBCDArray(Int(driverSm.MyRecLongtitude * 100000.0), 8, "")
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        tempBytes = GetBCDArray(Int(driverSm.MyRecLatitude * 100000.0), 8, "")
        Array.Copy(tempBytes, 0, ackContent, offset, tempBytes.Length)
        offset += tempBytes.Length
        ackContent(offset) = driverPhoneBytes.Length
        offset += 1
        Array.Copy(driverPhoneBytes, 0, ackContent, offset, driverPhoneBytes.Length)
        GetCallResultACKBytes = ackContent
    End Function
    ''' <summary>
    ''' Sends a forwarded body on to tid as a 转发数据转发 command, queued in sendCmdList like any other
    ''' SendCommandToTer frame.
    ''' </summary>
    Sub SendTransData(ByVal tid As String, ByVal deviceType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal transEntireData As Byte())
        Try
            SendCommandToTer(EnumAppUdpCmd.转发数据转发, transEntireData, tid, deviceType, userType)
        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendTransdata")
        End Try
    End Sub
    ''' <summary>
    ''' Sends the same body to each driver in tidList: the call details followed by the 2-byte call
    ''' index. The device type is the passenger's call source and the user type is fixed.
    ''' </summary>
    Sub SendCallMsgToDriver(ByVal tidList As List(Of String), ByVal tcm As ClassTaxiCallMsg, ByVal callInfoBytes() As Byte, ByVal callIndex As UInt16)
        '将tcm信息编码，通过网络发送到对应的tid(tid为java端登录的用户标识,可在pc端上登录的数据库中查询)
        Dim contentLen As Integer
        Try
            Dim callIndexBytes() As Byte = ConvertShortToArray(callIndex)
            contentLen = callInfoBytes.Length
            ' callInfoBytes is ByVal, so ReDim Preserve builds a new, longer local array and the
            ' caller's callInfo keeps its length.
            ReDim Preserve callInfoBytes(callInfoBytes.Length + 2 - 1)
            Array.Copy(callIndexBytes, 0, callInfoBytes, contentLen, callIndexBytes.Length)
            Dim sb As New Text.StringBuilder
            For Each tid As String In tidList
                ' Each driver gets a separate frame with its own serial, and each is queued in
                ' sendCmdList for the resend step.
                SendCommandToTer(EnumAppUdpCmd.通知司机有乘客叫车, callInfoBytes, tid, tcm.callSrc, EnumClientUserType.汇联出租车)
                sb.Append("," & tid)
            Next
            My.Application.Log.WriteEntry(String.Format("给司机发送信息" & sb.ToString))
        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCallMsgToDriver")
        End Try


    End Sub

    ''' <summary>
    ''' A 2-byte length followed by the converted string.
    ''' </summary>
    Function GetSendMsgBytes(ByVal content As String) As Byte()
        Dim cb() As Byte = ConvertStringToArray(content)
        Dim offset As Integer
        Dim contentToCar(2 + cb.Length - 1) As Byte
        offset = 0
        Dim tempBytes() As Byte = ConvertShortToArray(cb.Length)
        Array.Copy(tempBytes, 0, contentToCar, offset, tempBytes.Length)
        offset += tempBytes.Length
        Array.Copy(cb, 0, contentToCar, offset, cb.Length)
        GetSendMsgBytes = contentToCar
    End Function
    ''' <summary>
    ''' Three strings, each prefixed with a 2-byte length: phone, departure, destination.
    ''' </summary>
    Function GetPassengerVoiceCallMsgBytes(ByVal phone As String, ByVal depAddr As String, ByVal destAddr As String) As Byte()
        Dim depBytes() As Byte = ConvertStringToArray(depAddr)
        Dim destBytes() As Byte = ConvertStringToArray(destAddr)
        Dim phoneBytes() As Byte = ConvertStringToArray(phone)
        Dim offset As Integer
        Dim contentToCar(2 + phoneBytes.Length + 2 + depBytes.Length + 2 + destBytes.Length - 1) As Byte
        offset = 0
        Dim tempbytes() As Byte = ConvertShortToArray(phoneBytes.Length)
        Array.Copy(tempbytes, 0, contentToCar, offset, tempbytes.Length)
        offset += tempbytes.Length
        Array.Copy(phoneBytes, 0, contentToCar, offset, phoneBytes.Length)
        offset += phoneBytes.Length

        tempbytes = ConvertShortToArray(depBytes.Length)
        Array.Copy(tempbytes, 0, contentToCar, offset, tempbytes.Length)
        offset += tempbytes.Length
        Array.Copy(depBytes, 0, contentToCar, offset, depBytes.Length)
        offset += depBytes.Length

        tempbytes = ConvertShortToArray(destBytes.Length)
        Array.Copy(tempbytes, 0, contentToCar, offset, tempbytes.Length)
        offset += tempbytes.Length
        Array.Copy(destBytes, 0, contentToCar, offset, destBytes.Length)
        offset += destBytes.Length
        GetPassengerVoiceCallMsgBytes = contentToCar
    End Function

    ''' <summary>
    ''' Frames the command with a new serial and stores it under tid in sendCmdList before any send
    ''' is tried. Only then does it send to the address in the login info found for tid.
    ''' </summary>
    Sub SendCommandToTer(ByVal cmd As EnumAppUdpCmd, ByVal content() As Byte, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType)
        Try
            Dim terminalLoginInfo As ClassTerminalLoginInfo
            Dim sendSerialNo As UInt16
            Dim sendBytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
            If sendCmdList.ContainsKey(tid) Then
                Dim ht As Hashtable = sendCmdList(tid)
                ' After the serial counter wraps, an older entry can still hold this serial; the
                ' new frame is then not stored, but it is still sent.
                If Not ht.ContainsKey(sendSerialNo) Then
                    ht.Add(sendSerialNo, sendBytes)
                End If
            Else
                Dim ht As Hashtable = Hashtable.Synchronized(New Hashtable)
                ht.Add(sendSerialNo, sendBytes)
                sendCmdList.Add(tid, ht)
            End If
            ' When no login info is found, the frame stays only in sendCmdList and goes out later
            ' through the resend step in packetManager_RecEntirePacket.
            terminalLoginInfo = tm.IsContainsTerminal(tid)
            If Not terminalLoginInfo Is Nothing Then

                RaiseEvent NeedSendToTerminal(sendBytes, terminalLoginInfo.tIP, terminalLoginInfo.tPort, sendBytes)
            End If
        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandToTer")
        End Try
    End Sub
    ''' <summary>
    ''' Create mode overwrites any earlier file, so the file holds only the current pending
    ''' commands.
    ''' </summary>
    Sub SaveCmdHash()
        ModulePublicFunction.SaveMemFileFromHashtable(cmdHashFile, sendCmdList, "SaveCmdHash", IO.FileMode.Create)
    End Sub
    ''' <summary>
    ''' A Nothing result keeps the current table; otherwise the table read from the file replaces it
    ''' entirely.
    ''' </summary>
    Sub ReadCmdHash()
        Dim _ht As Hashtable = ModulePublicFunction.ReadMemFile2Hashtable(cmdHashFile)
        If Not _ht Is Nothing Then sendCmdList = _ht
    End Sub
    ''' <summary>
    ''' An unknown terminal or serial is ignored, and a terminal's inner table stays in sendCmdList
    ''' even when it becomes empty.
    ''' </summary>
    Sub RemoveCmdBySerialNo(ByVal tid As String, ByVal ackSerialNo As UInt16)
        Dim ht As Hashtable = sendCmdList.Item(tid)
        If Not ht Is Nothing Then
            If ht.ContainsKey(ackSerialNo) Then
                ht.Remove(ackSerialNo)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds an outgoing frame with the same header layout that packetManager_RecEntirePacket
    ''' parses, and returns the serial it used through sendSerialNo. Callers that track replies
    ''' depend on that serial.
    ''' </summary>
    Function Escape(ByVal tid As String, ByVal content() As Byte, ByVal cmd As EnumAppUdpCmd, ByVal deviceType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByRef sendSerialNo As UInt16) As Byte()
        Dim offset As Integer
        Dim tidBytes() As Byte = System.Text.ASCIIEncoding.ASCII.GetBytes(tid)

        ' The size is 13 bytes plus the tid and the content; an 11-character tid with a 3-byte
        ' body gives 27 bytes.
        Dim sendData(5 + tidBytes.Length + 2 + 1 + 2 + content.Length + 1 + 2 - 1) As Byte
        offset = 0

        Dim serialNoBytes() As Byte = {}
        Array.Copy(headBytes, 0, sendData, offset, headBytes.Length)
        offset += headBytes.Length


        ' Every frame, replies included, takes the next serial from GetSerialNo. A reply's request
        ' serial goes in the content, not here.
        sendSerialNo = GetSerialNo()
        serialNoBytes = ConvertShortToArray(sendSerialNo)
        Array.Copy(serialNoBytes, 0, sendData, offset, serialNoBytes.Length)
        offset += serialNoBytes.Length

        sendData(offset) = cmd
        offset += 1
        sendData(offset) = userType
        offset += 1
        sendData(offset) = deviceType
        offset += 1
        sendData(offset) = tidBytes.Length
        offset += 1
        Array.Copy(tidBytes, 0, sendData, offset, tidBytes.Length)
        offset += tidBytes.Length

        serialNoBytes = ConvertShortToArray(content.Length)
        Array.Copy(serialNoBytes, 0, sendData, offset, serialNoBytes.Length)
        offset += serialNoBytes.Length
        Array.Copy(content, 0, sendData, offset, content.Length)
        offset += content.Length
        ' One byte between the content and the end marker is skipped and stays at its default
        ' value of 0.
        offset += 1
        Array.Copy(endBytes, 0, sendData, offset, endBytes.Length)
        Escape = sendData
    End Function
    '发送多媒体信息文件名应答
    Sub SendCommandMultiMediaAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult, ByVal ackSerialNo As UInt16, ByVal multiMediaDir As String)
        Try
            Dim dirBytes() As Byte = ConvertStringToArray(multiMediaDir)
            ' The body is serial, result, a length byte and the path; it goes straight to the
            ' given address without being queued.
            Dim content(3 + dirBytes.Length + 1 + 1 - 1) As Byte
            Dim offset As Integer = 0
            Dim contentSerialData() As Byte = ConvertShortToArray(ackSerialNo)
            Array.Copy(contentSerialData, 0, content, offset, contentSerialData.Length)
            offset += contentSerialData.Length
            content(offset) = result
            offset += 1
            content(offset) = dirBytes.Length
            offset += 1
            Array.Copy(dirBytes, 0, content, offset, dirBytes.Length)
            Dim sendSerialNo As UInt16
            Dim sendBytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(sendBytes, ip, port, sendBytes)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandMultiMediaAckToTer")
        End Try
    End Sub
    '发送叫车、预约应答
    Sub SendCommandCallMsgAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult, ByVal ackSerialNo As UInt16, ByVal failReason As String, ByVal callIndex As UInt16)
        Try
            Dim failReasonBytes() As Byte = ConvertStringToArray(failReason)
            ' Six bytes plus the reason text: serial 2, result 1, call index 2, reason length 1.
            ' An empty reason gives 6 bytes.
            Dim content(3 + 2 + 1 + failReasonBytes.Length - 1) As Byte
            Dim offset As Integer = 0
            Dim contentSerialData() As Byte = ConvertShortToArray(ackSerialNo)
            Array.Copy(contentSerialData, 0, content, offset, contentSerialData.Length)
            offset += contentSerialData.Length
            content(offset) = result
            offset += 1
            contentSerialData = ConvertShortToArray(callIndex)
            Array.Copy(contentSerialData, 0, content, offset, contentSerialData.Length)

            offset += contentSerialData.Length
            content(offset) = failReasonBytes.Length
            offset += 1
            Array.Copy(failReasonBytes, 0, content, offset, failReasonBytes.Length)
            Dim sendSerialNo As UInt16
            Dim sendBytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(sendBytes, ip, port, sendBytes)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandCallMsgAckToTer")
        End Try
    End Sub
    '发送命令
    Sub SendCommandAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType,
                            ByVal content As Byte(), ByVal ackSerialNo As UInt16)

        Try
            Dim sendSerialNo As UInt16
            ' This overload writes no serial into the body; callers put the request serial into
            ' content themselves. Replies are sent to the given address and not queued.
            Dim sendBytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(sendBytes, ip, port, sendBytes)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandAckToTer")
        End Try
    End Sub
    ''' <summary>
    ''' The body is the operation byte, a length-prefixed operator name, a 4-byte group ID and a
    ''' length-prefixed name, the same order the group-change branch reads.
    ''' </summary>
    Sub SendTempGroupChangeToTer(ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType,
                           ByVal oprMan As String, ByVal tempGroupId As Integer, ByVal tempGroupName As String, ByVal oprState As EnumDatabaseOprState)
        Try
            Dim oprManBytes() As Byte = ConvertStringToArray(oprMan)
            Dim tempGroupNameBytes() As Byte = ConvertStringToArray(tempGroupName)
            Dim content(2 + oprManBytes.Length + 4 + 1 + tempGroupNameBytes.Length - 1) As Byte
            Dim offset As Integer = 0
            content(offset) = oprState
            offset += 1
            content(offset) = oprManBytes.Length
            offset += 1
            Array.Copy(oprManBytes, 0, content, offset, oprManBytes.Length)
            offset += oprManBytes.Length
            Dim tempGroupIdBytes() As Byte = ConvertInt32ToArray(tempGroupId)
            Array.Copy(tempGroupIdBytes, 0, content, offset, tempGroupIdBytes.Length)
            offset += tempGroupIdBytes.Length
            content(offset) = tempGroupNameBytes.Length
            offset += 1
            Array.Copy(tempGroupNameBytes, 0, content, offset, tempGroupNameBytes.Length)
            Dim sendSerialNo As UInt16
            Dim sendBytes() As Byte = Escape(tid, content, EnumAppUdpCmd.临时分组变化通知, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(sendBytes, ip, port, sendBytes)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendTempGroupChangeToTer")
        End Try
    End Sub
    ''' <summary>
    ''' The standard 3-byte reply: the request serial, then the result.
    ''' </summary>
    Sub SendCommandAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult, ByVal ackSerialNo As UInt16)
        Try
            Dim content(2) As Byte
            Dim offset As Integer = 0
            Dim contentSerialData() As Byte = ConvertShortToArray(ackSerialNo)
            Array.Copy(contentSerialData, 0, content, offset, contentSerialData.Length)
            offset += contentSerialData.Length
            content(offset) = result
            Dim sendSerialNo As UInt16
            Dim sendBytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(sendBytes, ip, port, sendBytes)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandAckToTer")
        End Try
    End Sub
    ''' <summary>
    ''' Sends only when tm.IsContainsTerminal finds login info for tid; otherwise the frame is
    ''' dropped, since nothing is queued.
    ''' </summary>
    Sub SendCommandToTerDirect(ByVal cmd As EnumAppUdpCmd, ByVal content() As Byte, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType)
        Try
            Dim terminalLoginInfo As ClassTerminalLoginInfo = tm.IsContainsTerminal(tid)
            If Not terminalLoginInfo Is Nothing Then
                Dim sendSerialNo As UInt16
                Dim sendBytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
                RaiseEvent NeedSendToTerminal(sendBytes, terminalLoginInfo.tIP, terminalLoginInfo.tPort, sendBytes)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandToTerDirect")

        End Try
    End Sub
    ''' <summary>
    ''' Sends to an explicit address without a login lookup and without queueing.
    ''' </summary>
    Sub SendCommandToTerDirect(ByVal cmd As EnumAppUdpCmd, ByVal content() As Byte, ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType)
        Try
            Dim sendSerialNo As UInt16
            Dim sendBytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(sendBytes, ip, port, sendBytes)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandToTerDirect")
        End Try
    End Sub

    ''' <summary>
    ''' Frames that packetManager rejects are logged as hex only when it sets isWriteLog.
    ''' </summary>
    Private Sub packetManager_RecEntirePacketLog(sender As Object, entirePakcet As Array, isWriteLog As Boolean) Handles packetManager.RecEntirePacketLog
        If isWriteLog Then My.Application.Log.WriteEntry(String.Format("收到错误的数据包：{0}", BitConverter.ToString(entirePakcet)))
    End Sub

    ''' <summary>
    ''' Tells a passenger that nobody answered the call in time, at the address found through the
    ''' passenger's terminal ID.
    ''' </summary>
    Private Sub companyManager_NeedSendTimeOutEvent(sender As Object, cm As ClassAndroidUdpClientCallMsg, companyID As String) Handles companyManager.NeedSendTimeOutEvent
        Try
            ' Serial 0 is used because no request is being answered; the device and user types are
            ' fixed to the app passenger values, not read from the call.
            SendCommandCallMsgAckToTer(EnumAppUdpCmd.乘客叫车应答, cm.passengerTid, EnumAccessDeviceType.手机APP, EnumClientUserType.出租车乘客, EnumTaxiCallAckResult.超时无应答, 0, "超时无应答", cm.callID)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "companyManager_NeedSendTimeOutEvent")
        End Try
    End Sub

    ''' <summary>
    ''' Same body as the address overload, but it is delivered through SendCommandToTerDirect by
    ''' tid, so a passenger with no login info gets nothing.
    ''' </summary>
    Sub SendCommandCallMsgAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult, ByVal ackSerialNo As UInt16, ByVal failReason As String, ByVal callIndex As UInt16)
        Try
            Dim failReasonBytes() As Byte = ConvertStringToArray(failReason)
            Dim content(3 + 2 + 1 + failReasonBytes.Length - 1) As Byte
            Dim offset As Integer = 0
            Dim contentSerialData() As Byte = ConvertShortToArray(ackSerialNo)
            Array.Copy(contentSerialData, 0, content, offset, contentSerialData.Length)
            offset += contentSerialData.Length
            content(offset) = result
            offset += 1
            contentSerialData = ConvertShortToArray(callIndex)
            Array.Copy(contentSerialData, 0, content, offset, contentSerialData.Length)
            offset += contentSerialData.Length
            content(offset) = failReasonBytes.Length
            offset += 1
            Array.Copy(failReasonBytes, 0, content, offset, failReasonBytes.Length)
            SendCommandToTerDirect(cmd, content, tid, clientType, userType)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandCallMsgAckToTer")
        End Try
    End Sub

End Class
End Namespace
