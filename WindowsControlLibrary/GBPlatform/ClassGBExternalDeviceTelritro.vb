' Splits raw buffers from a terminal into device frames, decodes frames in the
' ClassExternalDevicePacket format, and reports trips and replies through events. GetSplit cuts a
' buffer wherever one frame's 55 AA end marker is followed by the next frame's 55 AA start and
' raises FoundSplit for each piece. BatchRecData takes one frame and dispatches on its command: a
' trip start is acknowledged, raises recTaxiLoadOn and stores a clone of the current message in
' RunHash under the terminal ID. A trip end or resend is decoded into a ClassTaxiRunningInfo,
' acknowledged and raised as recTaxiRunningInfoUpload. SaveCurrentData and ReadCurrentData write
' RunHash to a file and load it back.
#Region " Imports "

Imports System.IO
Imports System.Text
Imports System.Timers
Imports System.Xml.XPath

#End Region

Namespace GBPlatform

''' <summary>
''' 国标_拆分处理
''' </summary>
''' <remarks></remarks>
Public Class ClassGBExternalDeviceTelritro

#Region " 变量 "

    ''' <summary>
    ''' 截断后一个完整的包
    ''' </summary>
    ''' <param name="o"></param>
    ''' <param name="entirePacket"></param>
    ''' <param name="tid"></param>
    ''' <remarks></remarks>
    Public Event FoundSplit(ByVal o As Object, ByVal entirePacket() As Byte, ByVal tid As String, ByVal sm As ClassSendMsg, ByVal itcp As TITCP)

    ''' <summary>
    ''' 需要向终端发送数据
    ''' </summary>
    ''' <param name="o"></param>
    ''' <param name="tid"></param>
    ''' <param name="itcp"></param>
    ''' <param name="sendData"></param>
    ''' <remarks></remarks>
    Public Event NeedSendToTerminal(ByVal o As Object, ByVal tid As String, ByVal itcp As TITCP, ByVal sendData() As Byte)

#End Region

#Region " 截断 "

    ''' <summary>
    ''' Recurses once per boundary: the piece through splitIndex is raised, then the rest is split
    ''' again. For two back-to-back 12-byte frames the pattern starts at index 10, splitIndex is 11,
    ''' the first piece is 12 bytes and the other 12 go to the recursive call. oriRecBytes is only
    ''' carried along for the log message.
    ''' </summary>
    Sub GetSplit(ByVal recBytes() As Byte, ByVal tid As String, ByVal sm As ClassSendMsg, ByVal itcp As TITCP, ByVal oriRecBytes() As Byte)
        Try
            Dim splitIndex As Integer = FindSplit(recBytes)
            If splitIndex <> -1 Then
                Dim entirePacket(splitIndex) As Byte
                Array.Copy(recBytes, 0, entirePacket, 0, entirePacket.Length)

                ' The terminal ID is passed as both the sender and the tid argument.
                RaiseEvent FoundSplit(tid, entirePacket, tid, sm, itcp)

                If recBytes.Length > entirePacket.Length Then
                    ' A new array is always allocated, so the piece already handed to
                    ' FoundSplit keeps its contents.
                    entirePacket = New Byte((recBytes.Length - entirePacket.Length) - 1) {}
                    Array.Copy(recBytes, splitIndex + 1, entirePacket, 0, entirePacket.Length)
                    GetSplit(entirePacket, tid, sm, itcp, oriRecBytes)
                End If
            Else
                ' With no boundary left, whatever remains is raised as one piece, whether or not
                ' it is a whole frame.
                RaiseEvent FoundSplit(tid, recBytes, tid, sm, itcp)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSplit_TELRITRO" & ex.StackTrace & BitConverter.ToString(recBytes) & " oriRecBytes:" & BitConverter.ToString(oriRecBytes))
        End Try
    End Sub

    ''' <summary>
    ''' Returns i + 1, the second byte of the first marker, so the cut falls between the two
    ''' markers; buffers shorter than 4 bytes skip the loop and give -1.
    ''' </summary>
    Private Function FindSplit(ByVal b() As Byte) As Integer
        Try

            For i As Integer = 0 To b.Length - 4 Step 1
                If b(i) = &H55 And b(i + 1) = &HAA And b(i + 2) = &H55 And b(i + 3) = &HAA Then
                    Return i + 1
                End If
            Next

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FindSplit")
        End Try
        Return -1
    End Function

#End Region

#Region " 接收数据 "

    ''' <summary>
    ''' 单次营运结束后营运数据发送指令
    ''' </summary>
    ''' <param name="o"></param>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Public Event recTaxiRunningInfoUpload(ByVal o As Object, ByVal data() As Byte, ByVal tri As ClassTaxiRunningInfo, ByVal edr As EnumGBExternalDeviceCmd)

    ''' <summary>
    ''' 接客
    ''' </summary>
    ''' <param name="o"></param>
    ''' <param name="data"></param>
    ''' <param name="tid"></param>
    ''' <remarks></remarks>
    Public Event recTaxiLoadOn(ByVal o As Object, ByVal data() As Byte, ByVal tid As String)

#End Region

#Region " 批量接收、计价器数据 "

    ''' <summary>
    ''' RunHash maps each terminal ID to a clone of the message that came with its last trip-start
    ''' command; this file in the application directory is where SaveCurrentData writes it and
    ''' ReadCurrentData reads it.
    ''' </summary>
    Dim taxiRunHashFile As String = My.Application.Info.DirectoryPath & "\taxiRunHashFile.mem"
    ''' <summary>
    ''' 正在运营的车辆
    ''' key:终端ID
    ''' value:最近一次的运营情况载客上
    ''' </summary>
    ''' <remarks></remarks>
    Private RunHash As Hashtable = Hashtable.Synchronized(New Hashtable())

    ''' <summary>
    ''' FileMode.Create is handed to the helper, which for a file stream means any existing file is
    ''' replaced by the current table.
    ''' </summary>
    Sub SaveCurrentData()
        Try
            My.Application.Log.WriteEntry("正在保存出租车运行状态数据，共：" & RunHash.Count)
            ModulePublicFunction.SaveMemFileFromHashtable(taxiRunHashFile, RunHash, "SaveCurrentData_taxiRunHashFile", FileMode.Create)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveCurrentData")
        End Try
    End Sub

    ''' <summary>
    ''' RunHash is replaced only when the reader returns a table, and that table is used as
    ''' returned, without a Hashtable.Synchronized wrapper here; on error the existing table stays.
    ''' </summary>
    Sub ReadCurrentData()
        Try
            My.Application.Log.WriteEntry("正在读取状态数据")

            Dim hash As Hashtable = ModulePublicFunction.ReadMemFile2Hashtable(taxiRunHashFile)
            If Not hash Is Nothing Then
                RunHash = hash
            End If

            My.Application.Log.WriteEntry("状态数据读取完成")
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadCurrentData")
        End Try
    End Sub

    ''' <summary>
    ''' 单次营运结束后营运数据发送指令
    ''' </summary>
    ''' <param name="edp"></param>
    ''' <param name="endSm"></param>
    ''' <param name="tid"></param>
    ''' <param name="recBytes"></param>
    ''' <remarks></remarks>
    Private Sub BatchRecYingYunData(ByVal edp As ClassExternalDevicePacket, ByVal beginSm As ClassSendMsg, ByVal endSm As ClassSendMsg, ByVal tid As String, ByVal recBytes() As Byte, ByVal pingJia As EnumPingJiaQi, ByVal deviceCmd As EnumGBExternalDeviceCmd, ByVal itcp As TITCP)
        ' The record is the body minus its last 2 bytes and is read at fixed offsets: vehicle
        ' number 6, strings of 16 and 19, start time 5 BCD bytes, end time 2, BCD amounts, a
        ' 4-byte counter, and the pay mode at offset 65, so it needs 66 bytes. A short body or a
        ' bad value throws, and the catch sends the error reply instead of raising the event.
        Try
            Dim msgCurrentIndex As Integer = 0

            Dim msgBytes() As Byte = {}
            ' A body under 2 bytes gives a negative size, and Array.Resize then throws into the
            ' error path.
            Array.Resize(msgBytes, edp.data.Length - 2)
            Array.Copy(edp.data, msgCurrentIndex, msgBytes, 0, msgBytes.Length)

            msgCurrentIndex = 0
            Dim infoBytes() As Byte = msgBytes

            msgCurrentIndex = 0
            Dim vehicleNo As String = Text.Encoding.ASCII.GetString(infoBytes, msgCurrentIndex, 6)
            msgCurrentIndex = msgCurrentIndex + 6
            Dim yingYunZheng As String = ModulePacket.GetStringFromByteArrayAscii(infoBytes, 16, msgCurrentIndex)
            msgCurrentIndex = msgCurrentIndex + 16
            Dim zhiGeZheng As String = ModulePacket.GetStringFromByteArrayAscii(infoBytes, 19, msgCurrentIndex)
            msgCurrentIndex = msgCurrentIndex + 19

            Dim beginDay As DateTime = ModulePacket.GetDateFromBCDStrYYMMDDHHmm(infoBytes, 5, msgCurrentIndex)
            ' The end time carries only hour and minute in BCD: Hex turns &H23 into "23", which is
            ' hour 23. Its date is taken from beginDay, or the next day when it falls before beginDay.
            msgCurrentIndex = msgCurrentIndex + 5
            ''欠时分
            Dim endDate As DateTime = New DateTime(beginDay.Year, beginDay.Month, beginDay.Day, Hex(infoBytes(msgCurrentIndex)), Hex(infoBytes(msgCurrentIndex + 1)), 0)
            If endDate < beginDay Then
                endDate = endDate.AddDays(1)
            End If
            msgCurrentIndex = msgCurrentIndex + 2

            ' The BCD digits are read as a number and divided by 10, so if GetBCDStr returns
            ' 001234 the value is 123.4.
            Dim countDistance As Decimal = CDbl(ModulePacket.GetBCDStr(infoBytes, 3, msgCurrentIndex)) / 10
            msgCurrentIndex = msgCurrentIndex + 3
            Dim loadOffDistance As Decimal = CDbl(ModulePacket.GetBCDStr(infoBytes, 2, msgCurrentIndex)) / 10
            msgCurrentIndex = msgCurrentIndex + 2
            Dim extendFei As Decimal = CDbl(ModulePacket.GetBCDStr(infoBytes, 3, msgCurrentIndex)) / 10
            msgCurrentIndex = msgCurrentIndex + 3

            ' The first byte is minutes and the second seconds, so BCD 05 and 30 give 5 * 60 + 30
            ' = 330 seconds.
            Dim weiTimeSecond As Integer = CDbl(ModulePacket.GetBCDStr(infoBytes, 1, msgCurrentIndex)) * 60 + CDbl(ModulePacket.GetBCDStr(infoBytes, 1, msgCurrentIndex + 1))
            msgCurrentIndex = msgCurrentIndex + 2

            Dim tradeFei As Decimal = CDbl(ModulePacket.GetBCDStr(infoBytes, 3, msgCurrentIndex)) / 10
            msgCurrentIndex = msgCurrentIndex + 3
            Dim currentCarNumber As UInt32 = ModulePacket.GetUInt32FromByteArray(infoBytes, msgCurrentIndex)
            msgCurrentIndex = msgCurrentIndex + 4
            Dim tradeType As EnumTaxiPayMode = infoBytes(msgCurrentIndex)
            msgCurrentIndex = msgCurrentIndex + 1

            Dim tri As New ClassTaxiRunningInfo
            With tri
                .beginDate = beginDay  ''年月日
                .countDistance = countDistance
                .createDate = Now
                .currentCarNumber = currentCarNumber
                .dianZhaoID = 0
                .endDate = endDate
                .extendFei = extendFei
                .loadOffDistance = loadOffDistance
                .pingJia = pingJia
                .pingJiaID = 0
                ' Positions are filled only for the trip-end command, the start from the message
                ' stored in RunHash at trip start and the end from the current message; the resend
                ' command gets neither.
                If deviceCmd = EnumGBExternalDeviceCmd.单次营运结束后营运数据发送指令 Then
                    If Not endSm Is Nothing Then
                        .endLat = endSm.MyRecLatitude
                        .endLng = endSm.MyRecLongtitude
                    End If
                    If Not beginSm Is Nothing Then
                        .startLat = beginSm.MyRecLatitude
                        .startLng = beginSm.MyRecLongtitude
                    End If
                End If
                .terminalID = tid
                .tradeFei = tradeFei
                .tradeType = tradeType
                .vehicleNo = vehicleNo
                .weiTimeSecond = weiTimeSecond
                .yingYunID = 0
                .yingYunZheng = yingYunZheng
                .zhiGeZheng = zhiGeZheng
            End With

            ''发送ACK
            SendACKToDevice(edp.manualFlag, edp.deviceType, deviceCmd, GetRunOverAck(EnumGBExternalDeviceResult.执行正确), itcp, tid)

            ' The success reply goes out before the event, so an exception thrown by a handler
            ' reaches the catch and a second, error reply is sent.
            RaiseEvent recTaxiRunningInfoUpload(Me, recBytes, tri, deviceCmd)

        Catch ex As Exception
            ''发送ACK
            SendACKToDevice(edp.manualFlag, edp.deviceType, deviceCmd, GetRunOverAck(EnumGBExternalDeviceResult.执行错误), itcp, tid)
        End Try
    End Sub

    ''' <summary>
    ''' Frames that fail ClassExternalDevicePacket.FromBytes, and commands other than the three
    ''' handled, are dropped with no reply.
    ''' </summary>
    Public Sub BatchRecData(ByVal recBytes() As Byte, ByVal tid As String, ByVal pingJia As EnumPingJiaQi, ByVal sm As ClassSendMsg, ByVal itcp As TITCP)
        ''根据Code
        Dim edp As New ClassExternalDevicePacket
        Dim retBool As Boolean = edp.FromBytes(recBytes)
        If retBool = True Then
            Select Case edp.cmd
                Case EnumGBExternalDeviceCmd.单次营运结束后营运数据发送指令 ''顺路
                    ' The Hashtable indexer yields Nothing for a terminal with no recorded start,
                    ' and the record then has no start position. The entry is not removed here, so
                    ' a later end without a new start reuses it.
                    Dim preRunSm As ClassSendMsg = RunHash(tid)
                    BatchRecYingYunData(edp, preRunSm, sm, tid, recBytes, pingJia, EnumGBExternalDeviceCmd.单次营运结束后营运数据发送指令, itcp)
                Case EnumGBExternalDeviceCmd.单次营运开始通知指令 ''顺路
                    ''发送ACK
                    SendACKToDevice(edp.manualFlag, edp.deviceType, EnumGBExternalDeviceCmd.单次营运开始通知指令, GetRunOverAck(EnumGBExternalDeviceResult.执行正确), itcp, tid)

                    RaiseEvent recTaxiLoadOn(Me, recBytes, tid)
                    ' The state is set before cloning, so the stored clone is taken after this
                    ' change.
                    sm.LastLoadOnState = EnumLoadOnState.正转
                    Dim preRunSm As ClassSendMsg = RunHash(tid)
                    ' An existing entry is overwritten, so only the latest start per terminal is
                    ' kept.
                    If preRunSm Is Nothing Then
                        RunHash.Add(tid, sm.Clone)
                    Else
                        RunHash(tid) = sm.Clone
                    End If
                Case EnumGBExternalDeviceCmd.计价器营运数据补传指令
                    BatchRecYingYunData(edp, Nothing, sm, tid, recBytes, pingJia, EnumGBExternalDeviceCmd.计价器营运数据补传指令, itcp)

            End Select
        End If
    End Sub


    ''' <summary>
    ''' Builds the one-byte reply body from the result code, narrowed to a byte.
    ''' </summary>
    Function GetRunOverAck(ByVal result As EnumGBExternalDeviceResult) As Byte()
        Return {result}
    End Function

    ''' <summary>
    ''' Echoes the received manual flag and device type with the same command; a one-byte body makes
    ''' a 12-byte frame. NeedSendToTerminal gets the body array as its sender, and the frame is also
    ''' returned.
    ''' </summary>
    Function SendACKToDevice(ByVal manualFlag As Byte, ByVal deviceType As Byte, ByVal cmd As EnumGBExternalDeviceCmd, ByVal data() As Byte, ByVal itcp As TITCP, ByVal tid As String) As Byte()
        Dim edp As New ClassExternalDevicePacket
        edp.data = data
        edp.cmd = cmd
        edp.manualFlag = manualFlag
        edp.deviceType = deviceType
        Dim sendData() As Byte = edp.ToBytes
        RaiseEvent NeedSendToTerminal(data, tid, itcp, sendData)
        Return sendData
    End Function
#End Region


End Class

End Namespace
