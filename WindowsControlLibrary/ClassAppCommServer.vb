Imports Newtonsoft.Json
Imports WindowsControlLibrary.Voice
Imports System.Net.Sockets
Imports System.Text


Public Class ClassAppCommServer
    ''' <summary>
    ''' Two-byte frame markers. Every frame that Escape builds starts with 7D 7D and ends with 7E
    ''' 7E. packetManager gets the same pair so it can cut whole packets out of the received bytes.
    ''' </summary>
    Dim headBytes As Byte() = New Byte(1) {&H7D, &H7D}
    Dim endBytes As Byte() = New Byte(1) {&H7E, &H7E}
    '数据包管理器
    WithEvents packetManager As New ClassBatchEntirePacket(headBytes, endBytes)
    ''' <summary>
    ''' File beside the application where SaveCmdHash writes the table of stored outgoing frames and
    ''' from which ReadCmdHash reloads it.
    ''' </summary>
    Dim cmdHashFile As String = My.Application.Info.DirectoryPath + "\udpCmd.mem"
    Dim writeLog As Boolean


    ''' <summary>
    ''' 序列号
    ''' </summary>
    ''' <remarks></remarks>
    Dim _serialNo As Integer = 0
    ''' <summary>
    ''' Numbers outgoing frames for Escape. The counter is raised before it is returned, so the
    ''' first call gives 1. Once the counter is above 65530 it is set back to 0, so the sequence
    ''' runs 1, 2 … 65531, 0, 1 …, and every value fits the UInt16 result. Only the increment goes
    ''' through Interlocked; the wrap test and the read that is returned use the field directly.
    ''' </summary>
    Public Function GetSerialNo() As UInt16
        If _serialNo > 65530 Then
            _serialNo = 0
        Else
            Threading.Interlocked.Add(_serialNo, 1)
        End If
        Return _serialNo
    End Function


    Public Sub New(ByVal writeFile As Boolean)
        writeLog = writeFile

    End Sub


    ''' <summary>
    ''' Entry point for raw datagram bytes. They go to packetManager with the client state, and
    ''' packetManager raises RecEntirePacket for each complete frame it finds. Any exception is
    ''' logged with a hex dump of the bytes and is not passed to the caller.
    ''' </summary>
    Public Sub BatchRec(ByVal recBytes As Byte(), ByVal ar As UdpClientStateObject)
        Try
            packetManager.BatchEntirePacket(recBytes, ar)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRec:" + BitConverter.ToString(recBytes))
        End Try
    End Sub

#Region "接收从客户端发过来的数据"
    ''' <summary>
    ''' Raised for a data forwarding packet. transData is the inner payload alone. transEntireData
    ''' is the whole body from the forwarding type up to the frame tail, in the form SendTransData
    ''' sends on unchanged.
    ''' </summary>
    Public Event RecDataTrans(sender As Object, dataTransType As EnumDataTransType, dstObj As String, transData As Byte(), _
                               transEntireData As Byte(), deviceType As EnumAccessDeviceType, userType As EnumClientUserType)

    ''' <summary>
    ''' Raised for acknowledgement commands. ackSerialNo is the serial number the client echoes
    ''' back. SendCommandToTer stores frames under this same number, and RemoveCmdBySerialNo takes
    ''' it.
    ''' </summary>
    Public Event RecClientAck(sender As Object, cmd As EnumAppUdpCmd, ackSerialNo As UInt16, recAUB As ClassAppCommBasic)
    Public Event RecMultimedia(sender As Object, pos As ClassSendMsg, multiFlag As String, mt As EnumMultiMediaType, recAUB As ClassAppCommBasic)
    Public Event RecMultimediaGroup(sender As Object, pos As ClassSendMsg, multiFlag As String, mt As EnumMultiMediaType, groupStr As String, recAUB As ClassAppCommBasic, srcObjId As String)

    Public Event RecMultimediaUser(sender As Object, pos As ClassSendMsg, multiFlag As String, mt As EnumMultiMediaType, groupStr As String, recAUB As ClassAppCommBasic, srcObjId As String)

    ''' <summary>
    ''' Every RaiseEvent in this class passes -1 as vehicleSN. dstObj is empty for plain position
    ''' uploads and holds the group or user name for the forwarding variants.
    ''' </summary>
    Public Event RecPosition(sender As Object, pos As ClassSendMsg, recAUB As ClassAppCommBasic, dstObj As String, _
                             dstType As EnumDataTransType, vehicleSN As Integer)
    Public Event RecTempGroupChangeEvent(sender As Object, tempGroupID As Integer, tempGroupName As String, oprState As EnumDatabaseOprState, oprMan As String, clientType As EnumAccessDeviceType, userType As EnumClientUserType, oriTid As String)
#End Region

    ''' <summary>
    ''' 通信需要用到的数据，缓存
    ''' </summary>
    ''' <remarks></remarks>
    Dim sendCmdList As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Login registry. SendCommandToTer and the first SendCommandToTerDirect look up a terminal's
    ''' address here. It is updated on login and for every position that BatchPosition decodes.
    ''' </summary>
    Dim tm As New ClassTerminalLoginInfoManager 'TerminalLoginInfoManager


    ''' <summary>
    ''' The first line gives the count from tm. Each terminal id then follows on its own line with a
    ''' trailing comma.
    ''' </summary>
    Public Function GetLoginTerminalList() As String
        Dim sb As New Text.StringBuilder
        sb.AppendLine("共计:" & tm.GetTerminalCount)
        For Each i As ClassTerminalLoginInfo In tm.GetTerminalList
            sb.AppendLine(String.Format("{0},", i.terminalID))
        Next

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Decodes the fixed 24-byte position block that starts at i and moves i past it: 7 date, 4
    ''' longitude, 4 latitude, 2 speed, 2 altitude, 1 GPS flag, 2 angle, 1 load, 1 voltage. Because
    ''' i is ByRef, the caller's index lands on the first command-specific field. For example, a
    ''' body starting at 25 leaves i at 49.
    ''' </summary>
    Public Function BatchPosition(ByRef i As Integer, ByVal tidIMEI As String, ByVal entirePacket As Byte(),
                               ByVal ip As String, ByVal port As Integer) As ClassSendMsg

        Dim pos As New ClassSendMsg()

        With pos
            .MyTerminalID = tidIMEI

            .SystemTime = Now '日期时间
            ' The receive date and time take 7 BCD bytes, so the index moves by 7 afterwards.
            .MyRecDate = GetDateFromBCDStr(entirePacket, i)
            i += 7

            '--经度
            .MyRecLongtitude = GetBCDStr(entirePacket, 4, i) / 100000
            i += 4

            '--纬度
            .MyRecLatitude = GetBCDStr(entirePacket, 4, i) / 100000
            i += 4

            '--速度
            .MyRecSpeed = CByte(GetBCDStr(entirePacket, 2, i) / 10)
            i += 2

            .altitude = GetShortFromByteArray(entirePacket, i)
            i += 2

            '--GPS信息
            .IsValideGpsInfo = entirePacket(i)
            i += 1

            '--角度
            Dim angel As Short
            ' A negative heading is stored as 0, so MyRecAngel never holds a value below zero; for
            ' example -1 becomes 0.
            angel = GetShortFromByteArray(entirePacket, i)
            If (angel < 0) Then
                .MyRecAngel = 0
            Else
                .MyRecAngel = angel
            End If

            i += 2

            '//--载客信息
            .IsLoadOn = entirePacket(i)

            .MyRemoteHostIP = ip
            .MyRemotePort = port

            i += 1
            ' One byte in hundredths of a volt, so a raw 120 gives 1.2.
            .voltage = entirePacket(i) / 100

            i += 1

            '//--不管8011还是8012，都有的信息----------------------
            .MySendInfoSeq = 0

            '//--通过不同的类型来填写特有的信息
            .MyProtocolNo = AckInfo.RecIntervalPosition

        End With


        ' Gives tm the sender's id, ip and port, the GPS flag and the coordinates in udp mode, so
        ' each decoded position refreshes that terminal's entry. Longitude is passed as a string.
        tm.UpDateVehicle(tidIMEI, ip, port, _
                         Nothing, pos.IsValideGpsInfo, _
                         EnumTerminalLoginMode.udp, _
                         CStr(pos.MyRecLongtitude), pos.MyRecLatitude, 0)
        Return pos
    End Function
    ''' <summary>
    ''' Decodes one complete frame from packetManager. After the two head bytes come: serial 2,
    ''' command 1, user type 1, device type 1, IMEI length 1, IMEI in ASCII, total length 2, then
    ''' the body that each Case reads from i. With a 15-character IMEI the body starts at
    ''' 2+2+1+1+1+1+15+2 = 25. After the command is handled, one stored frame for this IMEI is
    ''' resent and the packet is logged.
    ''' </summary>
    Private Sub packetManager_RecEntirePacket(sender As Object, entirePacket() As Byte) Handles packetManager.RecEntirePacket
        Try

            ' The cast requires sender to be the UdpClientStateObject handed to BatchRec. Its
            ' address is where every acknowledgement from this handler goes.
            Dim cl As UdpClientStateObject = CType(sender, UdpClientStateObject)
            Dim ip As String = cl.RemoteIp
            Dim port As Integer = cl.RemotePort

            Dim i As Integer = 2
            Dim serialNo As UInt16 '序列号
            Dim cmd As EnumAppUdpCmd '命令
            Dim userType As EnumClientUserType
            Dim clientType As EnumAccessDeviceType
            Dim imeiLen As Byte
            Dim imei As String
            Dim totalPacketLen As UInt16


            '--序列号--2字节--
            serialNo = ModulePacket.GetShortFromByteArray(entirePacket, i)

            '--命令消息ID--1字节--
            i += 2
            cmd = entirePacket(i)


            '客户端类型
            i += 1
            userType = entirePacket(i)

            i += 1
            clientType = entirePacket(i)

            '----IMEI
            i += 1
            imeiLen = entirePacket(i)


            i += 1
            imei = System.Text.ASCIIEncoding.ASCII.GetString(entirePacket, i, imeiLen)

            '----包长度
            i += imeiLen
            ' After the two-byte total length is stepped over, i points at the command body.
            totalPacketLen = ModulePacket.GetShortFromByteArray(entirePacket, i)

            i += 2
            '----序列号
            Dim byteSerialNo As Byte() = ModulePacket.ConvertShortToArray(serialNo)

            'app
            Dim ar As New ClassAppCommBasic
            ' ar bundles the header fields with the raw frame, so event handlers can reply to the
            ' same address, IMEI and serial number.
            With ar
                .cmd = cmd
                .cuserType = userType
                .deviceType = clientType
                .ip = ip
                .port = port
                .recBytes = entirePacket
                .serialNo = serialNo
                .tidImei = imei
            End With

            Dim oprState As Integer = -1 '用不到，填充而已


            Select Case cmd
                Case EnumAppUdpCmd.上传定位信息
                    ' Plain position upload. The body is just the 24-byte block, the event carries
                    ' no destination, and the client gets a success acknowledgement that echoes
                    ' its serial number.
                    Dim pos As ClassSendMsg = BatchPosition(i, imei, entirePacket, ip, port)
                    RaiseEvent RecPosition(sender, pos, ar, "", EnumDataTransType.无, oprState)

                    SendCommandAckToTer(EnumAppUdpCmd.上传定位信息应答, ip, port, imei, clientType, userType, _
                                            EnumTaxiCallAckResult.已应答_成功确认, serialNo)

                Case EnumAppUdpCmd.上传定位信息到分组
                    Dim pos As ClassSendMsg = BatchPosition(i, imei, entirePacket, ip, port)


                    ' The success acknowledgement goes out before the destination is read. After
                    ' the position block come a one-byte length and then the group name.
                    SendCommandAckToTer(EnumAppUdpCmd.上传定位信息到分组应答, ip, port, imei, clientType, userType, _
                                        EnumTaxiCallAckResult.已应答_成功确认, serialNo)
                    Dim dstLen As Byte = entirePacket(i)
                    i += 1
                    Dim dstGroup As String = GetStringFromByteArray(entirePacket, dstLen, _
                                                                    i)
                    RaiseEvent RecPosition(sender, pos, ar, dstGroup, EnumDataTransType.转发给分组, oprState)
                Case EnumAppUdpCmd.上传定位信息到用户
                    ' Same layout as the group upload, with a user id in place of the group. Here
                    ' the event is raised first and the acknowledgement follows it.
                    Dim pos As ClassSendMsg = BatchPosition(i, imei, entirePacket, ip, port)

                    Dim dstLen As Byte = entirePacket(i)
                    i += 1
                    Dim dstUser As String = GetStringFromByteArray(entirePacket, dstLen, _
                                                                    i)
                    RaiseEvent RecPosition(sender, pos, ar, dstUser, EnumDataTransType.转发给用户, oprState)

                    SendCommandAckToTer(EnumAppUdpCmd.上传定位信息到用户应答, ip, port, imei, clientType, userType, _
                                       EnumTaxiCallAckResult.已应答_成功确认, serialNo)

                Case EnumAppUdpCmd.上传多媒体信息

                    ' The body holds the position block, a media type byte, a one-byte length and
                    ' the destination name. This case sends no acknowledgement.
                    Dim pos As ClassSendMsg = BatchPosition(i, imei, entirePacket, ip, port)
                    Dim mediaType As EnumMultiMediaType
                    mediaType = entirePacket(i)

                    i += 1
                    Dim dstLen As Byte = entirePacket(i)
                    i += 1
                    Dim dstGroup As String = GetStringFromByteArray(entirePacket, dstLen, _
                                                                    i)


                    RaiseEvent RecMultimedia(Me, pos, dstGroup, mediaType, ar)

                Case EnumAppUdpCmd.上传多媒体信息到分组

                    ' The body holds the position block, a media type byte, a length-prefixed
                    ' destination group and then a length-prefixed source object. The event gets
                    ' the IMEI as srcObjId.
                    Dim pos As ClassSendMsg = BatchPosition(i, imei, entirePacket, ip, port)
                    Dim mediaType As EnumMultiMediaType
                    mediaType = entirePacket(i)

                    i += 1
                    Dim dstLen As Byte = entirePacket(i)
                    i += 1
                    Dim dstGroup As String = GetStringFromByteArray(entirePacket, dstLen, _
                                                                    i)
                    i += dstLen

                    Dim srcObjLen As Byte = entirePacket(i)
                    i += 1
                    Dim srcObj As String = GetStringFromByteArray(entirePacket, srcObjLen, _
                                                                  i)


                    RaiseEvent RecMultimediaGroup(Me, pos, dstGroup, mediaType, srcObj, ar, imei)
                    SendCommandMultiMediaAckToTer(EnumAppUdpCmd.上传多媒体信息到分组应答, ip, port, imei, CType(serialNo, EnumAccessDeviceType), _
                                                  clientType, CType(userType, EnumTaxiCallAckResult), 1, serialNo)
                Case EnumAppUdpCmd.上传多媒体信息到用户
                    ' Same layout as the group multimedia case, but addressed to a user. This case
                    ' sends no acknowledgement.
                    Dim pos As ClassSendMsg = BatchPosition(i, imei, entirePacket, ip, port)
                    Dim mediaType As EnumMultiMediaType
                    mediaType = entirePacket(i)

                    i += 1
                    Dim dstLen As Byte = entirePacket(i)
                    i += 1
                    Dim dstUser As String = GetStringFromByteArray(entirePacket, dstLen, _
                                                                    i)
                    i += dstLen

                    Dim srcObjLen As Byte = entirePacket(i)
                    i += 1
                    Dim srcObj As String = GetStringFromByteArray(entirePacket, srcObjLen, _
                                                                  i)


                    RaiseEvent RecMultimediaUser(Me, pos, dstUser, mediaType, srcObj, ar, imei)

                Case EnumAppUdpCmd.终端登录
                    ' The login is acknowledged first. tm then records the terminal's current
                    ' address with an invalid GPS flag and zero coordinates, which is the entry
                    ' SendCommandToTer looks up later.
                    SendCommandAckToTer(EnumAppUdpCmd.终端登录应答, ip, port, imei, clientType, userType, _
                                    EnumTaxiCallAckResult.已应答_成功确认, serialNo)
                    tm.UpDateVehicle(imei, cl.RemoteIp, cl.RemotePort,
                                     Nothing, EnumIsValideGps.无效, _
                                     EnumTerminalLoginMode.udp, _
                                     0, 0, 0)
                Case EnumAppUdpCmd.强制下线, EnumAppUdpCmd.下发命令信息应答, EnumAppUdpCmd.司机上班SendMsgAck, _
                EnumAppUdpCmd.司机下班SendMsgAck, EnumAppUdpCmd.下发命令每日签到Ack
                    ' For these acknowledgement commands, the body starts with the two-byte serial
                    ' number being acknowledged.
                    Dim ackNo As UInt16 = GetShortFromByteArray(entirePacket, i)
                    RaiseEvent RecClientAck(Me, cmd, ackNo, ar)

                Case EnumAppUdpCmd.乘客叫车, EnumAppUdpCmd.通知司机有乘客叫车, EnumAppUdpCmd.推送乘客叫车调度结果
                    ' Call requests that reach this case are answered with a system-failure
                    ' result, an empty reason and call index 0, which makes a 6-byte body.
                    SendCommandCallMsgAckToTer(EnumAppUdpCmd.乘客叫车应答, ip, port, imei, clientType,
                    userType, EnumTaxiCallAckResult.系统服务失败, serialNo, "", 0)

                ' These commands only go on to the pending-frame resend and the logging below.
                Case EnumAppUdpCmd.数据转发下发Ack, EnumAppUdpCmd.数据转发应答

                Case EnumAppUdpCmd.停运 '0x0d
                    ' The position is decoded only to move i and update tm. No event is raised and
                    ' no acknowledgement is sent.
                    BatchPosition(i, imei, entirePacket, ip, port)
                    Dim ackNo As UInt16 = GetShortFromByteArray(entirePacket, i)

                Case EnumAppUdpCmd.计费信息上传
                    ' A position block is decoded, followed by a two-byte number and a pay mode
                    ' byte. No event is raised and no acknowledgement is sent.
                    BatchPosition(i, imei, entirePacket, ip, port)
                    Dim ackNo As UInt16 = GetShortFromByteArray(entirePacket, i)
                    i += 2

                    Dim taxiPayMode As EnumTaxiPayMode = entirePacket(i)

                Case EnumAppUdpCmd.下发命令每日签到Ack,
                    EnumAppUdpCmd.上传多媒体信息到分组应答, EnumAppUdpCmd.上传多媒体信息应答,
                    EnumAppUdpCmd.上传多媒体信息到用户应答, EnumAppUdpCmd.下发命令信息应答,
                    EnumAppUdpCmd.数据转发应答, EnumAppUdpCmd.转发数据转发应答 'byte 无定义
                    Dim ackNo As UInt16 = GetShortFromByteArray(entirePacket, i)
                    RaiseEvent RecClientAck(Me, cmd, ackNo, ar)
                Case EnumAppUdpCmd.临时分组变化
                    Dim oprStateII As EnumDatabaseOprState
                    ' The body holds an operation state byte, a name length byte, the group name,
                    ' a 4-byte group id, an operator length byte and the operator name. The
                    ' change-notice acknowledgement is sent afterwards.
                    oprStateII = entirePacket(i)

                    i += 1
                    Dim groupNameLen As Integer = entirePacket(i)
                    i += 1
                    Dim groupName As String = GetStringFromByteArray(entirePacket, groupNameLen, i)
                    i += groupNameLen
                    Dim groupId As Integer = GetInt32FromByteArray(entirePacket, i)
                    i += 4
                    Dim oprManLen As Integer = entirePacket(i)
                    i += 1
                    Dim oprMan As String = GetStringFromByteArray(entirePacket, oprManLen, i)
                    RaiseEvent RecTempGroupChangeEvent(entirePacket, groupId, oprMan, oprStateII, groupName, clientType, userType, imei)
                    SendCommandAckToTer(EnumAppUdpCmd.临时分组变化通知应答, ip, port, imei, clientType, userType, _
                    EnumTaxiCallAckResult.已应答_成功确认, serialNo)
                Case EnumAppUdpCmd.签到
                    Dim ackNo As UInt16 = GetShortFromByteArray(entirePacket, i)
                    RaiseEvent RecClientAck(Me, cmd, ackNo, ar)
                Case EnumAppUdpCmd.司机上班Ack
                Case EnumAppUdpCmd.Ff55上传Ack

                Case EnumAppUdpCmd.司机下班Ack

                Case EnumAppUdpCmd.数据转发
                    Try
                        ' Copies everything from the forwarding type to the end of the frame,
                        ' minus the last 3 bytes. Those 3 bytes match the spare byte and the two
                        ' end marks in frames that Escape builds. For example, a 60-byte frame
                        ' with i = 25 gives 32 bytes.
                        Dim transEntireData(entirePacket.Length - i - 3 - 1) As Byte
                        Array.Copy(entirePacket, i, transEntireData, 0, transEntireData.Length)


                        Dim datatransType As EnumDataTransType = entirePacket(i)
                        i += 1
                        Dim dstLen As Byte = entirePacket(i)
                        i += 1
                        Dim dstObj As String = GetStringFromByteArrayAscii(entirePacket, dstLen, i)
                        i += dstLen

                        ' The payload length is two bytes, and a length of 0 makes transData
                        ' empty. A length longer than the bytes left makes Array.Copy throw. The
                        ' inner Try logs the exception, so no event is raised and no
                        ' acknowledgement is sent.
                        Dim toutchuanLen As UInt16 = GetShortFromByteArray(entirePacket, i)
                        i += 2


                        Dim transData(toutchuanLen - 1) As Byte
                        Array.Copy(entirePacket, i, transData, 0, toutchuanLen)


                        RaiseEvent RecDataTrans(Me, datatransType, dstObj, transData, transEntireData, clientType, userType)
                        SendCommandAckToTer(EnumAppUdpCmd.数据转发应答, ip, port, imei, clientType, userType, _
                                        EnumTaxiCallAckResult.已应答_成功确认, serialNo)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "数据转发:" + ex.StackTrace)
                    End Try

            End Select


            ' Each packet from a terminal also triggers a resend to the packet's source address.
            ' The first entry the table enumerates for this IMEI is raised, so only one stored
            ' frame goes out per received packet. Which entry comes first follows Hashtable
            ' enumeration, not serial order. Entries stay until RemoveCmdBySerialNo removes them.
            If sendCmdList.Contains(imei) Then
                Dim hs As Hashtable = sendCmdList(imei)
                For Each de As DictionaryEntry In hs
                    RaiseEvent NeedSendToTerminal(de.Value, ip, port, de.Value)
                    Exit For
                Next
            End If
            ' Every frame that gets this far is logged with its command name, IMEI, address and
            ' hex dump. A frame that throws earlier is logged only by the Catch below.
            My.Application.Log.WriteEntry(String.Format("cmd:{4},{0},ip:{1},port:{2},entirePacket:{3}", imei, ip, port, BitConverter.ToString(entirePacket), [Enum].GetName(GetType(EnumAppUdpCmd), cmd)))


        Catch ex As Exception
            ' A short or malformed frame throws here, for example on an index past the end. It is
            ' logged with a hex dump, and nothing after the failing read runs, including the
            ' resend.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "packetManager_RecEntirePacket:" + BitConverter.ToString(entirePacket))
        End Try
    End Sub

#Region "提供外部访问主服务的函数"

    ''' <summary>
    ''' 发送指令到客户端
    ''' </summary>
    ''' <param name="subCmd"></param>
    ''' <param name="tid"></param>
    ''' <param name="deviceType"></param>
    ''' <param name="userType"></param>
    ''' <remarks></remarks>
    Public Sub SendAppUdpSubCmd(ByVal subCmd As EnumAppUdpSubCmd, ByVal tid As String, _
                                ByVal deviceType As EnumAccessDeviceType, userType As EnumClientUserType, ByVal content As String)
        ' The body is a 2-byte subcommand followed by the ASCII content, with no separate length;
        ' content "AB" gives 4 bytes. The frame goes through SendCommandToTer, so it is stored
        ' under its serial number.
        Try


            Dim contentByte As Byte() = System.Text.Encoding.ASCII.GetBytes(content)
            Dim sndByte As Byte(), i As Integer
            ReDim sndByte(2 + contentByte.Length - 1)

            i = 0
            Dim tempByte As Byte() = ConvertShortToArray(subCmd)
            Array.Copy(tempByte, 0, sndByte, i, tempByte.Length)

            i += 2
            Array.Copy(contentByte, 0, sndByte, i, contentByte.Length)

            SendCommandToTer(EnumAppUdpCmd.下发命令信息, sndByte, tid, deviceType, userType)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendAppUdpSubCmd")
        End Try
    End Sub

    Public Sub SendTransData(ByVal tid As String, _
                               deviceType As EnumAccessDeviceType, userType As EnumClientUserType, ByVal transEntireData As Byte())
        Try
            ' transEntireData is used as the body unchanged, so a body captured by RecDataTrans
            ' goes out to tid under the forward command. It is stored like any SendCommandToTer
            ' frame.
            SendCommandToTer(EnumAppUdpCmd.转发数据转发, transEntireData, tid, deviceType, userType)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendTransdata")
        End Try
    End Sub
    ''' <summary>
    ''' 主动发送通知给指定用户，有人叫车
    ''' </summary>
    ''' <param name="tidList"></param>
    ''' <remarks></remarks>
    Public Sub SendCallMsgToDriver(ByVal tidList As List(Of String), ByVal tcm As ClassTaxiCallMsg, ByVal callInfoBytes As Byte(), _
                                   ByVal callIndex As UInt16)

        Try
            ' Appends the 2-byte call index to the call info. Array.Resize gives this method a
            ' new, longer array, so the caller's array keeps its length. Each tid gets its own
            ' frame and serial number through SendCommandToTer, with the device type taken from
            ' tcm.callSrc. The ids are logged as one comma-joined line.
            Dim callIndexB As Byte() = ConvertShortToArray(callIndex)

            Dim oriLen As Integer = callInfoBytes.Length
            Array.Resize(callInfoBytes, callInfoBytes.Length + 2)
            Array.Copy(callIndexB, 0, callInfoBytes, oriLen, callIndexB.Length)

            Dim terNo As New System.Text.StringBuilder
            For Each tNo In tidList
                SendCommandToTer(EnumAppUdpCmd.通知司机有乘客叫车, callInfoBytes, tNo, CType(tcm.callSrc, EnumAccessDeviceType), EnumClientUserType.汇联出租车)
                terNo.Append("," + tNo)
            Next
            My.Application.Log.WriteEntry(String.Format("给司机发送信息" + terNo.ToString))

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCallMsgToDriver")
        End Try

    End Sub

    ''' <summary>
    ''' Builds a length-prefixed string: 2 bytes holding the byte count from ConvertStringToArray,
    ''' then those bytes. A 5-byte string gives 7 bytes.
    ''' </summary>
    Public Function GetSendMsgBytes(ByVal content As String) As Byte()


        Dim contentByte As Byte() = ConvertStringToArray(content)
        Dim sndByte As Byte(), i As Integer
        ReDim sndByte(2 + contentByte.Length - 1)

        i = 0
        Dim tempByte As Byte() = ConvertShortToArray(contentByte.Length)
        Array.Copy(tempByte, 0, sndByte, i, tempByte.Length)

        i += tempByte.Length
        Array.Copy(contentByte, 0, sndByte, i, contentByte.Length)
        Return sndByte
    End Function
    ''' <summary>
    ''' Builds three length-prefixed fields in the order phone, departure, destination, each a
    ''' 2-byte count followed by its bytes. Sizes of 11, 8 and 6 give 2+11+2+8+2+6 = 31 bytes.
    ''' </summary>
    Public Function GetPassengerVoiceCallMsgBytes(ByVal phone As String, ByVal depAddr As String,
                                                  destAddr As String) As Byte()
        Dim depAddrByte As Byte() = ConvertStringToArray(depAddr)
        Dim destAddrBytes As Byte() = ConvertStringToArray(destAddr)

        Dim phoneB As Byte() = ConvertStringToArray(phone)
        Dim sndByte As Byte(), i As Integer
        ReDim sndByte(2 + phoneB.Length + 2 + depAddrByte.Length + 2 + destAddrBytes.Length - 1)

        i = 0
        Dim tempByte As Byte() = ConvertShortToArray(phoneB.Length)
        Array.Copy(tempByte, 0, sndByte, i, tempByte.Length)

        i += tempByte.Length
        Array.Copy(phoneB, 0, sndByte, i, phoneB.Length)

        i += phoneB.Length
        tempByte = ConvertShortToArray(depAddrByte.Length)
        Array.Copy(tempByte, 0, sndByte, i, tempByte.Length)

        '出发地
        i += tempByte.Length
        Array.Copy(depAddrByte, 0, sndByte, i, depAddrByte.Length)

        i += depAddrByte.Length
        tempByte = ConvertShortToArray(destAddrBytes.Length)
        Array.Copy(tempByte, 0, sndByte, i, tempByte.Length)

        i += tempByte.Length
        Array.Copy(destAddrBytes, 0, sndByte, i, destAddrBytes.Length)

        i += destAddrBytes.Length

        Return sndByte
    End Function
#End Region

#Region "发指令到终端"


    ''' <summary>
    ''' Frames leave this class only through this event: handlers transmit sendBytes to ip and port.
    ''' Every raise passes the same frame as sender too.
    ''' </summary>
    Public Event NeedSendToTerminal(sender As Object, ip As String, port As Integer, sendBytes As Byte())
    ''' <summary>
    ''' Queued send. The frame is stored under tid and its serial number, and it is raised only if
    ''' tm returns an entry for tid. A terminal tm does not know gets nothing now; the stored frame
    ''' goes out when that terminal next sends any packet. A serial number already in the terminal's
    ''' table keeps its older frame.
    ''' </summary>
    Public Sub SendCommandToTer(ByVal cmd As EnumAppUdpCmd, ByVal content As Byte(), ByVal tid As String,
                                ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType)
        Try


            Dim sendSerialNo As UInt16
            Dim tByte As Byte() = Escape(tid, content, cmd, clientType, userType, sendSerialNo)


            If sendCmdList.ContainsKey(tid) Then
                Dim hs As Hashtable = sendCmdList(tid)
                If Not hs.ContainsKey(sendSerialNo) Then
                    hs.Add(sendSerialNo, tByte)
                End If
            Else
                ' The first frame for a terminal creates its own table, keyed by serial number.
                Dim hs As Hashtable = Hashtable.Synchronized(New Hashtable)
                hs.Add(sendSerialNo, tByte)
                sendCmdList.Add(tid, hs)
            End If


            '-----------该方法的调用放在udp层处------------------
            Dim tl As ClassTerminalLoginInfo = tm.IsContainsTerminal(tid)
            If tl IsNot Nothing Then
                RaiseEvent NeedSendToTerminal(tByte, tl.tIP, tl.tPort, tByte)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandToTer")
        End Try
    End Sub

    Public Sub SaveCmdHash()
        ' Writes the whole pending table to cmdHashFile, replacing any earlier file.
        SaveMemFileFromHashtable(cmdHashFile, sendCmdList, "SaveCmdHash", IO.FileMode.Create)
    End Sub
    Public Sub ReadCmdHash()
        ' Replaces the pending table with the file's contents. A Nothing result keeps the current
        ' table.
        Dim hs As Hashtable = ReadMemFile2Hashtable(cmdHashFile)
        If hs IsNot Nothing Then
            sendCmdList = hs
        End If

    End Sub
    ''' <summary>
    ''' Drops one stored frame. For an unknown tid the Hashtable indexer gives Nothing and the
    ''' method does nothing; an unknown serial number is ignored. The key is a UInt16 to match the
    ''' keys SendCommandToTer adds.
    ''' </summary>
    Public Sub RemoveCmdBySerialNo(ByVal tid As String, ackSerialNo As UInt16)
        Dim hs As Hashtable = sendCmdList(tid)
        If hs IsNot Nothing Then
            If hs.ContainsKey(ackSerialNo) Then
                hs.Remove(ackSerialNo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 下发命令给手机设备
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Escape(ByVal tid As String, ByVal content As Byte(), ByVal cmd As EnumAppUdpCmd,
                            ByVal deviceType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByRef sendSerialNo As UInt16) As Byte()

        ' Frame layout: head 2, serial 2, command 1, user type 1, device type 1, tid length 1, tid
        ' in ASCII, content length 2, content, one zero byte, end 2. The total length is tid +
        ' content + 13, so a 15-character tid and a 3-byte body give 31. Each call takes a new
        ' number from GetSerialNo and returns it through sendSerialNo.
        Dim tidByte As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(tid)
        Dim totalSendByte As Byte()
        ReDim totalSendByte(5 + tidByte.Length + 2 + 1 + 2 + content.Length + 1 + 2 - 1)
        Dim i As Integer = 0


        Dim byteSerialNo As Byte() = New Byte() {}
        '----帧头
        Array.Copy(headBytes, 0, totalSendByte, i, headBytes.Length)
        i += headBytes.Length
        '----序列号
        sendSerialNo = GetSerialNo()
        byteSerialNo = ConvertShortToArray(sendSerialNo)

        Array.Copy(byteSerialNo, 0, totalSendByte, i, byteSerialNo.Length)


        i += byteSerialNo.Length

        '----命令
        totalSendByte(i) = cmd


        i += 1
        totalSendByte(i) = CType(userType, Byte)

        i += 1
        totalSendByte(i) = CType(deviceType, Byte)

        i += 1
        ' The tid length is stored in one byte, so a tid longer than 255 characters makes CType
        ' throw.
        totalSendByte(i) = CType(tidByte.Length, Byte)

        i += 1
        Array.Copy(tidByte, 0, totalSendByte, i, tidByte.Length)


        i += tidByte.Length
        ' The content length is written as a UInt16, so a body longer than 65535 bytes overflows
        ' the conversion.
        byteSerialNo = ConvertShortToArray(CType(content.Length, UInt16))
        Array.Copy(byteSerialNo, 0, totalSendByte, i, byteSerialNo.Length)


        i += byteSerialNo.Length
        Array.Copy(content, 0, totalSendByte, i, content.Length)

        i += content.Length

        ' Skips one byte, left at 0 by ReDim, between the content and the end marks. The data
        ' forwarding case in the receive handler drops it along with the tail.
        i += 1
        Array.Copy(endBytes, 0, totalSendByte, i, endBytes.Length)


        Return totalSendByte
    End Function

    ''' <summary>
    ''' The body holds the ack serial 2, the result 1, a path length byte and the path bytes; upper
    ''' bound 3+n gives 4+n bytes. A path over 255 bytes overflows the length byte, the exception is
    ''' logged and nothing is sent. The frame goes straight to ip and port and is not stored.
    ''' </summary>
    Public Sub SendCommandMultiMediaAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, _
                                    ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType,
                                    userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult, ByVal ackSerialNo As UInt16,
                                             ByVal multiMediaDir As String)

        Try


            Dim sendByte As Byte()
            Dim multiMediaDirB As Byte() = ConvertStringToArray(multiMediaDir)

            ReDim sendByte(3 + multiMediaDirB.Length)

            Dim i As Integer = 0
            Dim tempByte As Byte()

            '----序列号 u16 00-01
            tempByte = ConvertShortToArray(ackSerialNo)
            Array.Copy(tempByte, 0, sendByte, i, tempByte.Length)

            '----叫车是否成功 1位u8
            i += tempByte.Length
            sendByte(i) = result


            i += 1
            sendByte(i) = multiMediaDirB.Length


            i += 1
            Array.Copy(multiMediaDirB, 0, sendByte, i, multiMediaDirB.Length)

            Dim sendSerialNo As UInt16
            Dim tByte As Byte() = Escape(tid, sendByte, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(tByte, ip, port, tByte)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandMultiMediaAckToTer")
        End Try
    End Sub
    ''' <summary>
    ''' The body holds the ack serial 2, the result 1, the call index 2, a reason length byte and
    ''' the reason bytes; an empty reason gives 6 bytes. The frame goes directly to the address and
    ''' is not stored for resend.
    ''' </summary>
    Public Sub SendCommandCallMsgAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String,
                         ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType,
                         userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult,
                         ByVal ackSerialNo As UInt16, ByVal failReason As String, ByVal callIndex As UInt16)

        Try


            Dim sendByte As Byte()
            Dim failReasonB As Byte() = ConvertStringToArray(failReason)

            ReDim sendByte(6 + failReasonB.Length - 1)

            Dim i As Integer = 0
            Dim tempByte As Byte()

            '----序列号 u16 00-01
            tempByte = ConvertShortToArray(ackSerialNo)
            Array.Copy(tempByte, 0, sendByte, i, tempByte.Length)

            '----叫车是否成功 1位u8
            i += tempByte.Length
            sendByte(i) = result

            i += 1
            tempByte = ConvertShortToArray(callIndex)
            Array.Copy(tempByte, 0, sendByte, i, tempByte.Length)

            '失败原因
            i += tempByte.Length
            sendByte(i) = CType(failReasonB.Length, Byte)


            i += 1
            Array.Copy(failReasonB, 0, sendByte, i, failReasonB.Length)

            Dim sendSerialNo As UInt16
            Dim tByte As Byte() = Escape(tid, sendByte, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(tByte, ip, port, tByte)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandCallMsgAckToTer")
        End Try
    End Sub

    ''' <summary>
    ''' Sends content as the body unchanged, straight to the given address, without storing the
    ''' frame.
    ''' </summary>
    Public Sub SendCommandAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, _
                        ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType,
                        userType As EnumClientUserType, ByVal content As Byte(),
                                   ByVal ackSerialNo As UInt16)
        Try


            Dim sendSerialNo As UInt16
            Dim tByte As Byte() = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(tByte, ip, port, tByte)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandAckToTer")
        End Try
    End Sub

    ''' <summary>
    ''' The body holds the operation state 1, an operator length byte, the operator, the 4-byte
    ''' group id, a name length byte and the name. The frame is sent to the given address and not
    ''' stored.
    ''' </summary>
    Public Sub SendTempGroupChangeToTer(ByVal ip As String, _
                       ByVal port As Integer, ByVal tid As String, clientType As EnumAccessDeviceType,
                       userType As EnumClientUserType, ByVal oprMan As String, ByVal tempGroupId As Integer, tempGroupName As String,
                                            ByVal oprState As EnumDatabaseOprState)
        Try


            Dim content As Byte()
            Dim oprManB As Byte() = ConvertStringToArray(oprMan)
            Dim tempGroupNameB As Byte() = ConvertStringToArray(tempGroupName)
            ReDim content(2 + oprManB.Length + 4 + 1 + tempGroupNameB.Length - 1)
            Dim i As Integer = 0
            content(i) = oprState
            i += 1
            content(i) = oprManB.Length
            i += 1
            Array.Copy(oprManB, 0, content, i, oprManB.Length)

            i += oprManB.Length
            Dim byteGroupId As Byte() = ConvertInt32ToArray(tempGroupId)
            Array.Copy(byteGroupId, 0, content, i, byteGroupId.Length)
            i += byteGroupId.Length
            content(i) = tempGroupNameB.Length
            i += 1
            Array.Copy(tempGroupNameB, 0, content, i, tempGroupNameB.Length)
            Dim sendSerialNo As UInt16
            Dim tByte As Byte() = Escape(tid, content, EnumAppUdpCmd.临时分组变化通知, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(tByte, ip, port, tByte)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendTempGroupChangeToTer")
        End Try
    End Sub


    ''' <summary>
    ''' 服务器给客户端发送应答信息
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="tid"></param>
    ''' <remarks>只要携带result信息就行啦</remarks>
    Public Sub SendCommandAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, _
                        ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType,
                        userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult,
                                   ByVal ackSerialNo As UInt16)
        Try


            Dim sendByte As Byte()
            ' 3-byte body: the client's serial number being acknowledged, then the result byte. It
            ' is sent directly to the address and not stored.
            ReDim sendByte(2)

            Dim i As Integer = 0
            Dim tempByte As Byte()

            '----序列号 u16 00-01
            tempByte = ConvertShortToArray(ackSerialNo)
            Array.Copy(tempByte, 0, sendByte, i, tempByte.Length)

            '----叫车是否成功 1位u8
            i += tempByte.Length
            sendByte(i) = result

            Dim sendSerialNo As UInt16
            Dim tByte As Byte() = Escape(tid, sendByte, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(tByte, ip, port, tByte)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandAckToTer")
        End Try
    End Sub
    ''' <summary>
    ''' Works like SendCommandToTer, but the frame is not stored. Nothing goes out for a terminal tm
    ''' does not know, and no later resend follows.
    ''' </summary>
    Public Sub SendCommandToTerDirect(ByVal cmd As EnumAppUdpCmd, ByVal content As Byte(), ByVal tid As String,
                                ByVal clientType As EnumAccessDeviceType,
                                    userType As EnumClientUserType)

        Try


            '-----------该方法的调用放在udp层处------------------
            Dim tl As ClassTerminalLoginInfo = tm.IsContainsTerminal(tid)
            If tl IsNot Nothing Then
                Dim sendSerialNo As UInt16
                Dim tByte As Byte() = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
                RaiseEvent NeedSendToTerminal(tByte, tl.tIP, tl.tPort, tByte)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandToTerDirect")
        End Try

    End Sub
    ''' <summary>
    ''' Sends to the given address with no tm lookup and no storing.
    ''' </summary>
    Public Sub SendCommandToTerDirect(ByVal cmd As EnumAppUdpCmd, ByVal content As Byte(), ByVal ip As String, _
                                      ByVal port As Integer, ByVal tid As String,
                                ByVal clientType As EnumAccessDeviceType,
                                    userType As EnumClientUserType)

        Try


            Dim sendSerialNo As UInt16
            Dim tByte As Byte() = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(tByte, ip, port, tByte)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendCommandToTerDirect")
        End Try
    End Sub


#End Region


    '---------------------------------------------------------
    '-
    '- 事件Log对应的事件函数
    '-
    '---------------------------------------------------------
    Private Sub packetManager_RecEntirePacketLog(ByVal sender As Object, ByVal entirePakcet As Array, ByVal isWriteLog As Boolean) Handles packetManager.RecEntirePacketLog
        ' Logs a hex dump of a rejected packet, but only when packetManager passes the flag as
        ' True.
        If (isWriteLog = True) Then
            My.Application.Log.WriteEntry(String.Format("收到错误的数据包：{0}", BitConverter.ToString(entirePakcet)))
        End If
    End Sub

End Class
