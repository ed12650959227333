' Keeps an in-memory list of logged-in terminals keyed by SIM card number and sends messages to
' them through one shared ClassSendMsgToTerminal instance. Add registers or replaces a terminal's
' login record, Update and SendHeart refresh it, and Remove drops it. All of them find the record
' with GetTerminalIndex. The SendMsgToTerminal overloads send only to a terminal already in the
' list, using the TITCP stored for it so outgoing messages carry that terminal's protocol version.
' Every method except SendHeart and the property accessors writes exceptions to the application
' log and returns normally instead of rethrowing.
Namespace GBPlatform
''' <summary>
''' 终端管理信息
''' </summary>
''' <remarks></remarks>
Public Class ClassTerminalManager
    Private vehicleControlManagerValue As ClassVehicleControlManager  '车辆控制管理
    ''' <summary>
    ''' Exposed through CrcTerminal, but the send and heartbeat methods here do not use it. They
    ''' take the serial-number generator as a parameter, so the caller decides which generator
    ''' numbers each message.
    ''' </summary>
    Private crcTerminalValue As New ClassCrcSendByte(30000)
    Private smtt As New ClassSendMsgToTerminal ''发送到终端
    ''' <summary>
    ''' Holds at most one entry per SimCard as long as entries arrive only through Add, because Add
    ''' replaces a match instead of appending.
    ''' </summary>
    Private terminalLoginList As New List(Of ClassTerminalLogInInfo)

#Region " 公共接口 "

    ''' <summary>
    ''' 车辆控制管理
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property vehicleControlManager() As ClassVehicleControlManager
        Get
            Return vehicleControlManagerValue
        End Get
        Set(ByVal value As ClassVehicleControlManager)
            vehicleControlManagerValue = value
        End Set
    End Property
    ''' <summary>
    ''' 发送到终端下行流水号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CrcTerminal() As ClassCrcSendByte
        Get
            Return crcTerminalValue
        End Get
        Set(ByVal value As ClassCrcSendByte)
            crcTerminalValue = value
        End Set
    End Property

#End Region

#Region " 终端登录管理 "

    ''' <summary>
    ''' 终端心跳
    ''' </summary>
    ''' <param name="mc">消息内容</param>
    ''' <param name="crcList">下行流水号生成器</param>
    ''' <remarks></remarks>
    Public Sub SendHeart(ByVal mc As ClassGBMsgContent, ByVal crcList As ClassCrcSendByte)
        ''回复确认
        smtt.SendNormalACKToTerminal(mc.SimCard, mc.TITCP, crcList, mc.SerialNo, EnumGBMsgDefine.终端心跳, EnumACKResult.成功_确认)
        ' The acknowledgement is sent even when the terminal is not in the list. Update then
        ' refreshes only an existing entry, so a heartbeat never registers a new terminal.
        Update(mc)
    End Sub

    ''' <summary>
    ''' 更新终端信息
    ''' </summary>
    ''' <param name="mc"></param>
    ''' <remarks></remarks>
    Public Sub Update(ByVal mc As ClassGBMsgContent)
        Try
            Dim ti As Integer = GetTerminalIndex(mc.SimCard)
            ' A SimCard not found in the list (index -1) is ignored rather than added.
            If ti <> -1 Then
                With terminalLoginList.Item(ti)
                    .TITCP = mc.TITCP '更新版本
                    ' Records local wall-clock time, not UTC, as the last communication moment.
                    .LastEventTime = Now()
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTerminalManager_Update")
        End Try
    End Sub
    ''' <summary>
    ''' 根据simcard添加终端信息
    ''' </summary>
    ''' <param name="mc"></param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal mc As ClassGBMsgContent)
        Try
            ' Looked up before building the record so that an existing SimCard is overwritten in
            ' place and keeps its position in the list.
            Dim ti As Integer = GetTerminalIndex(mc.SimCard)
            Dim tli As New ClassTerminalLogInInfo
            With tli
                .TITCP = mc.TITCP '更新版本
                .LastEventTime = Now()
                .SimCard = mc.SimCard
            End With
            If ti <> -1 Then
                ' The whole record is replaced, so any LastPosInfo held by the previous entry is
                ' lost.
                Me.terminalLoginList.Item(ti) = tli
            Else
                Me.terminalLoginList.Add(tli)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "TM_Add")
        End Try
    End Sub
    ''' <summary>
    ''' 根据simcard删除终端信息
    ''' </summary>
    ''' <param name="mc"></param>
    ''' <remarks></remarks>
    Public Sub Remove(ByVal mc As ClassGBMsgContent)
        Try
            Dim ti As Integer = GetTerminalIndex(mc.SimCard)
            ' A negative index means not found, so removing an unknown terminal does nothing.
            If ti >= 0 Then
                Me.terminalLoginList.RemoveAt(ti)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "TM_Remove")
        End Try
    End Sub
#End Region

#Region " 私有函数 "

    ''' <summary>
    ''' 根据simCard获取终端在terminalLoginList列表里的位置
    ''' </summary>
    ''' <param name="simCard">手机卡号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTerminalIndex(ByVal simCard As String) As Integer
        ' A linear scan that returns the first position whose SimCard equals the argument. With
        ' the list built by Add there is only one match. The cost grows with the number of
        ' logged-in terminals, and every Update, Add, Remove and send pays it.
        Try
            Dim i As Integer = 0
            Do While i < terminalLoginList.Count
                With terminalLoginList.Item(i)
                    If .SimCard = simCard Then
                        Return i
                    End If
                End With
                i += 1
            Loop
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTerminalIndex")
        End Try
        ' Reached both when no entry matches and after a logged exception, so callers cannot tell
        ' the two apart. -1 is the value every caller checks.
        Return -1
    End Function

#End Region

#Region " 向终端发送 "

    ''' <summary>
    ''' 向指定终端发送信息
    ''' </summary>
    ''' <param name="msgId">消息Id</param>
    ''' <param name="terminalID">终端Id</param>
    ''' <param name="msgBody">消息内容</param>
    ''' <remarks></remarks>
    Public Sub SendMsgToTerminal(ByVal msgId As EnumGBMsgDefine, ByVal terminalID As String, ByVal msgBody() As Byte, ByVal terminalCrcList As ClassCrcSendByte, ByVal qd As ClassQuestionDownload)
        Try
            Dim ti As Integer = GetTerminalIndex(terminalID)
            ' A message to a terminal that has not logged in is dropped silently, with nothing
            ' logged.
            If ti <> -1 Then
                With terminalLoginList.Item(ti)
                    ' Differs from the next overload only in passing qd on to BatchSendMsg. Both
                    ' request an acknowledgement.
                    smtt.BatchSendMsg(msgId, .SimCard, msgBody, .TITCP, terminalCrcList, EnumGBIsNeedAck.需要确认, qd) '发送信息带上版本号.
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendMsgToTerminal")
        End Try
    End Sub
    ''' <summary>
    ''' 向指定终端发送信息
    ''' </summary>
    ''' <param name="msgId">消息Id</param>
    ''' <param name="terminalID">终端Id</param>
    ''' <param name="msgBody">消息内容</param>
    ''' <remarks></remarks>
    Public Sub SendMsgToTerminal(ByVal msgId As EnumGBMsgDefine, ByVal terminalID As String, ByVal msgBody() As Byte, ByVal terminalCrcList As ClassCrcSendByte)
        Try
            Dim ti As Integer = GetTerminalIndex(terminalID)
            If ti <> -1 Then
                With terminalLoginList.Item(ti)
                    smtt.BatchSendMsg(msgId, .SimCard, msgBody, .TITCP, terminalCrcList, EnumGBIsNeedAck.需要确认) '发送信息带上版本号.
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendMsgToTerminal")
        End Try
    End Sub


    ''' <summary>
    ''' 向指定终端发送消息
    ''' </summary>
    ''' <param name="msgId">消息Id</param>
    ''' <param name="terminalID">终端Id</param>
    ''' <remarks></remarks>
    Public Sub SendMsgToTerminal(ByVal msgId As EnumGBMsgDefine, ByVal terminalID As String, ByVal terminalCrcList As ClassCrcSendByte)
        Try
            Dim ti As Integer = GetTerminalIndex(terminalID)
            If ti <> -1 Then
                With terminalLoginList.Item(ti)
                    ' Declaring msgBody(0) gives one element. Resizing it to 0 leaves a
                    ' zero-length array, so the message goes out with an empty body rather than a
                    ' single zero byte.
                    Dim msgBody(0) As Byte
                    Array.Resize(msgBody, 0)
                    smtt.BatchSendMsg(msgId, .SimCard, msgBody, .TITCP, terminalCrcList, EnumGBIsNeedAck.需要确认) '发送信息带上版本号.
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendMsgToTerminal")
        End Try
    End Sub

#End Region

End Class

''' <summary>
''' 表示部标终端的登录信息
''' </summary>
''' <remarks></remarks>
Public Class ClassTerminalLogInInfo

    Private simCardValue As String
    ''' <summary>
    ''' Each login record gets its own TITCP instance by default. Add overwrites it with the one
    ''' taken from the message.
    ''' </summary>
    Private ItcpValue As New TITCP("ClassTerminalManager")
    Private lastEventTimeValue As DateTime
    Private lastPosInfoValue As String

    Public Property SimCard() As String
        Get
            Return simCardValue
        End Get
        Set(ByVal value As String)
            simCardValue = value
        End Set
    End Property
    ''' <summary>
    ''' 终端协议版本.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TITCP() As TITCP
        Get
            Return ItcpValue
        End Get
        Set(ByVal value As TITCP)
            ItcpValue = value
        End Set
    End Property

    ''' <summary>
    ''' 最后通讯时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastEventTime() As DateTime
        Get
            Return lastEventTimeValue
        End Get
        Set(ByVal value As DateTime)
            lastEventTimeValue = value
        End Set
    End Property

    ''' <summary>
    ''' 最后定位信息
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastPosInfo() As String
        Get
            Return lastPosInfoValue
        End Get
        Set(ByVal value As String)
            lastPosInfoValue = value
        End Set
    End Property


End Class
End Namespace
