' Builds and parses the binary message bodies exchanged between an upper and a lower platform over
' TITCP links. Every send method writes fixed-width fields into a byte array, moving an idx cursor
' forward after each field. It then hands the array, a DataType code and SendUpSerialNo to the
' ClassSendMsgToUpPlatForm instance that the constructor creates. Vehicle-scoped families (EXG,
' warn, ctrl, base) wrap their sub body in a shared 28-byte header: a 21-byte plate, a colour
' byte, a 2-byte sub type and a 4-byte sub length. The matching Batch_Slave_Rec methods strip that
' header so that a second method can decode the sub body. A Timers.Timer started by SetProperty
' sends a link-test request on every tick, and each method catches and logs its own exceptions, so
' callers get a default or partly filled result instead of an exception.
Imports WindowsControlLibrary.GBPlatform
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Net.Sockets
Imports System.Timers
Imports System.Threading
Imports System.Threading.Thread
Imports WindowsControlLibrary.GBPlatform.ClassGBMsgDefineUpPlatForm


Namespace GBPlatform
Public Class ClassUPFLinkManager
    ''' <summary>
    ''' Backing field for SendUpSerialNo. Every send in this class passes the property's current
    ''' value to BatchSendMsg, and nothing here changes it apart from the setter, so whoever owns
    ''' the instance decides how it advances.
    ''' </summary>
    Private sendUpSerialNoValue As UInteger
    Property SendUpSerialNo() As UInteger
        Get
            Return sendUpSerialNoValue
        End Get
        Set(ByVal value As UInteger)
            sendUpSerialNoValue = value
        End Set
    End Property
    ''' <summary>
    ''' CenterID is read here only by the constructor when it builds smtup; because the value is a
    ''' UInteger copied at that moment, later assignments to the property do not reach the existing
    ''' sender.
    ''' </summary>
    Private centerIDValue As UInteger
    Property CenterID() As UInteger
        Get
            Return centerIDValue
        End Get
        Set(ByVal value As UInteger)
            centerIDValue = value
        End Set
    End Property
    ''' <summary>
    ''' Ekey follows the same rule as CenterID: smtup gets the value once in the constructor, and
    ''' setting the property afterwards does not alter the sender already created.
    ''' </summary>
    Private ekeyValue As UInteger
    Property Ekey() As UInteger
        Get
            Return ekeyValue
        End Get
        Set(ByVal value As UInteger)
            ekeyValue = value
        End Set
    End Property
    ''' <summary>
    ''' The properties are assigned before smtup is built so that the sender receives the
    ''' constructor arguments. Every Batch_Send method dereferences smtup, so the object is not
    ''' usable for sending until this has run.
    ''' </summary>
    Sub New(ByVal myCenterID As UInteger, ByVal myEKey As UInteger)
        CenterID = myCenterID
        Ekey = myEKey
        ''实例化
        smtup = New ClassSendMsgToUpPlatForm(CenterID, Ekey)
    End Sub
    ''' <summary>
    ''' The single sender shared by all outgoing messages. It is created once per manager, so all
    ''' traffic from one instance uses the same centre ID and key.
    ''' </summary>
    Private smtup As ClassSendMsgToUpPlatForm



    ''' <summary>
    ''' 上级平台向下级平台发起主链路连接请求 登入
    ''' </summary>
    Sub Batch_Send_UP_Connect_Req(ByVal userID As UInteger, _
                                  ByVal pwd As String, _
                                  ByVal down_Link_IP As String, _
                                  ByVal down_Link_Port As UInt16, _
                                  ByVal ITCP As TITCP)
        '---------------------------------------------------------------------
        Try
            ' The upper bound 45 gives 46 bytes, which is exactly userID (4) + password (8) + IP
            ' (32) + port (2); idx moves 0 → 4 → 12 → 44 → 46 and fills the array with no slack.
            Dim msgPLatFormBody(45) As Byte
            Dim tmparay() As Byte
            Dim idx As Integer = 0

            ' The same pattern repeats throughout the file: convert a field, copy it at idx, then
            ' advance idx by the converted length. Field order in the code is therefore the wire
            ' order, and changing a width means changing the array size too.
            tmparay = ConvertInt32ToArray(userID)
            Array.Copy(tmparay, 0, msgPLatFormBody, idx, tmparay.Length)
            idx += tmparay.Length
            '用户密码
            tmparay = ConvertStringToArray(pwd, 8)
            Array.Copy(tmparay, 0, msgPLatFormBody, idx, tmparay.Length)
            idx += tmparay.Length
            '下级平台提供对外链路服务的ip
            tmparay = ConvertStringToArray(down_Link_IP, 32)
            Array.Copy(tmparay, 0, msgPLatFormBody, idx, tmparay.Length)
            idx += tmparay.Length
            '下级平台提供对外链路服务的tcp端口
            tmparay = ConvertShortToArray(down_Link_Port)
            Array.Copy(tmparay, 0, msgPLatFormBody, idx, tmparay.Length)
            idx += tmparay.Length
            '-----
            smtup.BatchSendMsg(DataType.UP_CONNECT_REQ, msgPLatFormBody, ITCP, SendUpSerialNo)

        Catch ex As Exception
            ' Exceptions are logged and swallowed here, as in every method of this class, so a
            ' failed build or send gives the caller no signal beyond the log entry.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_UP_Connect_Req")
        End Try
    End Sub
    Sub Batch_Send_Up_Disconnect_Req(ByVal userID As UInteger, ByVal pwd As String, ByVal itcp As TITCP)
        Try
            ' 12 bytes: the 4-byte userID followed by the 8-byte password, the same first two
            ' fields as the connect request.
            Dim msgPLatFormBody(11) As Byte
            Dim tmparay() As Byte
            Dim idx As Integer = 0

            tmparay = ConvertInt32ToArray(userID)
            Array.Copy(tmparay, 0, msgPLatFormBody, idx, tmparay.Length)
            idx += tmparay.Length
            '用户密码
            tmparay = ConvertStringToArray(pwd, 8)
            Array.Copy(tmparay, 0, msgPLatFormBody, idx, tmparay.Length)
            idx += tmparay.Length

            smtup.BatchSendMsg(DataType.UP_DISCONNECT_REQ, msgPLatFormBody, itcp, SendUpSerialNo)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Disconnect_Req")
        End Try

    End Sub
    ''' <summary>
    ''' WithEvents lets myTimerValue_Elapsed attach with Handles. The timer does nothing until
    ''' SetProperty starts it, and because AutoReset keeps its default it then fires repeatedly.
    ''' </summary>
    Private WithEvents myTimerValue As New Timers.Timer
    ''' <summary>
    ''' The connection used by timer ticks. It starts as a locally created instance and is replaced
    ''' by whatever SetProperty receives.
    ''' </summary>
    Private TITCP As New TITCP("ClassUpFlinkManager")

    ''' <summary>
    ''' 定时发送心跳包
    ''' </summary>
    Public Sub SetProperty(ByVal TITCP As TITCP)
        Try
            Me.TITCP = TITCP
            With myTimerValue
                .Interval = 10000
                .Enabled = True
                .Start()
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRecMsgClient_New")
        End Try
    End Sub

    ''' <summary>
    ''' Same as the other overload, but the interval is given in milliseconds. Timer.Interval
    ''' rejects zero or negative values with an ArgumentException; that is caught and logged before
    ''' Start runs.
    ''' </summary>
    Public Sub SetProperty(ByVal TITCP As TITCP, ByVal interval As Integer)
        Try
            Me.TITCP = TITCP
            With myTimerValue
                .Interval = interval
                .Enabled = True
                .Start()
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRecMsgClient_New")
        End Try
    End Sub

    ''' <summary>
    ''' With no SynchronizingObject set, System.Timers.Timer raises Elapsed on a thread-pool thread.
    ''' Sends from here can therefore overlap with calls that other threads make on the same TITCP
    ''' and smtup.
    ''' </summary>
    Private Sub myTimerValue_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimerValue.Elapsed
        Batch_Send_Up_Linktest_Req(Me.TITCP)
    End Sub
    ''' <summary>
    ''' 上级平台向下级平台发起的链路保持请求
    ''' </summary>
    Public Sub Batch_Send_Up_Linktest_Req(ByVal itcp As TITCP)
        Try
            ' A one-element array shrunk to length zero gives an empty body, so the link test is
            ' carried only by the frame BatchSendMsg builds around it. The same two-step idiom
            ' appears wherever an empty body is sent.
            Dim msgPLatFormBody(0) As Byte
            Array.Resize(msgPLatFormBody, 0)
            smtup.BatchSendMsg(DataType.UP_LINKTEST_REQ, msgPLatFormBody, itcp, SendUpSerialNo)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Linktest_Req")
        End Try
    End Sub
    ''' <summary>
    ''' 下级平台向上级平台发起的链路保持应答
    ''' </summary>
    Public Sub Batch_Rec_Up_LinkTest_Rsp(ByVal mc As MsgContentPlatform)
        Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Rec_Up_LinkTest_Rsp")
        End Try
    End Sub
    ''' <summary>
    ''' Byte-backed with implicit values 0 and 1. The chosen member becomes the single body byte of
    ''' the disconnect inform.
    ''' </summary>
    Enum EnumUPDisConnectInform As Byte
        主链路断开
        其它原因
    End Enum
    ''' <summary>
    ''' 下级平台向上级平台主动发起通知
    ''' </summary>
    Public Sub Batch_Slave_Send_up_Disconnect_inform(ByVal itcp As TITCP, ByVal disconnectReason As EnumUPDisConnectInform)
        Try
            ' The body is exactly one byte holding the reason's value, for example 其它原因 → 1.
            Dim msgPLatFormBody(0) As Byte
            msgPLatFormBody(0) = disconnectReason
            smtup.BatchSendMsg(DataType.UP_DISCONNECT_INFOR, msgPLatFormBody, itcp, SendUpSerialNo)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Send_up_Disconnect_inform")
        End Try
    End Sub

    ''' <summary>
    ''' Values 0 and 1. The close-link inform sends one of them as its only body byte, and
    ''' Batch_Rec_Down_CloseLink_Inform reads the same enum back for logging.
    ''' </summary>
    Enum EnumUpCloseLinkeInfom As Byte
        网关重启
        其它原因
    End Enum
    ''' <summary>
    ''' 下级平台向上级平台主动发起通知 即将断开连接并退出
    ''' </summary>
    Public Sub Batch_Slave_Send_UP_CloseLink_Inform(ByVal itcp As TITCP, ByVal closeReason As EnumUpCloseLinkeInfom)
        Try
            ' A one-byte body carrying closeReason's numeric value.
            Dim msgPLatFormBody(0) As Byte
            msgPLatFormBody(0) = closeReason
            smtup.BatchSendMsg(DataType.UP_CLOSELINK_INFORM, msgPLatFormBody, itcp, SendUpSerialNo)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Send_UP_CloseLink_Inform")
        End Try
    End Sub
    ''' <summary>
    ''' 下级平台接收上级平台的主链路连接请求
    ''' </summary>
    Public Enum EnumDownConnectRsp As Byte
        成功
        VERIFYCODE错误
        资源紧张稍后再连接或已占用
        其他
    End Enum
    ''' <summary>
    ''' Reads a 4-byte code from offset 0 of the body and compares it with oriVerifyCode. It replies
    ''' DOWN_CONNECT_RSP with 成功 or VERIFYCODE错误 and returns that same value, so the reply and the
    ''' return value always agree. On an exception it returns 其他, with no reply sent unless the
    ''' failure came after sending.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_Connect_Req(ByVal mc As MsgContentPlatform, ByVal oriVerifyCode As UInteger, ByVal slaveItcp As TITCP) As EnumDownConnectRsp
        Try
            Dim verifyCode As UInteger = GetDWordFromByte(mc.Msgbody, 0)
            If verifyCode = oriVerifyCode Then
                Batch_Slave_Send_Down_Connect_Rsp(slaveItcp, EnumDownConnectRsp.成功)
                Return EnumDownConnectRsp.成功
            Else
                Batch_Slave_Send_Down_Connect_Rsp(slaveItcp, EnumDownConnectRsp.VERIFYCODE错误)
                Return EnumDownConnectRsp.VERIFYCODE错误
            End If


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Connect_Req")
        End Try
        ' Reached only through the catch path, because both branches of the If return.
        Return EnumDownConnectRsp.其他
    End Function
    Public Sub Batch_Slave_Send_Down_Connect_Rsp(ByVal slaveItcp As TITCP, ByVal connectResult As EnumDownConnectRsp)
        '---------------------------------
        Try
            ' A one-byte body holding connectResult, for example VERIFYCODE错误 → 1.
            Dim msgPLatFormBody(0) As Byte
            msgPLatFormBody(0) = connectResult
            smtup.BatchSendMsg(DataType.DOWN_CONNECT_RSP, msgPLatFormBody, slaveItcp, SendUpSerialNo)


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Send_Down_Connect_Rsp")
        End Try
    End Sub
    ''' <summary>
    ''' 下级平台接收上级平台的主链路退出请求
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_Disconnect_Req(ByVal mc As MsgContentPlatform, ByVal slaveITcp As TITCP, ByVal oriVerifyCode As UInteger) As Boolean
        Try
            Dim verifyCode As UInteger = GetDWordFromByte(mc.Msgbody, 0)
            If verifyCode = oriVerifyCode Then
                Dim msgPlatFormBody(0) As Byte
                Array.Resize(msgPlatFormBody, 0)

                smtup.BatchSendMsg(DataType.DOWN_DISCONNECT_RSP, msgPlatFormBody, slaveITcp, SendUpSerialNo)
                Return True
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Disconnect_Req")
        End Try
    End Function
    ''' <summary>
    ''' 下级平台接收上级平台的链路保持请求
    ''' </summary>
    Public Sub Batch_Slave_Rec_Down_LinkTest_Req(ByVal mc As MsgContentPlatform, ByVal slaveItcp As TITCP)
        ' Answers a link-test request with an empty DOWN_LINKTEST_RSP. The request body in mc is
        ' not read.
        Try
            Dim msgPLatFormBody(0) As Byte
            Array.Resize(msgPLatFormBody, 0)

            smtup.BatchSendMsg(DataType.DOWN_LINKTEST_RSP, msgPLatFormBody, slaveItcp, SendUpSerialNo)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_LinkTest_Req")
        End Try
    End Sub
    ''' <summary>
    ''' 下级平台接收上级平台的主链路断开通知
    ''' </summary>
    Enum EnumDownDisconnectInform As Byte
        无法连接下级平台指定的服务IP和端口
        上级平台客户端与下级平台服务端断开
        其它原因
    End Enum
    ''' <summary>
    ''' Casts the first body byte to EnumDownDisconnectInform (0 to 2) and logs the member name at
    ''' Information level. If the body is empty the exception is logged and the Function returns its
    ''' default of 0, the first member.
    ''' </summary>
    Public Function Batch_Rec_Down_Disconnect_Inform(ByVal mc As MsgContentPlatform) As EnumDownDisconnectInform
        Try
            Dim result As EnumDownDisconnectInform = CByte(mc.Msgbody(0))
            My.Application.Log.WriteEntry(System.Enum.GetName(GetType(EnumDownDisconnectInform), result), TraceEventType.Information)
            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Rec_Down_Disconnect_Inform")
        End Try
    End Function
    ''' <summary>
    ''' 下级平台接收上级平台的通知断开并退出
    ''' </summary>
    Public Sub Batch_Rec_Down_CloseLink_Inform(ByVal mc As MsgContentPlatform, ByVal mainITCP As TITCP, ByVal slaveITCP As TITCP)
        Try
            ' Decoded with EnumUpCloseLinkeInfom, the enum the close-link sender writes, and used
            ' only for the log entry.
            Dim result As EnumUpCloseLinkeInfom = CByte(mc.Msgbody(0))
            My.Application.Log.WriteEntry(System.Enum.GetName(GetType(EnumUpCloseLinkeInfom), result), TraceEventType.Information)
            '-------------
            mainITCP.Close()
            slaveITCP.Close()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Rec_Down_CloseLink_Inform")
        End Try
    End Sub

    '---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------上级平台
    ''' <summary>
    ''' 上级平台接收下级平台的主链路退出应答
    ''' </summary>
    Public Sub Batch_Rec_Up_Disconnect_Rsp(ByVal mc As MsgContentPlatform, ByVal itcp As TITCP, ByVal listener As TITCP)
        ' mc is not read. Receiving the response is itself the trigger to close the connection and
        ' then the listener, in that order.
        Try
            '如果收到了，则断开连接
            itcp.Close()
            listener.Close()

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Rec_Up_Disconnect_Rsp")
        End Try
    End Sub
    '------
    Enum EnumLinkConnectStatus As Byte
        成功
        IP地址不正确
        接入码不正确
        用户没有注册
        密码错误
        资源紧张_稍后再连接或已占用
        其它
    End Enum
    ''' <summary>
    ''' Body layout: byte 0 is the status and bytes 1 to 4 are a verify code, returned through the
    ''' ByRef argument. A 5-byte body with a first byte of 0 yields 成功 plus the code; a shorter body
    ''' goes to the catch, which returns 其它.
    ''' </summary>
    Public Function Batch_Rec_UP_CONNECT_RSP(ByVal mc As MsgContentPlatform, ByRef verifyCode As UInt32) As EnumLinkConnectStatus
        Try
            Dim result As EnumLinkConnectStatus = CByte(mc.Msgbody(0))
            verifyCode = GetDWordFromByte(mc.Msgbody, 1)

            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Rec_UP_CONNECT_RSP")
        End Try
        Return EnumLinkConnectStatus.其它
    End Function
    ''' <summary>
    ''' 下级平台接收上级平台发送的实时上传车辆定位信息
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_Total_Recv_Back_Msg(ByVal mc As MsgContentPlatform) As String
        Try
            Dim idx As Integer = 0
            Dim count As UInteger = GetDWordFromByte(mc.Msgbody, idx)
            idx += 4
            Dim startDate As DateTime = GetDateFromUtc(GetLongFromByte(mc.Msgbody, idx))
            idx += 8
            Dim endDate As DateTime = GetDateFromUtc(GetLongFromByte(mc.Msgbody, idx))
            Dim sresult As String = String.Format("从{1}到{2}共收到车辆定位信息{0}条", count, startDate, endDate)
            My.Application.Log.WriteEntry(sresult)
            Return sresult

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Total_Recv_Back_Msg")
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' 上级平台向下级平台发送车辆定位信息交换补报消息
    ''' </summary>
    Private Sub Batch_Send_Up_EXG_Msg(ByVal vno As String, _
                                      ByVal vehicle_color As EnumCarColor, _
                                      ByVal subDataType As SubDataType, _
                                      ByVal subDataBody() As Byte, _
                                      ByVal itcp As TITCP)
        Try
            ' 28 header bytes (21 plate + 1 colour + 2 sub type + 4 sub length) plus the sub body.
            ' A 36-byte GNSS record, for example, gives an upper bound of 63 and a 64-byte array.
            Dim msgPlatFormBody(28 + subDataBody.Length - 1) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0

            'code vehicle_no
            tmparray = ConvertStringToArray(vno, 21)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            'code vehicle_color
            msgPlatFormBody(idx) = vehicle_color
            idx += 1
            'code DATA_TYPE
            tmparray = ConvertShortToArray(subDataType)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            'code dataLen
            tmparray = ConvertInt32ToArray(subDataBody.Length)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length

            tmparray = subDataBody
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length

            smtup.BatchSendMsg(DataType.UP_EXG_MSG, msgPlatFormBody, itcp, SendUpSerialNo)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_EXG_Msg")
        End Try
    End Sub
    '-----------------------------------------------------------------------------------
    Public Sub Batch_Send_Up_Exg_Msg_Register(ByVal vno As String, _
                                            ByVal carColor As EnumCarColor, _
                                            ByVal itcp As TITCP, _
                                            ByVal platFormID As String, _
                                            ByVal producerID As String, _
                                            ByVal terminalModel As String, _
                                            ByVal terminalid As String, _
                                            ByVal simCard As String, _
                                            ByVal pcode As String)
        Try
            ' 61 bytes = platform ID (11) + producer ID (11) + terminal model (20) + terminal ID
            ' (7) + SIM (12), all of it the sub body of UP_EXG_MSG_REGISTER.
            Dim MSG(60) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            'FirmDM 
            tmparray = ConvertStringToArray(pcode & platFormID, 11)
            Array.Copy(tmparray, 0, MSG, idx, tmparray.Length)
            idx += tmparray.Length
            'Producers
            tmparray = ConvertStringToArray(pcode & producerID, 11)
            Array.Copy(tmparray, 0, MSG, idx, tmparray.Length)
            idx += tmparray.Length
            'Terminal Model 
            tmparray = ConvertStringToArray(terminalModel, 20)
            Array.Copy(tmparray, 0, MSG, idx, tmparray.Length)
            idx += tmparray.Length
            'Terminal ID 
            tmparray = ConvertStringToArray(terminalid, 7)
            Array.Copy(tmparray, 0, MSG, idx, tmparray.Length)
            idx += tmparray.Length
            'SIM CARD 
            tmparray = ConvertStringToArrayPrefix(simCard, 12)
            Array.Copy(tmparray, 0, MSG, idx, tmparray.Length)
            idx += tmparray.Length
            '-------
            Batch_Send_Up_EXG_Msg(vno, carColor, SubDataType.UP_EXG_MSG_REGISTER, MSG, itcp)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Exg_Msg_Register")
        End Try
    End Sub

    Public Sub Batch_Send_up_exg_msg_real_location(ByVal vno As String, _
                                            ByVal carColor As EnumCarColor, _
                                            ByVal itcp As TITCP, _
                                            ByVal gnssData As ClassGNSSData)
        Try
            ' The 36-byte allocation is replaced at once by ConvertGNSSDataToArray's result, so
            ' the sub body is exactly one encoded GNSS record.
            Dim msgBody(35) As Byte
            msgBody = ConvertGNSSDataToArray(gnssData)
            Batch_Send_Up_EXG_Msg(vno, carColor, SubDataType.UP_EXG_MSG_REAL_LOCATION, msgBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_up_exg_msg_real_location")
        End Try
    End Sub
    '----------------------------------------------
    Public Sub Batch_Send_up_exg_msg_history_location(ByVal vno As String, _
                                            ByVal carColor As EnumCarColor, _
                                            ByVal itcp As TITCP, _
                                            ByVal gnssDataList As List(Of ClassGNSSData))
        Try
            ' An upper bound of Count*36 gives Count*36 + 1 bytes: one leading count byte, then
            ' one 36-byte record per item. Three records give 109 bytes.
            Dim msgBody(gnssDataList.Count * 36) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            ' The record count is written into a single byte, so the list has to hold 255 items or
            ' fewer. The receiving decoder skips this byte and counts records by length instead.
            msgBody(idx) = gnssDataList.Count
            idx += 1
            For Each gnssData As ClassGNSSData In gnssDataList
                tmparray = ConvertGNSSDataToArray(gnssData)
                Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
                idx += tmparray.Length
            Next
            Batch_Send_Up_EXG_Msg(vno, carColor, SubDataType.UP_EXG_MSG_HISTORY_LOCATION, msgBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_up_exg_msg_history_location")
        End Try
    End Sub

    Public Sub Batch_Send_UP_EXG_MSG_RETURN_STARTUP_ACK(ByVal vno As String, _
                                            ByVal carColor As EnumCarColor, _
                                            ByVal itcp As TITCP)
        Try
            ' An empty sub body: the header's length field is 0 and only plate, colour and sub
            ' type identify the message. The end ACK below does the same with its own sub type.
            Dim msgBody(0) As Byte
            Array.Resize(msgBody, 0)
            Batch_Send_Up_EXG_Msg(vno, carColor, SubDataType.UP_EXG_MSG_RETURN_STARTUP_ACK, msgBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_RETURN_STARTUP_ACK")
        End Try
    End Sub
    Public Sub Batch_Send_UP_EXG_MSG_RETURN_End_ACK(ByVal vno As String, _
                                            ByVal carColor As EnumCarColor, _
                                            ByVal itcp As TITCP)
        Try
            Dim msgBody(0) As Byte
            Array.Resize(msgBody, 0)
            Batch_Send_Up_EXG_Msg(vno, carColor, SubDataType.UP_EXG_MSG_RETURN_END_ACK, msgBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_RETURN_End_ACK")
        End Try
    End Sub
    Public Sub Batch_Send_UP_EXG_MSG_APPLY_FOR_MONITOR_STARTUP(ByVal vno As String, _
                                            ByVal carColor As EnumCarColor, _
                                            ByVal itcp As TITCP, _
                                            ByVal startTime As DateTime, ByVal endTime As DateTime)
        Try
            ' 16 bytes: the start time and then the end time, each an 8-byte value from
            ' ConvertDateToUtc. The historic-data request further down uses the same layout.
            Dim msgBody(15) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            tmparray = ConvertLongToArray(ConvertDateToUtc(startTime))
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            '---
            tmparray = ConvertLongToArray(ConvertDateToUtc(endTime))
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            Batch_Send_Up_EXG_Msg(vno, carColor, SubDataType.UP_EXG_MSG_APPLY_FOR_MONITOR_STARTUP, msgBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_APPLY_FOR_MONITOR_STARTUP")
        End Try
    End Sub
    Public Sub Batch_Send_UP_EXG_MSG_APPLY_FOR_MONITOR_END(ByVal vno As String, _
                                    ByVal carColor As EnumCarColor, _
                                    ByVal itcp As TITCP)
        Try
            Dim msgBody(0) As Byte
            Array.Resize(msgBody, 0)
            Batch_Send_Up_EXG_Msg(vno, carColor, SubDataType.UP_EXG_MSG_APPLY_FOR_MONITOR_END, msgBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_APPLY_FOR_MONITOR_END")
        End Try
    End Sub
    Public Sub Batch_Send_UP_EXG_MSG_APPLY_HisGnssdata_Req(ByVal vno As String, _
                                    ByVal carColor As EnumCarColor, _
                                    ByVal itcp As TITCP, _
                                    ByVal startTime As DateTime, ByVal endTime As DateTime)
        Try
            Dim msgBody(15) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            tmparray = ConvertLongToArray(ConvertDateToUtc(startTime))
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            '---
            tmparray = ConvertLongToArray(ConvertDateToUtc(endTime))
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            '-----
            Batch_Send_Up_EXG_Msg(vno, carColor, SubDataType.UP_EXG_MSG_APPLY_HISGNSSDATA_REQ, msgBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_APPLY_HisGnssdata_Req")
        End Try
    End Sub
    Public Sub Batch_Send_UP_EXG_MSG_REPORT_DRIVER_INFO_ACK(ByVal vno As String, _
                                    ByVal carColor As EnumCarColor, _
                                    ByVal itcp As TITCP, _
                                    ByVal driverName As String, ByVal driverid As String, ByVal licence As String, ByVal orgName As String)
        Try
            ' 276 bytes = name (16) + driver ID (20) + licence (40) + organisation (200). This ACK
            ' and the non-ACK method below build identical bodies and differ only in sub type.
            Dim msgBody(275) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            tmparray = ConvertStringToArray(driverName, 16)
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            ''驾驶员编号
            tmparray = ConvertStringToArray(driverid, 20)
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            '驾驶员上岗证号
            tmparray = ConvertStringToArray(licence, 40)
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            '从业机构名称
            tmparray = ConvertStringToArray(orgName, 200)
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            '-----
            Batch_Send_Up_EXG_Msg(vno, carColor, SubDataType.UP_EXG_MSG_REPORT_DRIVER_INFO_ACK, msgBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_REPORT_DRIVER_INFO_ACK")
        End Try
    End Sub
    Public Sub Batch_Send_UP_EXG_MSG_REPORT_DRIVER_INFO(ByVal vno As String, _
                                    ByVal carColor As EnumCarColor, _
                                    ByVal itcp As TITCP, _
                                    ByVal driverName As String, ByVal driverid As String, ByVal licence As String, ByVal orgName As String)
        Try
            Dim msgBody(275) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            tmparray = ConvertStringToArray(driverName, 16)
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            ''驾驶员编号
            tmparray = ConvertStringToArray(driverid, 20)
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            '驾驶员上岗证号
            tmparray = ConvertStringToArray(licence, 40)
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            '从业机构名称
            tmparray = ConvertStringToArray(orgName, 200)
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            '-----
            Batch_Send_Up_EXG_Msg(vno, carColor, SubDataType.UP_EXG_MSG_REPORT_DRIVER_INFO, msgBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_REPORT_DRIVER_INFO")
        End Try
    End Sub
    Public Sub Batch_Send_UP_EXG_MSG_TAKE_EWAYBILL_ACK(ByVal vno As String, _
                                    ByVal carColor As EnumCarColor, _
                                    ByVal itcp As TITCP, _
                                    ByVal ewayBill As String)
        Try
            ' A variable-length body: a 4-byte byte count followed by the bytes. An upper bound of
            ' 3 + n gives n + 4 bytes, so an ewaybill that converts to 10 bytes makes a 14-byte
            ' sub body.
            Dim ewayBytes() As Byte = ConvertStringToArray(ewayBill)
            Dim msgBody(3 + ewayBytes.Length) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            tmparray = ConvertInt32ToArray(ewayBytes.Length)
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            tmparray = ewayBytes
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            Batch_Send_Up_EXG_Msg(vno, carColor, SubDataType.UP_EXG_MSG_TAKE_EWAYBILL_ACK, msgBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_TAKE_EWAYBILL_ACK")
        End Try
    End Sub
    Public Sub Batch_Send_UP_EXG_MSG_TAKE_EWAYBILL(ByVal vno As String, _
                                    ByVal carColor As EnumCarColor, _
                                    ByVal itcp As TITCP, _
                                    ByVal ewayBill As String)
        Try
            ' Same layout as the ACK above: a length prefix and then the ewaybill bytes, sent
            ' under UP_EXG_MSG_TAKE_EWAYBILL.
            Dim ewayBytes() As Byte = ConvertStringToArray(ewayBill)
            Dim msgBody(3 + ewayBytes.Length) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            tmparray = ConvertInt32ToArray(ewayBytes.Length)
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            tmparray = ewayBytes
            Array.Copy(tmparray, 0, msgBody, idx, tmparray.Length)
            idx += tmparray.Length
            Batch_Send_Up_EXG_Msg(vno, carColor, SubDataType.UP_EXG_MSG_TAKE_EWAYBILL, msgBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_TAKE_EWAYBILL")
        End Try
    End Sub
    ''' <summary>
    ''' 下级平台向上级平台发送车辆定位信息交换补报消息
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_EXG_Msg(ByVal mc As MsgContentPlatform, ByVal itcp As TITCP) As ClassExgMsg
        ' result is created before the Try, so the caller gets an object even on failure, filled
        ' up to the field where parsing stopped.
        Dim result As New ClassExgMsg
        Try
            Dim idx As Integer = 0
            With result
                ' Reads the 28-byte vehicle header that Batch_Send_Up_EXG_Msg writes: plate at 0
                ' (21 bytes), colour at 21, sub type at 22 and length at 24, leaving idx at 28.
                .VehicleNo = GetStringFromByteArray(mc.Msgbody, 21, idx)
                idx += 21
                .CarColor = mc.Msgbody(idx)
                idx += 1
                .SubDataType = GetShortFromByteArray(mc.Msgbody, idx)
                idx += 2
                'get subData
                Dim datalen As Int32 = GetInt32FromByteArray(mc.Msgbody, idx)
                idx += 4
                ' A zero length skips the copy and leaves SubData at ClassExgMsg's default.
                ' Otherwise CheckLength throws before allocation when the length is negative or
                ' longer than the bytes left after offset 28.
                If datalen > 0 Then
                    CheckLength(mc.Msgbody, idx, datalen)
                    Dim tmppackage(datalen - 1) As Byte
                    Array.Copy(mc.Msgbody, idx, tmppackage, 0, datalen)
                    .SubData = tmppackage
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_EXG_Msg")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Decodes one 36-byte GNSS record through GetGnssData. A shorter array yields a fresh
    ''' ClassGNSSData, because GetGnssData returns its default object in that case.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_EXG_Msg_Car_Location(ByVal msgData() As Byte) As ClassGNSSData
        Dim result As New ClassGNSSData
        Try
            result = GetGnssData(msgData)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_EXG_Msg_Car_Location")
            Return result
        End Try
        Return result

    End Function
    ''' <summary>
    ''' Expects the layout the history sender writes: a count byte, then 36-byte records. The loop
    ''' ignores the count and reads records until the end of the array, so 1 + 72 bytes give two
    ''' records. A trailing partial record makes Array.Copy throw; that is logged and the records
    ''' parsed so far are returned.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_EXG_Msg_History_ArcossArea(ByVal msgData() As Byte) As List(Of ClassGNSSData)
        Dim result As New List(Of ClassGNSSData)
        Try
            Dim idx As Integer = 0
            '--------消息体中第一个字节是包的个数
            idx += 1
            Do While idx < msgData.Length
                Dim gnss As New ClassGNSSData
                Dim temparray(35) As Byte
                Array.Copy(msgData, idx, temparray, 0, temparray.Length)
                gnss = GetGnssData(temparray)
                result.Add(gnss)
                idx += temparray.Length
            Loop
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_EXG_Msg_History_ArcossArea")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Turns the bytes into a string and fills ClassBusVehicleInfo from its key/value pairs. Pairs
    ''' with fewer than two parts are skipped, and keys that parse but have no Case are ignored.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_EXG_Msg_Car_InfoForBus(ByVal msgData() As Byte) As ClassBusVehicleInfo
        Dim result As New ClassBusVehicleInfo
        Try
            '-----------
            Dim strInfo As String = ModulePacket.GetStringFromByteArray(msgData)
            ' Pairs are separated by ';', and each pair splits on ':' as well as '=' with empty
            ' parts dropped. Values built by ConvertVehicleStatusInfoToString must not contain any of
            ' these characters, or the fields shift.
            Dim varlist() As String = strInfo.Split(";")
            For Each vv As String In varlist
                Dim keyvalue() As String = vv.Split(New Char() {":"c, "="c}, StringSplitOptions.RemoveEmptyEntries)
                If keyvalue.Length >= 2 Then
                    ' Enum.Parse is case-sensitive here and throws for any key that is not a
                    ' member name, as CInt and CByte throw for non-numeric values. The catch then
                    ' returns result with only the pairs before the bad one applied.
                    Dim key As EnumVehicleStatusInfo = CByte([Enum].Parse(GetType(EnumVehicleStatusInfo), keyvalue(0)))

                    With result
                        Select Case key
                            Case EnumVehicleStatusInfo.Trans_Type
                                .Trans_Type = CInt(keyvalue(1))
                            Case EnumVehicleStatusInfo.Vin
                                .Vin = keyvalue(1)
                            Case EnumVehicleStatusInfo.vehicle_Nationality
                                .vehicle_Nationality = keyvalue(1)
                            Case EnumVehicleStatusInfo.vehicle_Type
                                .vehicle_Type = CInt(keyvalue(1))
                            Case EnumVehicleStatusInfo.RTPN
                                .RTPN = keyvalue(1)
                            Case EnumVehicleStatusInfo.OWERS_NAME
                                .OWERS_NAME = keyvalue(1)
                            Case EnumVehicleStatusInfo.Owers_Orig_Id
                                .Owers_Orig_Id = keyvalue(1)
                            Case EnumVehicleStatusInfo.Owers_Tel
                                .Owers_Tel = keyvalue(1)
                            Case EnumVehicleStatusInfo.RTOLN
                                .RTOLN = keyvalue(1)
                            Case EnumVehicleStatusInfo.vehicle_Mode
                                .vehicle_Mode = keyvalue(1)
                            Case EnumVehicleStatusInfo.Vehicle_Color
                                .Vehicle_Color = CByte(keyvalue(1))
                            Case EnumVehicleStatusInfo.Vehicle_Orig_ID
                                .Vehicle_Orig_ID = keyvalue(1)
                            Case EnumVehicleStatusInfo.Driver_Info
                                .Driver_Info = keyvalue(1)
                            Case EnumVehicleStatusInfo.Bussiness_Area
                                .Bussiness_Area = CByte(keyvalue(1))
                            Case EnumVehicleStatusInfo.BanLine_Type
                                .BanLine_Type = CByte(keyvalue(1))
                            Case EnumVehicleStatusInfo.Approved_Seats
                                .approved_Tonnage = keyvalue(1)
                            Case EnumVehicleStatusInfo.Origin
                                .Origin = keyvalue(1)
                            Case EnumVehicleStatusInfo.Destination
                                .Destination = keyvalue(1)
                            Case EnumVehicleStatusInfo.Des_St
                                .Des_St = keyvalue(1)
                            Case EnumVehicleStatusInfo.Departure_ST
                                .Departure_ST = keyvalue(1)
                        End Select
                    End With
                End If
            Next

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_EXG_Msg_Car_Info")
            Return result
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Same parsing as the bus variant, filling ClassTrackVehicleInfo. It adds the tractor,
    ''' trailer, guards, cargo, dangerous-goods and Tssl keys, and maps Transport_Origin and
    ''' Transport_Des onto Origin and Destination.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_EXG_Msg_Car_InfoForTrack(ByVal msgData() As Byte) As ClassTrackVehicleInfo
        Dim result As New ClassTrackVehicleInfo
        Try
            '-----------
            Dim strInfo As String = ModulePacket.GetStringFromByteArray(msgData)
            Dim varlist() As String = strInfo.Split(";")
            For Each vv As String In varlist
                Dim keyvalue() As String = vv.Split(New Char() {":"c, "="c}, StringSplitOptions.RemoveEmptyEntries)
                If keyvalue.Length >= 2 Then
                    ' An unknown key throws from Enum.Parse and ends parsing early, leaving a
                    ' partly filled result, as in the bus parser.
                    Dim key As EnumVehicleStatusInfo = CByte([Enum].Parse(GetType(EnumVehicleStatusInfo), keyvalue(0)))
                    With result
                        Select Case key
                            Case EnumVehicleStatusInfo.Trans_Type
                                .Trans_Type = CInt(keyvalue(1))
                            Case EnumVehicleStatusInfo.Vin
                                .Vin = keyvalue(1)
                            Case EnumVehicleStatusInfo.Traction
                                .Traction = keyvalue(1)
                            Case EnumVehicleStatusInfo.Trailer_Vin
                                .Trailer_Vin = keyvalue(1)
                            Case EnumVehicleStatusInfo.vehicle_Nationality
                                .vehicle_Nationality = keyvalue(1)
                            Case EnumVehicleStatusInfo.vehicle_Type
                                .vehicle_Type = CInt(keyvalue(1))
                            Case EnumVehicleStatusInfo.RTPN
                                .RTPN = keyvalue(1)
                            Case EnumVehicleStatusInfo.OWERS_NAME
                                .OWERS_NAME = keyvalue(1)
                            Case EnumVehicleStatusInfo.Owers_Orig_Id
                                .Owers_Orig_Id = keyvalue(1)
                            Case EnumVehicleStatusInfo.Owers_Tel
                                .Owers_Tel = keyvalue(1)
                            Case EnumVehicleStatusInfo.RTOLN
                                .RTOLN = keyvalue(1)
                            Case EnumVehicleStatusInfo.vehicle_Mode
                                .vehicle_Mode = keyvalue(1)
                            Case EnumVehicleStatusInfo.Vehicle_Color
                                .Vehicle_Color = CByte(keyvalue(1))
                            Case EnumVehicleStatusInfo.Vehicle_Orig_ID
                                .Vehicle_Orig_ID = keyvalue(1)
                            Case EnumVehicleStatusInfo.Driver_Info
                                .Driver_Info = keyvalue(1)
                            Case EnumVehicleStatusInfo.Guards_Info
                                .Guards_Info = keyvalue(1)
                            Case EnumVehicleStatusInfo.approved_Tonnage
                                .approved_Tonnage = keyvalue(1)
                            Case EnumVehicleStatusInfo.Dg_type
                                .Dg_type = CInt(keyvalue(1))
                            Case EnumVehicleStatusInfo.Cargo_Name
                                .Cargo_Name = keyvalue(1)
                            Case EnumVehicleStatusInfo.Cargo_Tonnage
                                .Cargo_Tonnage = keyvalue(1)
                            Case EnumVehicleStatusInfo.Transport_Origin
                                .Origin = keyvalue(1)
                            Case EnumVehicleStatusInfo.Transport_Des
                                .Destination = keyvalue(1)
                            Case EnumVehicleStatusInfo.Tssl
                                ' The Tssl value is handed over unsplit. The 24-argument
                                ' ConvertVehicleStatusInfoToString writes it as two FILETIME
                                ' numbers joined by '|', a character neither split touches.
                                .SetTssl(keyvalue(1))
                        End Select
                    End With
                End If
            Next

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_EXG_Msg_Car_Info")
            Return result
        End Try
        Return result

    End Function
    '---------------
    Public Enum EnumDownExgMsgReturnStartUPReason
        车辆进入指定区域
        人工指定交换
        应急状态下车辆定位信息回传
        其它原因
    End Enum
    ''' <summary>
    ''' The first byte of the sub body is cast to the reason enum (0 to 3). With an empty array the
    ''' exception is logged and the default 0, 车辆进入指定区域, is returned.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_EXG_Msg_Return_Startup(ByVal msgData() As Byte) As EnumDownExgMsgReturnStartUPReason
        Dim result As EnumDownExgMsgReturnStartUPReason
        Try
            result = msgData(0)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_EXG_Msg_Return_Startup")
        End Try
        Return result

    End Function
    '----
    Public Enum EnumDownExgMsgReturnEndReason
        车辆离开指定区域
        人工停止交换
        应急监控完成
        车辆离线
        其它原因
    End Enum
    ''' <summary>
    ''' Byte 0 is cast to the end reason (0 to 4). An empty array leaves result at 0, 车辆离开指定区域.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_EXG_Msg_Return_End(ByVal msgData() As Byte) As EnumDownExgMsgReturnEndReason
        Dim result As EnumDownExgMsgReturnEndReason
        Try
            result = msgData(0)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_EXG_Msg_Return_End")
        End Try
        Return result
    End Function
    '------------
    Enum EnumDownExgMsgApplyForMonitorStartUpACK
        申请成功
        上级平台没有此车数据
        申请时间段错误
        其它原因
    End Enum
    ''' <summary>
    ''' Byte 0 is cast to the ACK result (0 to 3). A missing byte returns 0, which reads as 申请成功, so
    ''' callers cannot tell a failed parse from success by the value alone.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_EXG_Msg_Apply_For_Monitor_Startup_Ack(ByVal msgData() As Byte) As EnumDownExgMsgApplyForMonitorStartUpACK
        Dim result As EnumDownExgMsgApplyForMonitorStartUpACK
        Try
            result = msgData(0)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_EXG_Msg_Apply_For_Monitor_Startup_Ack")
        End Try
        Return result
    End Function
    '-------
    Enum EnumDownExgMsgApplyForMonitorEndACK
        取消申请成功
        之前没有对应申请消息
        其它原因
    End Enum
    ''' <summary>
    ''' Byte 0 is cast to the cancel ACK (0 to 2). With an empty array the default 0 means 取消申请成功.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_EXG_Msg_Apply_For_Monitor_End_Ack(ByVal msgData() As Byte) As EnumDownExgMsgApplyForMonitorEndACK
        Dim result As EnumDownExgMsgApplyForMonitorEndACK
        Try
            result = msgData(0)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_EXG_Msg_Apply_For_Monitor_End_Ack")
        End Try
        Return result
    End Function
    Enum EnumDownExgMsgApplyHISGNSSDATAACK
        成功_上级平台即刻补发
        成功_上级平台择机补发
        失败_上级平台无对应申请的定位数据
        失败_申请内容不正确
        其它原因
    End Enum
    ''' <summary>
    ''' Byte 0 is cast to the historic-data ACK (0 to 4). With an empty array the default 0 is
    ''' 成功_上级平台即刻补发.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_EXG_Msg_Apply_HisGNSSDATA_Ack(ByVal msgData() As Byte) As EnumDownExgMsgApplyHISGNSSDATAACK
        Dim result As EnumDownExgMsgApplyHISGNSSDATAACK
        Try
            result = msgData(0)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_EXG_Msg_Apply_HisGNSSDATA_Ack")
        End Try
        Return result
    End Function

    '-----------------gnss转化

    Private Shared Sub CheckLength(ByVal data() As Byte, ByVal idx As Integer, ByVal len As Long)
        If len < 0 OrElse len > CLng(data.Length) - idx Then
            Throw New ArgumentOutOfRangeException("len")
        End If
    End Sub

    ''' <summary>
    ''' Decodes the 36-byte record written by ConvertGNSSDataToArray: flag 1, date 7, longitude 4,
    ''' latitude 4, Vec1 2, Vec2 2, Vec3 4, direction 2, altitude 2, vehicle state 4, alarm state 4.
    ''' Input under 36 bytes returns a new default object untouched.
    ''' </summary>
    Private Function GetGnssData(ByVal data() As Byte) As ClassGNSSData
        Dim result As New ClassGNSSData
        Try
            Dim idx As Integer = 0
            If data.Length < 36 Then Return result
            With result

                .IsEncrypt = data(idx)
                idx += 1
                ' GetDateForGnssData takes i ByVal, so its internal advance does not move idx; the
                ' caller has to add the 7 date bytes itself.
                .RecDate = GetDateForGnssData(data, idx)
                idx += 7
                ' The stored integer is divided by 1,000,000, so a raw 116397128 becomes
                ' 116.397128. ConvertGNSSDataToArray multiplies by the same factor, and latitude
                ' below is handled the same way.
                .Lng = GetInt32FromByteArray(data, idx) / 1000000
                idx += 4
                .Lat = GetInt32FromByteArray(data, idx) / 1000000
                idx += 4
                .Vec1 = GetShortFromByteArray(data, idx)
                idx += 2
                .Vec2 = GetShortFromByteArray(data, idx)
                idx += 2
                .Vec3 = GetInt32FromByteArray(data, idx)
                idx += 4
                .Direction = GetShortFromByteArray(data, idx)
                idx += 2
                .Altitude = GetShortFromByteArray(data, idx)
                idx += 2
                .VehicleState = GetInt32FromByteArray(data, idx)
                idx += 4
                .AlarmState = GetInt32FromByteArray(data, idx)
                idx += 4

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGnssData")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Date layout: day, month, year high byte, year low byte, hour, minute, second. Bytes 15, 6,
    ''' 7, 221, 8, 30, 0 give 15 June 2013 08:30:00, since (7 &lt;&lt; 8) + 221 = 2013. Out-of-range
    ''' parts such as month 0 make the DateTime constructor throw, and DateTime.MinValue is
    ''' returned.
    ''' </summary>
    Private Function GetDateForGnssData(ByVal data() As Byte, ByVal i As Integer) As DateTime
        Try
            Dim result As DateTime = Now
            Dim tmpday As Int16 = data(i)
            i += 1
            Dim tmpmonth As Int16 = data(i)
            i += 1
            Dim tmpyear As Int16 = data(i)
            i += 1
            tmpyear = (tmpyear << 8) + data(i)
            i += 1
            Dim tmphour As Int16 = data(i)
            i += 1
            Dim tmpminute As Int16 = data(i)
            i += 1
            Dim tmpsecond As Int16 = data(i)
            result = New DateTime(tmpyear, tmpmonth, tmpday, tmphour, tmpminute, tmpsecond)
            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDateForGnssData")
        End Try
        Return DateTime.MinValue
    End Function
    ''' <summary>
    ''' Encodes one record into exactly 36 bytes in the order GetGnssData reads them. The return
    ''' type is Array but the object is a Byte(). On an exception the partly written buffer is still
    ''' returned.
    ''' </summary>
    Public Function ConvertGNSSDataToArray(ByVal gnssData As ClassGNSSData) As Array
        Dim Result(35) As Byte
        Try

            With gnssData
                Dim idx As Integer = 0
                Result(idx) = .IsEncrypt
                idx += 1
                'code date
                Result(idx) = .RecDate.Day
                idx += 1
                Result(idx) = .RecDate.Month
                idx += 1
                ' The year is split big-endian to match the decoder: 2013 gives (2013 >> 8) = 7
                ' and then 2013 And 255 = 221.
                Result(idx) = (.RecDate.Year >> 8) And 255
                idx += 1
                Result(idx) = .RecDate.Year And 255
                idx += 1
                Result(idx) = .RecDate.Hour And 255
                idx += 1
                Result(idx) = .RecDate.Minute And 255
                idx += 1
                Result(idx) = .RecDate.Second And 255
                idx += 1
                'code lng
                Dim tmppackage() As Byte
                ' Longitude is scaled up by 1,000,000 before the 4-byte conversion, so 116.397128
                ' becomes 116397128. Latitude uses the same factor on the next line.
                tmppackage = ConvertInt32ToArray(.Lng * 1000000.0)
                Array.Copy(tmppackage, 0, Result, idx, tmppackage.Length)
                idx += tmppackage.Length
                tmppackage = ConvertInt32ToArray(.Lat * 1000000.0)
                Array.Copy(tmppackage, 0, Result, idx, tmppackage.Length)
                idx += tmppackage.Length
                tmppackage = ConvertShortToArray(.Vec1)
                Array.Copy(tmppackage, 0, Result, idx, tmppackage.Length)
                idx += tmppackage.Length
                tmppackage = ConvertShortToArray(.Vec2)
                Array.Copy(tmppackage, 0, Result, idx, tmppackage.Length)
                idx += tmppackage.Length
                tmppackage = ConvertInt32ToArray(.Vec3)
                Array.Copy(tmppackage, 0, Result, idx, tmppackage.Length)
                idx += tmppackage.Length
                tmppackage = ConvertShortToArray(.Direction)
                Array.Copy(tmppackage, 0, Result, idx, tmppackage.Length)
                idx += tmppackage.Length
                tmppackage = ConvertShortToArray(.Altitude)
                Array.Copy(tmppackage, 0, Result, idx, tmppackage.Length)
                idx += tmppackage.Length
                tmppackage = ConvertInt32ToArray(.VehicleState)
                Array.Copy(tmppackage, 0, Result, idx, tmppackage.Length)
                idx += tmppackage.Length
                tmppackage = ConvertInt32ToArray(.AlarmState)
                Array.Copy(tmppackage, 0, Result, idx, tmppackage.Length)
                idx += tmppackage.Length

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertGNSSDataToArray")
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' 上级平台向下级平台发送报文给请求平台信息交互
    ''' </summary>
    Private Sub Batch_Send_Up_PlatForm_Msg(ByVal subDataType As SubDataType, ByVal subDataBody() As Byte, ByVal itcp As TITCP)
        Try
            ' 6 header bytes (2 sub type + 4 sub length) plus the sub body. There is no plate or
            ' colour, unlike the vehicle families.
            Dim msgPlatFormBody(6 + subDataBody.Length - 1) As Byte
            Dim idx As Integer = 0
            'code DATA_TYPE
            Dim tmparray() As Byte = ConvertShortToArray(subDataType)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            'code dataLen
            tmparray = ConvertInt32ToArray(subDataBody.Length)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length

            tmparray = subDataBody
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length

            smtup.BatchSendMsg(DataType.UP_PLATFORM_MSG, msgPlatFormBody, itcp, SendUpSerialNo)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_PlatForm_Msg")
        End Try
    End Sub
    ''' <summary>
    ''' 上级平台向下级平台发送报文给请求平台信息交互
    ''' </summary>
    Public Enum ENUMPlatFormMsgPOSTQueryACKOBJECTTYPE
        下级平台所属单一平台
        当前连接的下级平台
        下级平台所属单一业户
        下级平台所属所有业户
        下级平台所属所有平台
        下级平台所属所有平台和业主
        下级平台所属所有政府监管平台
        下级平台所属所有企业监管平台
        下级平台所属所有经营性企业监控平台
        下级平台所属所有非经营性企业监控平台
    End Enum
    Public Sub Batch_Send_Up_PlatForm_Msg_Post_Query_Ack(ByVal itcp As TITCP, ByVal infoID As UInteger, ByVal infoContent As String, ByVal objectType As ENUMPlatFormMsgPOSTQueryACKOBJECTTYPE, ByVal objectID As String)
        Try


            Dim tmpinfocontent() As Byte = ConvertStringToArray(infoContent)
            ' 21 fixed bytes (object type 1 + object ID 12 + info ID 4 + info length 4) plus the
            ' content. Batch_Slave_Rec_Down_PlatForm_MSG_Post_Query_Req reads these fields back in
            ' the same order.
            Dim msgPlatFormBody(21 + tmpinfocontent.Length - 1) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            'code platform object type
            msgPlatFormBody(idx) = objectType
            idx += 1
            'code object id(ic卡号 or 政府监管平台id.....)
            If objectType = ENUMPlatFormMsgPOSTQueryACKOBJECTTYPE.下级平台所属所有业户 Then objectID = 0
            tmparray = ConvertStringToArray(objectID, 12)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            'code info id
            tmparray = ConvertInt32ToArray(infoID)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            'code info len
            tmparray = ConvertInt32ToArray(tmpinfocontent.Length)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            'code info 
            tmparray = tmpinfocontent
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            Batch_Send_Up_PlatForm_Msg(SubDataType.UP_PLATFORM_MSG_POST_QUERY_ACK, msgPlatFormBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_PlatForm_Msg_Post_Query_Ack")
        End Try

    End Sub
    Public Sub Batch_Send_Up_PlatForm_Msg_Info_Ack(ByVal itcp As TITCP, ByVal infoID As UInteger)
        Try

            ' The body is only the 4-byte info ID, wrapped by Batch_Send_Up_PlatForm_Msg under
            ' UP_PLATFORM_MSG_INFO_ACK.
            Dim msgPlatFormBody(3) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            'code info id
            tmparray = ConvertInt32ToArray(infoID)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            Batch_Send_Up_PlatForm_Msg(SubDataType.UP_PLATFORM_MSG_INFO_ACK, msgPlatFormBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_PlatForm_Msg_Info_Ack")
        End Try

    End Sub
    ''' <summary>
    ''' 上级平台向下级平台发送报文给请求平台信息交互
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_PlatForm_MSG(ByVal mc As MsgContentPlatform) As cLASSPlatFormMsg
        Dim result As New cLASSPlatFormMsg
        Try
            Dim idx As Integer = 0
            With result
                .SubDataType = GetShortFromByteArray(mc.Msgbody, idx)
                idx += 2
                .SubDataLen = GetInt32FromByteArray(mc.Msgbody, idx)
                idx += 4
                CheckLength(mc.Msgbody, idx, .SubDataLen)
                Dim subData(.SubDataLen - 1) As Byte
                Array.Copy(mc.Msgbody, idx, subData, 0, subData.Length)
                .SubData = subData
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_PlatForm_MSG")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Reads the same layout that Batch_Send_Up_PlatForm_Msg_Post_Query_Ack writes: type byte,
    ''' 12-byte ID, 4-byte info ID, 4-byte length, then that many content bytes. On failure the
    ''' object is returned with the fields parsed so far.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_PlatForm_MSG_Post_Query_Req(ByVal data() As Byte) As ClassPlatFormMsgBody
        Dim result As New ClassPlatFormMsgBody
        Try
            Dim idx As Integer = 0
            With result
                .ObjectType = CType(data(idx), ENUMPlatFormMsgPOSTQueryACKOBJECTTYPE)
                idx += 1
                .ObjectID = GetStringFromByteArray(data, 12, idx)
                idx += 12
                .InfoID = GetInt32FromByteArray(data, idx)
                idx += 4
                .InfoLen = GetInt32FromByteArray(data, idx)
                idx += 4
                .Info = GetStringFromByteArray(data, .InfoLen, idx)

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_PlatForm_MSG_Post_Query_Req")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Same field layout and decoding as the post-query request above, applied to the info-request
    ''' sub body.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_PlatForm_MSG_Info_Req(ByVal data() As Byte) As ClassPlatFormMsgBody
        Dim result As New ClassPlatFormMsgBody
        Try
            Dim idx As Integer = 0
            With result
                .ObjectType = CType(data(idx), ENUMPlatFormMsgPOSTQueryACKOBJECTTYPE)
                idx += 1
                .ObjectID = GetStringFromByteArray(data, 12, idx)
                idx += 12
                .InfoID = GetInt32FromByteArray(data, idx)
                idx += 4
                .InfoLen = GetInt32FromByteArray(data, idx)
                idx += 4
                .Info = GetStringFromByteArray(data, .InfoLen, idx)

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_PlatForm_MSG_Info_Req")
        End Try
        Return result
    End Function

    '------------------------------------------上级平台向下级平台接收报警信息消
    ''' <summary>
    ''' 上级平台向下级平台接收报警及处理消息
    ''' </summary>
    Enum EnumUpWarnMsgADPTiNFOWarnSrc
        车载终端 = 1  '车载终端
        企业监控平台
        政府监管平台
        其它 = 9 '其他监控平台
    End Enum
    Enum EnumUpWarnMsgUrgeTodoAckResult
        处理中
        已处理完毕
        不做处理
        将来处理
    End Enum
    ''' <summary>
    ''' Despite its name, this method builds and sends an UP_WARN_MSG frame with the same 28-byte
    ''' vehicle header as the EXG wrapper. The three warn senders below all route through it.
    ''' </summary>
    Public Sub Batch_Rec_Up_Warn_Msg(ByVal vno As String, _
                                                   ByVal carColor As EnumCarColor, _
                                                   ByVal subDataType As SubDataType, _
                                                   ByVal subDATA() As Byte, _
                                                   ByVal itcp As TITCP)
        Try
            Dim msgPlatFormBody(28 + subDATA.Length - 1) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            'code vehicle_no
            tmparray = ConvertStringToArray(vno, 21)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            'code vehicle_color
            msgPlatFormBody(idx) = carColor
            idx += 1
            'code DATA_TYPE
            tmparray = ConvertShortToArray(subDataType)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            'code dataLen
            tmparray = ConvertInt32ToArray(subDATA.Length)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length

            tmparray = subDATA
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length

            smtup.BatchSendMsg(DataType.UP_WARN_MSG, msgPlatFormBody, itcp, SendUpSerialNo)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Rec_Up_Warn_Msg")
        End Try
    End Sub
    Public Sub Batch_Send_Up_Warn_Msg_Urge_Todo_ACK(ByVal vno As String, _
                                                ByVal carColor As EnumCarColor, _
                                                ByVal itcp As TITCP, _
                                                ByVal alertID As UInteger, _
                                                ByVal result As EnumUpWarnMsgUrgeTodoAckResult)
        Try
            ' 5 bytes: the 4-byte alert ID, then the one-byte handling result at offset 4.
            Dim msgPlatFormBody(4) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            tmparray = ConvertInt32ToArray(alertID)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            '处理结果
            msgPlatFormBody(idx) = result
            Batch_Rec_Up_Warn_Msg(vno, carColor, SubDataType.UP_WARN_MSG_URGE_TODO_ACK, msgPlatFormBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Warn_Msg_Urge_Todo_ACK")
        End Try
    End Sub

    Public Sub Batch_Send_Up_Warn_Msg_ADPT_INFO(ByVal vno As String, _
                                           ByVal carColor As EnumCarColor, _
                                           ByVal itcp As TITCP, _
                                           ByVal alertMsg As String, _
                                           ByVal ws As EnumUpWarnMsgADPTiNFOWarnSrc, _
                                           ByVal warnType As DcspAlarm, _
                                           ByVal warnTime As DateTime, _
                                           ByVal warnID As UInteger)
        Try
            Dim msgContent() As Byte = ConvertStringToArray(alertMsg)
            ' 19 fixed bytes (source 1 + type 2 + time 8 + warn ID 4 + content length 4) plus the
            ' content bytes.
            Dim msgPlatFormBody(19 + msgContent.Length - 1) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            '报警信息来源
            msgPlatFormBody(idx) = ws
            idx += 1
            '报警信息类型
            tmparray = ConvertShortToArray(warnType)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            '报警时间
            tmparray = ConvertLongToArray(ConvertDateToUtc(warnTime))
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            '报警ID
            tmparray = ConvertInt32ToArray(warnID)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            '信息内容
            tmparray = ConvertInt32ToArray(msgContent.Length)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length

            tmparray = msgContent
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            '-----
            Batch_Rec_Up_Warn_Msg(vno, carColor, SubDataType.UP_WARN_MSG_ADPT_INFO, msgPlatFormBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Warn_Msg_ADPT_INFO")
        End Try
    End Sub

    Public Sub Batch_Send_Up_Warn_Msg_ADPT_Todo_INFO(ByVal vno As String, _
                                         ByVal carColor As EnumCarColor, _
                                         ByVal itcp As TITCP, _
                                         ByVal warnID As UInteger, _
                                         ByVal result As EnumUpWarnMsgUrgeTodoAckResult)
        Try
            Dim msgPlatFormBody(4) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            tmparray = ConvertInt32ToArray(warnID)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            '处理结果
            msgPlatFormBody(idx) = result
            Batch_Rec_Up_Warn_Msg(vno, carColor, SubDataType.UP_WARN_MSG_ADPT_TODO_INFO, msgPlatFormBody, itcp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Warn_Msg_ADPT_Todo_INFO")
        End Try
    End Sub
    ''' <summary>
    ''' 下级平台向上级平台接收报警及处理消息
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_Warn_Msg(ByVal mc As MsgContentPlatform, ByVal itcp As TITCP) As ClassExgMsg
        ' Decodes the 28-byte warn header like the EXG decoder. Here CheckLength always runs, so a
        ' zero length produces an empty SubData array rather than leaving it unset.
        Dim result As New ClassExgMsg
        Try
            Dim idx As Integer = 0
            With result
                result.VehicleNo = GetStringFromByteArray(mc.Msgbody, 21, idx)
                idx += 21
                .CarColor = mc.Msgbody(idx)
                idx += 1
                .SubDataType = GetShortFromByteArray(mc.Msgbody, idx)
                idx += 2
                'get subData
                Dim datalen As Int32 = GetInt32FromByteArray(mc.Msgbody, idx)
                idx += 4
                CheckLength(mc.Msgbody, idx, datalen)
                Dim tmppackage(datalen - 1) As Byte
                Array.Copy(mc.Msgbody, idx, tmppackage, 0, tmppackage.Length)
                .SubData = tmppackage
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Warn_Msg")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Fixed 92-byte layout: source 1, type 2, alert time 8, supervision ID 4, end time 8, level 1,
    ''' supervisor 16, phone 20, email 32. Fields after the point of failure keep their defaults.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_Warn_Msg_Urge_Tod_Req(ByVal data() As Byte, ByVal itcp As TITCP) As ClassAlermMsgREQ
        Dim result As New ClassAlermMsgREQ
        Try
            Dim idx As Integer = 0
            With result
                .WarnSrc = data(idx)
                idx += 1
                .WarnType = GetShortFromByteArray(data, idx)
                idx += 2
                .AlertDate = GetDateFromUtc(GetLongFromByte(data, idx))
                idx += 8
                .SupervisionID = GetInt32FromByteArray(data, idx)
                idx += 4
                .SupervisionEndTime = GetDateFromUtc(GetLongFromByte(data, idx))
                idx += 8
                .supervisionLevel = data(idx)
                idx += 1
                .supervisor = GetStringFromByteArray(data, 16, idx)
                idx += 16
                .supervisorTel = GetStringFromByteArray(data, 20, idx)
                idx += 20
                .supervisorEmail = GetStringFromByteArray(data, 32, idx)

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Warn_Msg_Urge_Tod_Req")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Layout: source 1, type 2, alert time 8, a 4-byte content length at offset 11, then the
    ''' content from offset 15, converted to the WarnContent string.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_Warn_Msg_Inform_Tips(ByVal data() As Byte, ByVal itcp As TITCP) As ClassAlermMsgBasic
        Dim result As New ClassAlermMsgBasic
        Try
            Dim idx As Integer = 0
            With result
                .WarnSrc = data(idx)
                idx += 1
                .WarnType = GetShortFromByteArray(data, idx)
                idx += 2
                .AlertDate = GetDateFromUtc(GetLongFromByte(data, idx))
                idx += 8
                Dim datalen As UInteger = GetInt32FromByteArray(data, idx)
                idx += 4
                CheckLength(data, idx, datalen)
                Dim tmparray(datalen - 1) As Byte
                Array.Copy(data, idx, tmparray, 0, tmparray.Length)
                .WarnContent = GetStringFromByteArray(tmparray)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Warn_Msg_Inform_Tips")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Parses the same source, type, time and length-prefixed content layout as
    ''' Batch_Slave_Rec_Down_Warn_Msg_Inform_Tips, for the exchange-inform sub type.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_Warn_Msg_Exg_Inform(ByVal data() As Byte, ByVal itcp As TITCP) As ClassAlermMsgBasic
        Dim result As New ClassAlermMsgBasic
        Try
            Dim idx As Integer = 0
            With result
                .WarnSrc = data(idx)
                idx += 1
                .WarnType = GetShortFromByteArray(data, idx)
                idx += 2
                .AlertDate = GetDateFromUtc(GetLongFromByte(data, idx))
                idx += 8
                Dim datalen As UInteger = GetInt32FromByteArray(data, idx)
                idx += 4
                CheckLength(data, idx, datalen)
                Dim tmparray(datalen - 1) As Byte
                Array.Copy(data, idx, tmparray, 0, tmparray.Length)
                .WarnContent = GetStringFromByteArray(tmparray)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Warn_Msg_Exg_Inform")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Builds the UP_CTRL_MSG frame with the same 28-byte vehicle header as the EXG and warn
    ''' wrappers. Every ctrl ACK below supplies only its sub body.
    ''' </summary>
    Public Sub Batch_Send_Up_Ctrl_Msg(ByVal vno As String, _
                                               ByVal carColor As EnumCarColor, _
                                               ByVal subDataType As SubDataType, _
                                               ByVal subDATA() As Byte, _
                                               ByVal itcp As TITCP)
        Try
            Dim msgPlatFormBody(28 + subDATA.Length - 1) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            'code vehicle_no
            tmparray = ConvertStringToArray(vno, 21)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            'code vehicle_color
            msgPlatFormBody(idx) = carColor
            idx += 1
            'code DATA_TYPE
            tmparray = ConvertShortToArray(subDataType)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            'code dataLen
            tmparray = ConvertInt32ToArray(subDATA.Length)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length

            tmparray = subDATA
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length

            smtup.BatchSendMsg(DataType.UP_CTRL_MSG, msgPlatFormBody, itcp, SendUpSerialNo)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Ctrl_Msg")
        End Try
    End Sub
    Enum EnumUpCtrlMsgMonitorVehicleACK
        监听成功
        监听失败
    End Enum
    Public Sub Batch_Send_Up_Ctrl_Msg_Monitor_Vehicle_ACK(ByVal vno As String, _
                                    ByVal carColor As EnumCarColor, _
                                    ByVal result As EnumUpCtrlMsgMonitorVehicleACK, _
                                    ByVal itcp As TITCP)
        Try
            ' A one-byte body holding the monitor result, 0 for success and 1 for failure.
            Dim msgPlatFormBody(0) As Byte
            '-----
            msgPlatFormBody(0) = result
            Batch_Send_Up_Ctrl_Msg(vno, carColor, SubDataType.UP_CTRL_MSG_MONITOR_VEHICLE_ACK, msgPlatFormBody, itcp)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Ctrl_Msg_Monitor_Vehicle_ACK")
        End Try
    End Sub
    Enum EnumPhotoRspFlag
        不支持拍照
        完成拍照
        完成拍照数据稍后传送
        未拍照或不在线
        未拍照无法使用指定镜头
        未拍照其它原因
        车牌号码错误 = 9
    End Enum
    Public Sub Batch_Send_Up_Ctrl_Msg_Take_Photo_ACK(ByVal vno As String, _
                                    ByVal carColor As EnumCarColor, _
                                    ByVal result As EnumPhotoRspFlag, _
                                    ByVal gnssData() As Byte, _
                                    ByVal LensID As Byte, _
                                    ByVal resolution As EnumResolution, _
                                    ByVal photoType As EnumMultiMediaEnCodeType, _
                                    ByVal photos() As Byte, _
                                    ByVal itcp As TITCP)
        Try
            ' 44 fixed bytes (result 1 + GNSS 36 + lens 1 + photo length 4 + resolution 1 + type
            ' 1) plus the photo. The size assumes gnssData is the 36-byte record that
            ' ConvertGNSSDataToArray produces.
            Dim msgPlatFormBody(44 + photos.Length - 1) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            msgPlatFormBody(idx) = result
            idx += 1
            Array.Copy(gnssData, 0, msgPlatFormBody, idx, gnssData.Length)
            idx += gnssData.Length
            '镜头id
            msgPlatFormBody(idx) = LensID
            idx += 1
            '照片长度
            tmparray = ConvertInt32ToArray(photos.Length)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            '分辨率
            msgPlatFormBody(idx) = resolution
            idx += 1
            '包类型
            msgPlatFormBody(idx) = photoType
            idx += 1
            '图片
            Array.Copy(photos, 0, msgPlatFormBody, idx, photos.Length)
            Batch_Send_Up_Ctrl_Msg(vno, carColor, SubDataType.UP_CTRL_MSG_TAKE_PHOTO_ACK, msgPlatFormBody, itcp)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Ctrl_Msg_Take_Photo_ACK")
        End Try
    End Sub
    Enum EnumUPCtrlMsgTextInfoACK
        下发成功
        下发失败
    End Enum
    Public Sub Batch_Send_Up_Ctrl_Msg_Text_Info_ACK(ByVal vno As String, _
                                     ByVal carColor As EnumCarColor, _
                                     ByVal result As EnumUPCtrlMsgTextInfoACK, _
                                     ByVal msgID As UInteger, _
                                     ByVal itcp As TITCP)
        Try
            ' 5 bytes: the 4-byte message ID, then the result byte at offset 4.
            Dim msgPlatFormBody(4) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            tmparray = ConvertInt32ToArray(msgID)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            msgPlatFormBody(idx) = result
            Batch_Send_Up_Ctrl_Msg(vno, carColor, SubDataType.UP_CTRL_MSG_TEXT_INFO_ACK, msgPlatFormBody, itcp)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Ctrl_Msg_Text_Info_ACK")
        End Try
    End Sub
    Public Sub Batch_Send_Up_Ctrl_Msg_TAKE_TRAVEL_ACK(ByVal vno As String, _
                                     ByVal carColor As EnumCarColor, _
                                     ByVal cmdType As ClassTrackRecorderBasic.TrackRecordControlCmd, _
                                     ByVal travelData As String, _
                                     ByVal itcp As TITCP)
        Try
            Dim tmppackage() As Byte = ConvertStringToArray(travelData)
            ' An upper bound of 4 + n gives n + 5 bytes: a command byte, a 4-byte length, then the
            ' travel data bytes.
            Dim msgPlatFormBody(4 + tmppackage.Length) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            msgPlatFormBody(idx) = cmdType
            idx += 1
            tmparray = ConvertInt32ToArray(tmppackage.Length)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            Array.Copy(tmppackage, 0, msgPlatFormBody, idx, tmppackage.Length)
            Batch_Send_Up_Ctrl_Msg(vno, carColor, SubDataType.UP_CTRL_MSG_TAKE_TRAVEL_ACK, msgPlatFormBody, itcp)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Ctrl_Msg_TAKE_TRAVEL_ACK")
        End Try
    End Sub
    Enum EnumUpCtrlMsgEmergencyMonitoringACK
        车辆终端成功收到此命令
        无此车辆
        其它原因失败
    End Enum
    Public Sub Batch_Send_Up_Ctrl_Msg__EMERGENCY_MONITORING_ACK(ByVal vno As String, _
                                    ByVal carColor As EnumCarColor, _
                                    ByVal result As EnumUpCtrlMsgEmergencyMonitoringACK, _
                                    ByVal itcp As TITCP)
        Try
            ' A one-byte body holding the emergency-monitoring result, 0 to 2.
            Dim msgPlatFormBody(0) As Byte
            '-----
            msgPlatFormBody(0) = result
            Batch_Send_Up_Ctrl_Msg(vno, carColor, SubDataType.UP_CTRL_MSG_EMERGENCY_MONITORING_ACK, msgPlatFormBody, itcp)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Ctrl_Msg__EMERGENCY_MONITORING_ACK")
        End Try
    End Sub

    ''' <summary>
    ''' Splits the 28-byte ctrl header the same way as the warn decoder, always through CheckLength,
    ''' so an empty sub body becomes an empty array.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_Ctrl_Msg(ByVal mc As MsgContentPlatform, ByVal itcp As TITCP) As ClassExgMsg
        Dim result As New ClassExgMsg
        Try
            Dim idx As Integer = 0
            With result
                result.VehicleNo = GetStringFromByteArray(mc.Msgbody, 21, idx)
                idx += 21
                .CarColor = mc.Msgbody(idx)
                idx += 1
                .SubDataType = GetShortFromByteArray(mc.Msgbody, idx)
                idx += 2
                'get subData
                Dim datalen As Int32 = GetInt32FromByteArray(mc.Msgbody, idx)
                idx += 4
                CheckLength(mc.Msgbody, idx, datalen)
                Dim tmppackage(datalen - 1) As Byte
                Array.Copy(mc.Msgbody, idx, tmppackage, 0, tmppackage.Length)
                .SubData = tmppackage
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Ctrl_Msg")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Turns the bytes into a string and removes every '-', so "123-456" becomes "123456". An empty
    ''' string is returned if conversion fails.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_Ctrl_Msg_Monitor_Vehicle_Req(ByVal data() As Byte, ByVal itcp As TITCP) As String
        Dim result As String = String.Empty
        Try
            result = ModulePacket.GetStringFromByteArray(data)
            result = result.Replace("-", "")

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Ctrl_Msg_Monitor_Vehicle_Req")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' A 2-byte body: the lens ID at offset 0 and the resolution at offset 1, both returned ByRef.
    ''' If the body is too short, the outputs keep whatever the caller passed in.
    ''' </summary>
    Public Sub Batch_Slave_Rec_Down_Ctrl_Msg_Take_Photo_Req(ByVal data() As Byte, ByVal itcp As TITCP, ByRef lensID As Byte, ByRef resolution As EnumResolution)

        Try
            Dim idx As Integer = 0
            lensID = data(idx)
            idx += 1
            resolution = CType(data(idx), EnumResolution)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Ctrl_Msg_Take_Photo_Req")
        End Try
    End Sub
    ''' <summary>
    ''' Layout: 4-byte message ID, 1-byte priority, 4-byte content length, then the content. All
    ''' three results come back ByRef, and CheckLength guards the content copy.
    ''' </summary>
    Public Sub Batch_Slave_Rec_Down_Ctrl_Msg_Text_Info_Req(ByVal data() As Byte, ByVal itcp As TITCP, ByRef msgID As UInteger, ByRef msgPriority As ClassAlermMsgREQ.EnumSuperVisionLevel, ByRef msgContent As String)
        Try
            Dim idx As Integer = 0
            msgID = GetInt32FromByteArray(data, idx)
            idx += 4
            msgPriority = CType(data(idx), ClassAlermMsgREQ.EnumSuperVisionLevel)
            idx += 1
            Dim contentlen As Int32 = GetInt32FromByteArray(data, idx)
            idx += 4
            CheckLength(data, idx, contentlen)
            Dim tmparray(contentlen - 1) As Byte
            Array.Copy(data, idx, tmparray, 0, tmparray.Length)
            msgContent = GetStringFromByteArray(tmparray)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Ctrl_Msg_Text_Info_Req")
        End Try
    End Sub
    ''' <summary>
    ''' Only byte 0 is read, as the recorder command. An empty array leaves cmdType as the caller
    ''' passed it.
    ''' </summary>
    Public Sub Batch_Slave_Rec_Down_Ctrl_Msg_Take_Travel_Req(ByVal data() As Byte, ByVal itcp As TITCP, ByRef cmdType As ClassTrackRecorderBasic.TrackRecordControlCmd)
        Try

            cmdType = CType(data(0), ClassTrackRecorderBasic.TrackRecordControlCmd)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Ctrl_Msg_Take_Travel_Req")
        End Try
    End Sub
    ''' <summary>
    ''' Fixed layout totalling 145 bytes: auth code 10, dial-point name 20, user 49, password 22,
    ''' address 32, TCP port 2, UDP port 2, then an 8-byte end time starting at offset 137.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_Ctrl_Msg_Emergency_Monitoring_Req(ByVal data() As Byte, ByVal itcp As TITCP) As ClassGBTerminalControl
        Dim result As New ClassGBTerminalControl
        Try
            Dim idx As Integer = 0
            With result
                .监控平台鉴权码 = GetStringFromByteArray(data, 10, idx)
                idx += 10
                .拨号点名称 = GetStringFromByteArray(data, 20, idx)
                idx += 20
                .拨号用户名 = GetStringFromByteArray(data, 49, idx)
                idx += 49
                .拨号密码 = GetStringFromByteArray(data, 22, idx)
                idx += 22
                .地址 = GetStringFromByteArray(data, 32, idx)
                idx += 32
                .TCP端口 = GetShortFromByteArray(data, idx)
                idx += 2
                .UDP端口 = GetShortFromByteArray(data, idx)
                idx += 2
                ' The end time is kept as the raw 8-byte value; no GetDateFromUtc conversion is
                ' applied here, unlike the other time fields in this class.
                .连接到指定服务器结束时间 = GetLongFromByte(data, idx)

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Ctrl_Msg_Emergency_Monitoring_Req")
        End Try
        Return result
    End Function
    '-------------------------------------------------------------------------------------------------------
    Public Sub Batch_Send_Up_Base_Msg(ByVal vno As String, _
                                           ByVal carColor As EnumCarColor, _
                                           ByVal subDataType As SubDataType, _
                                           ByVal subDATA() As Byte, _
                                           ByVal itcp As TITCP)
        ' Builds the UP_BASE_MSG frame with the same 28-byte vehicle header used by the other
        ' vehicle-scoped wrappers.
        Try
            Dim msgPlatFormBody(28 + subDATA.Length - 1) As Byte
            Dim tmparray() As Byte
            Dim idx As Integer = 0
            'code vehicle_no
            tmparray = ConvertStringToArray(vno, 21)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            'code vehicle_color
            msgPlatFormBody(idx) = carColor
            idx += 1
            'code DATA_TYPE
            tmparray = ConvertShortToArray(subDataType)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length
            'code dataLen
            tmparray = ConvertInt32ToArray(subDATA.Length)
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length

            tmparray = subDATA
            Array.Copy(tmparray, 0, msgPlatFormBody, idx, tmparray.Length)
            idx += tmparray.Length

            smtup.BatchSendMsg(DataType.UP_BASE_MSG, msgPlatFormBody, itcp, SendUpSerialNo)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Base_Msg")
        End Try
    End Sub
    Public Sub Batch_Send_Up_Base_Msg_Added_ACK(ByVal vno As String, _
                                    ByVal carColor As EnumCarColor, _
                                    ByVal carInfo As String, _
                                    ByVal itcp As TITCP)
        Try
            ' The whole carInfo string, converted to bytes, becomes the sub body. The
            ' ConvertVehicleStatusInfoToString overloads produce strings in the key/value form
            ' that the Car_Info parsers read.
            Dim msgPlatFormBody() As Byte = ConvertStringToArray(carInfo)
            '-----
            Batch_Send_Up_Base_Msg(vno, carColor, SubDataType.UP_BASE_MSG_VEHICLE_ADDED_ACK, msgPlatFormBody, itcp)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Base_Msg_Added_ACK")
        End Try
    End Sub

    ''' <summary>
    ''' The shortest overload, covering eight fields. Every pair uses the ":=" separator. Through
    ''' the split on ':' and '=', a pair such as "VIN:=ABC" gives the parts "VIN" and "ABC".
    ''' </summary>
    Public Function ConvertVehicleStatusInfoToString(ByVal vin As String, _
                                               ByVal carColor As EnumCarColor, _
                                             ByVal vehicleTYpe As EnumGBVehicleType, _
                                             ByVal transtype As TransType, _
                                             ByVal vehicleNationality As String, _
                                             ByVal owersID As UInteger, _
                                             ByVal owerSname As String, _
                                             ByVal ownerTel As String) As String
        Dim result As String = String.Empty
        Try
            Dim carColorValue, vehicleTypeValue As Int32
            carColorValue = carColor
            vehicleTypeValue = vehicleTYpe
            ' This produces ';'-separated KEY:=value pairs for the parser above, so no argument
            ' may contain ';', ':' or '='. Colour and type go through carColorValue and
            ' vehicleTypeValue so that they are written as numbers.
            result = String.Format("VIN:={0};VEHICLE_COLOR:={1};VEHICLE_TYPE:={2};TRANS_TYPE:={3};VEHICLE_NATIONALITY:={4};OWERS_ID:={5};OWERS_NAME:={6};OWERS_TEL:={7}", _
                                   vin, carColorValue, vehicleTypeValue, ModulePacket.StrDup(transtype, 3), vehicleNationality, owersID, owerSname, ownerTel)
            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertVehicleInfoToString")
        End Try
        Return result
    End Function

    Public Function ConvertVehicleStatusInfoToString(ByVal transType As TransType, _
                                               ByVal vin As String, _
                                               ByVal traction As String, _
                                               ByVal trailervin As String, _
                                             ByVal vehicleNationality As String, _
                                             ByVal vehicleTYpe As EnumGBVehicleType, _
                                             ByVal RTPN As String, _
                                             ByVal owerSname As String, _
                                             ByVal owersOrigID As UInteger, _
                                             ByVal ownerTel As String, _
                                             ByVal RTOLN As String, _
                                             ByVal VehicleMode As String, _
                                             ByVal carColor As EnumCarColor, _
                                             ByVal vehicleOrigID As String, _
                                             ByVal driverInfo As String, _
                                             ByVal guardsInfo As String, _
                                             ByVal approvedTonnage As String, _
                                             ByVal dgType As EnumDGType, _
                                             ByVal CARGOnAME As String, _
                                             ByVal CARGOTONNAGE As String, _
                                             ByVal TRANSPORTORIGIN As String, _
                                             ByVal TRANSPORTDES As String, _
                                             ByVal TSSLSTARTTIME As DateTime, _
                                             ByVal TSSLENDTIME As DateTime) As String


        Dim result As String = String.Empty
        Try

            ' TRANS_TYPE is written with ':' alone; the parser still gets two parts because it
            ' splits on both characters and drops empties. VEHICLE_TYPE and VEHICLE_COLOR are
            ' formatted straight from the enums, which String.Format renders as member names
            ' rather than numbers.
            result = String.Format("TRANS_TYPE:{0};VIN:={1};TRACTION:={2};TRAILER_VIN:={3};VEHICLE_NATIONALITY:={4};VEHICLE_TYPE:={5};RTPN:={6};OWERS_NAME:={7};OWERS_ORIG_ID:={8};OWERS_TEL:={9};RTOLN:={10};VEHICLE_MODE:={11};VEHICLE_COLOR:={12};VEHICLE_ORIG_ID:={13};DRIVER_INFO:={14};GUARDS_INFO:={15};" & _
                                   "APPROVED_TONNAGE:={16};DG_TYPE:={17};CARGO_NAME:={18};CARGO_TONNAGE:={19};TRANSPORT_ORIGIN:={20};TRANSPORT_DES:={21};TSSL:={22}", _
                                   ModulePacket.StrDup(transType, 3), vin, traction, trailervin, vehicleNationality, vehicleTYpe, RTPN, owerSname, owersOrigID, ownerTel, RTOLN, VehicleMode, carColor, vehicleOrigID, driverInfo, guardsInfo, _
                                   approvedTonnage, ModulePacket.StrDup(dgType, 5), CARGOnAME, CARGOTONNAGE, TRANSPORTORIGIN, TRANSPORTDES, String.Format("{0}|{1}", TSSLSTARTTIME.ToFileTimeUtc, TSSLENDTIME.ToFileTimeUtc))
            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertVehicleInfoToString")
        End Try
        Return result
    End Function
    Public Function ConvertVehicleStatusInfoToString(ByVal transType As TransType, _
                                              ByVal vin As String, _
                                            ByVal vehicleNationality As String, _
                                            ByVal vehicleTYpe As EnumGBVehicleType, _
                                            ByVal RTPN As String, _
                                            ByVal owerSname As String, _
                                            ByVal owersOrigID As UInteger, _
                                            ByVal ownerTel As String, _
                                            ByVal RTOLN As String, _
                                            ByVal VehicleMode As String, _
                                            ByVal carColor As EnumCarColor, _
                                            ByVal vehicleOrigID As String, _
                                            ByVal driverInfo As String, _
                                            ByVal bussinessarea As EnumBussinessArea, _
                                            ByVal banlinetype As EnumBanLineType, _
                                            ByVal APPROVEDSEATS As String, _
                                            ByVal origin As String, _
                                            ByVal destination As String, _
                                            ByVal departurest As String, _
                                            ByVal desst As String) As String
        Dim result As String = String.Empty
        Try

            ' The bus-vehicle overload: its keys, including BUSSINESS_AREA, BANLINE_TYPE,
            ' APPROVED_SEATS, DEPARTURE_ST and DES_ST, are the ones the ForBus parser handles. The
            ' enum arguments are again formatted by name.
            result = String.Format("TRANS_TYPE:{0};VIN:={1};VEHICLE_NATIONALITY:={2};VEHICLE_TYPE:={3};RTPN:={4};OWERS_NAME:={5};OWERS_ORIG_ID:={6};OWERS_TEL:={7};RTOLN:={8};" & _
                                    "VEHICLE_MODE:={9};VEHICLE_COLOR:={10};VEHICLE_ORIG_ID:={11};DRIVER_INFO:={12};BUSSINESS_AREA:={13};BANLINE_TYPE:={14};" & _
                                    "APPROVED_SEATS:={15};ORIGIN:={16};DESTINATION:={17};DEPARTURE_ST:={18};DES_ST:={19}", _
                                    ModulePacket.StrDup(transType, 3), vin, vehicleNationality, vehicleTYpe, RTPN, owerSname, owersOrigID, ownerTel, RTOLN, _
                                    VehicleMode, carColor, vehicleOrigID, driverInfo, bussinessarea, banlinetype, _
                                   APPROVEDSEATS, origin, destination, departurest, _
                                   desst)
            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertVehicleInfoToString")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' 将司机信息转换成字符串
    ''' </summary>
    Public Function ConvertDriverInfoToString(ByVal driverName As String, _
                                              ByVal driverID As String, _
                                              ByVal driverTel As String) As String
        ' Joins the three fields with '|'. Since neither parser splits on '|', "A|1|2" reaches
        ' Driver_Info as one value; none of the parts may contain ';', ':' or '='.
        Return String.Format("{0}|{1}|{2}", driverName, driverID, driverTel)
    End Function
    ''' <summary>
    ''' 将押运员信息转换成字符串
    ''' </summary>
    Public Function ConvertGuardsInfoToString(ByVal guardName As String, _
                                              ByVal guardID As String, _
                                              ByVal guardTel As String) As String
        ' Same '|' joining as the driver string, producing the value that the track parser stores
        ' in Guards_Info.
        Return String.Format("{0}|{1}|{2}", guardName, guardID, guardTel)
    End Function

    '----------------------------------------------------------------------------------------------
    Public Function Batch_Slave_Rec_Down_Base_Msg(ByVal mc As MsgContentPlatform, ByVal itcp As TITCP) As ClassExgMsg
        Dim result As New ClassExgMsg
        Try
            Dim idx As Integer = 0
            With result
                result.VehicleNo = GetStringFromByteArray(mc.Msgbody, 21, idx)
                idx += 21
                .CarColor = mc.Msgbody(idx)
                idx += 1
                .SubDataType = GetShortFromByteArray(mc.Msgbody, idx)
                idx += 2
                idx += 4
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Base_Msg")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' The same header decoding as the overload above, taken from a raw byte array instead of a
    ''' MsgContentPlatform.
    ''' </summary>
    Public Function Batch_Slave_Rec_Down_Base_Msg(ByVal body() As Byte, ByVal itcp As TITCP) As ClassExgMsg
        Dim result As New ClassExgMsg
        Try
            Dim idx As Integer = 0
            With result
                result.VehicleNo = GetStringFromByteArray(body, 21, idx)
                idx += 21
                .CarColor = body(idx)
                idx += 1
                .SubDataType = GetShortFromByteArray(body, idx)
                idx += 2
                idx += 4
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Base_Msg")
        End Try
        Return result
    End Function

End Class
End Namespace
