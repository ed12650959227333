' Handles the byte stream from one kind of taxi meter device. GetSplit cuts a received buffer into
' frames at each 55 CC 55 AA marker and raises FoundSplit for each piece. BatchRecData parses one
' frame, dispatches on its command, and raises events for trip records, remote price-change
' results and load-status changes. Trip records are answered at once: SendTradeACKToDevice builds
' the reply body, and SendACKToDevice frames it and raises NeedSendToTerminal. RunHash keeps one
' message per terminal ID; status packets and SetLoadOnHash write it, trip records read it as the
' start position, and SaveCurrentData and ReadCurrentData persist it.
Namespace GBPlatform
Public Class ClassGBExternalDeviceGALTEVEX
    Public Event FoundSplit(ByVal o As Object, ByVal entirePacket() As Byte, ByVal tid As String, ByVal sm As ClassSendMsg, ByVal itcp As TITCP)
    Public Event NeedSendToTerminal(ByVal o As Object, ByVal tid As String, ByVal itcp As TITCP, ByVal sendData() As Byte)

    ''' <summary>
    ''' Each piece ends at the CC of a marker, so the next piece begins with 55 AA. For example,
    ''' with 0A 55 CC 55 AA 0B, FindSplit gives 2, the first piece is 0A 55 CC, and the recursion
    ''' gets 55 AA 0B, which has no marker and is raised whole. The tail is shorter every time
    ''' because sp is at least 1, so the recursion ends; a buffer with no marker, including an empty
    ''' one, is raised unchanged.
    ''' </summary>
    Public Sub GetSplit(ByVal recBytes() As Byte, ByVal tid As String, ByVal sm As ClassSendMsg, ByVal itcp As TITCP)
        Try
            Dim sp As Integer = FindSplit(recBytes)
            If sp <> -1 Then
                Dim entirebytes(sp) As Byte
                Array.Copy(recBytes, 0, entirebytes, 0, entirebytes.Length)
                ' The sender argument passed here is the terminal ID string rather than Me.
                RaiseEvent FoundSplit(tid, entirebytes, tid, sm, itcp)

                ' A new array holds the remainder, which starts at sp + 1.
                entirebytes = New Byte((recBytes.Length - entirebytes.Length) - 1) {}
                Array.Copy(recBytes, sp + 1, entirebytes, 0, entirebytes.Length)

                GetSplit(entirebytes, tid, sm, itcp)
            Else
                RaiseEvent FoundSplit(tid, recBytes, tid, sm, itcp)
            End If
        Catch ex As Exception
            ' An exception stops the remaining pieces from being raised; the log entry carries the
            ' stack trace and the whole buffer in hex.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSplit_galtevex" & ex.StackTrace & BitConverter.ToString(recBytes))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the marker's CC byte, one past where the marker starts, or -1 when
    ''' there is no marker. The bound b.Length - 3 still tests the last possible start, b.Length -
    ''' 4, and buffers shorter than four bytes give -1. A null array throws inside the Try, is
    ''' logged, and also gives -1.
    ''' </summary>
    Private Function FindSplit(ByVal b() As Byte) As Integer
        Try
            Dim i As Integer = 0
            While i < b.Length - 3
                If b(i) = &H55 And b(i + 1) = &HCC And b(i + 2) = &H55 And b(i + 3) = &HAA Then
                    Return i + 1
                End If
                i = i + 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FindSplit")
        End Try
        Return -1
    End Function

    Public Event recTaxiRunningInfoUpload(ByVal o As Object, ByVal data() As Byte, ByVal tri As ClassTaxiRunningInfo, ByVal edr As EnumGBExternalDeviceCmdGALTEVEX) '获取营运数据
    Public Event recTaxiTiaoJiaResult(ByVal o As Object, ByVal data() As Byte, ByVal edr As ClassExternalDevicePacketGALTEVEX, ByVal tjr As EnumTiaoJiaResult, ByVal tid As String, ByVal sm As ClassSendMsg, ByVal itcp As TITCP)    '获取远程调价结果
    Public Event recTaxiLoadOn(ByVal o As Object, ByVal data() As Byte, ByVal tid As String)

    ''' <summary>
    ''' Snapshot file for RunHash, placed in the application's directory.
    ''' </summary>
    Dim taxiRunHashFile As String = My.Application.Info.DirectoryPath & "\taxiRunHashFileGALTEVEX.mem"

    ''' <summary>
    ''' FileMode.Create replaces any earlier snapshot, so the file holds only the table as of the
    ''' last save.
    ''' </summary>
    Public Sub SaveCurrentData()
        Try
            My.Application.Log.WriteEntry("正在保存出租车运行状态数据，共：" & RunHash.Count)
            SaveMemFileFromHashtable(taxiRunHashFile, RunHash, "SaveCurrentData_taxiRunHashFile", IO.FileMode.Create)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveCurrentData")
        End Try
    End Sub

    ''' <summary>
    ''' When the reader returns Nothing, the current table is kept; otherwise the table read from
    ''' the file replaces RunHash wholesale.
    ''' </summary>
    Public Sub ReadCurrentData()
        Try
            My.Application.Log.WriteEntry("正在读取状态数据")
            Dim tempHash As Hashtable
            tempHash = ReadMemFile2Hashtable(taxiRunHashFile)
            If Not tempHash Is Nothing Then runHash = tempHash
            My.Application.Log.WriteEntry("状态数据读取完成")
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadCurrentData")
        End Try
    End Sub

    ''' <summary>
    ''' Reads at fixed offsets from data index 3: driver code 4 bytes, plate 6, current distance 2,
    ''' begin time 6, end hour and minute 2, price 2, trip distance 2, wait time 3, fare 3, and the
    ''' pay mode at index 33, so the data area needs at least 34 bytes. The ACK goes out before the
    ''' event. A parse failure still acknowledges, with an empty driver code and plate and the same
    ''' result code, but raises no event.
    ''' </summary>
    Private Sub BatchRecYingYunData(ByVal edp As ClassExternalDevicePacketGALTEVEX, ByVal beginSm As ClassSendMsg, ByVal endSm As ClassSendMsg, ByVal tid As String, ByVal recBytes() As Byte, ByVal pingJia As EnumPingJiaQi, ByVal deviceCmd As EnumGBExternalDeviceCmdGALTEVEX, ByVal itcp As TITCP)
        Try
            '2、 数据接收
            '序号编号 1234 字段含义 BCD编码 字段描述
            '01 F1F2F3F4 出租车司机人员从业资格证书编号 是否存储取决于所选密码仪具体身份识别方式，不足4字节时前面自动补0. 参见附件5.
            Dim index As Integer
            Dim driveCode As String
            index = 3
            driveCode = GetBCDStr(edp.data, 4, index)
            index = index + 4
            '02 V1V2V3V4V5V6 	车辆牌照号码 ASCII码表示，具体格式由地方质量技术监督部门和地方运管部门共同规定。不足6位时，前面补空格(0x20)。不存储则全填0，参见附件3.
            Dim sVno As String
            sVno = System.Text.Encoding.ASCII.GetString(edp.data, index, 6)
            index = index + 6

            '03 J1J2J3 当前里程 单位：0.1千米
            Dim currDistance As Decimal
            ' The digit string is divided by 10, so a value of 1234 gives 123.4 kilometres; price
            ' and fare are divided by 100 the same way.
            currDistance = GetBCDStr(edp.data, 2, index) / 10 : index = index + 2

            '04 Y1Y2Y3Y4M1M2D1D2h1h2m1m2 营运开始时间 年月日时分，每字节采用BCD编码，时间采用24h制。
            Dim beginDate As Date
            beginDate = GetDateFromBCDStrYYYYMMDDHHmm(edp.data, 6, index) : index = index + 6
            '05 Y1Y2Y3Y4M1M2D1D2h1h2m1m2 营运结束时间 同上
            Dim endDate As Date
            ' Only hour and minute are sent, so the end takes the begin date's day, or the next
            ' day when that would fall before the begin time. Hex turns a
            ' BCD byte into its digits: &H23 gives 23.
            endDate = New Date(beginDate.Year, beginDate.Month, beginDate.Day, Hex(edp.data(index)), Hex(edp.data(index + 1)), 0) : index = index + 2
            ' For example, a begin time of 23:50 with end bytes 00 10 gives 00:10 on the same day,
            ' which is earlier, so the end moves to 00:10 the next day.
            If endDate < beginDate Then endDate = endDate.AddDays(1)
            '06 W1W2 单价 采用BCD编码，单位：元，精确到0.01元
            Dim price As Decimal
            price = GetBCDStr(edp.data, 2, index) / 100 : index = index + 2

            '07 P1P2P3 营运里程 采用BCD编码，单位：千米，精确到0.1千米
            Dim countDistance As Decimal
            countDistance = GetBCDStr(edp.data, 2, index) / 10 : index = index + 2

            ' Each byte is read as two BCD digits for hours, minutes and seconds, so 01 30 15
            ' gives 1*3600 + 30*60 + 15 = 5415 seconds.
            Dim waitTimeSecond As Decimal
            '08 T1T2T3 等待时间 单位：秒，高位在前。
            waitTimeSecond = Hex(edp.data(0 + index)) * 3600 + Hex(edp.data(1 + index)) * 60 + Hex(edp.data(2 + index)) : index = index + 3
            '09 A1A2A3 总金额 单位：元，采用BCD编码，精确到0.01元。
            Dim tradeFei As Decimal
            tradeFei = GetBCDStr(edp.data, 3, index) / 100 : index = index + 3

            Dim tradeType As EnumTaxiPayMode
            '10 T 付款方式 参见附件14，1字节。
            tradeType = edp.data(index)

            Dim tri As New ClassTaxiRunningInfo '调用路径版本前的上传营运数据
            With tri
                .beginDate = beginDate '出租车载客开始时间
                .countDistance = countDistance
                .createDate = Now '创建时间
                .currentCarNumber = 0 '补空车标志时，补空车次数
                .dianZhaoID = 0 '电召 ID
                .endDate = endDate '出租车载客结束时间
                .extendFei = 0 '租车费
                .loadOffDistance = currDistance
                .pingJia = pingJia '评价器 ID
                .pingJiaID = 0 '评价器ID
                ' Positions are set only for a live trip record. The start comes from this
                ' terminal's RunHash entry and the end from the message that carried this frame;
                ' compensation records keep default positions.
                If deviceCmd = EnumGBExternalDeviceCmdGALTEVEX.单笔营运数据上报 Then
                    If Not endSm Is Nothing Then
                        .endLat = endSm.MyRecLatitude '结束位置纬度
                        .endLng = endSm.MyRecLongtitude '结束位置经度坐标(单位 1/10000000 度)
                    End If

                    If Not beginSm Is Nothing Then
                        .startLat = beginSm.MyRecLatitude '起始位置纬度
                        .startLng = beginSm.MyRecLongtitude '起始位置经度坐标(单位 1/10000000 度)
                    End If
                End If
                .terminalID = tid '终端ID
                .tradeFei = tradeFei
                .tradeType = tradeType
                .vehicleNo = sVno '车辆牌号
                .weiTimeSecond = waitTimeSecond '等待时间
                .yingYunID = 0 '营运对象 ID
                .yingYunZheng = driveCode '营运对象从业资格证书
                .zhiGeZheng = driveCode '驾驶员资格证
            End With
            SendTradeACKToDevice(deviceCmd, edp.serialNo, driveCode, sVno, EnumGBExternalDeviceResultGALTEVEX.接收成功, itcp, tid, edp)
            RaiseEvent recTaxiRunningInfoUpload(Me, recBytes, tri, deviceCmd)
        Catch ex As Exception
            SendTradeACKToDevice(deviceCmd, edp.serialNo, "", "", EnumGBExternalDeviceResultGALTEVEX.接收成功, itcp, tid, edp)
        End Try

    End Sub

    ''' <summary>
    ''' Stores sm.Clone as this terminal's entry, replacing any earlier one. The next trip record
    ''' reads that entry as its start position.
    ''' </summary>
    Public Sub SetLoadOnHash(ByVal tid As String, ByVal sm As ClassSendMsg)
        If Not RunHash Is Nothing Then
            Dim preRunSm As ClassSendMsg
            preRunSm = CType(RunHash(tid), ClassSendMsg)
            If preRunSm Is Nothing Then
                RunHash.Add(tid, sm.Clone)
            Else
                RunHash(tid) = sm.Clone
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keyed by terminal ID. The value is the message stored at the last load-status change or
    ''' SetLoadOnHash call.
    ''' </summary>
    Private RunHash As Hashtable = Hashtable.Synchronized(New Hashtable)     '保持出租车运行数据，一个出租车ID对应一个运行状态，每次收到GPS数据，就会更新该值
    ''' <summary>
    ''' Frames that FromBytes rejects, and commands not listed here, are dropped with no reply and
    ''' no log entry. Only trip records get an acknowledgement.
    ''' </summary>
    Public Sub BatchRecData(ByVal recBytes() As Byte, ByVal tid As String, ByVal pingJia As EnumPingJiaQi, ByVal sm As ClassSendMsg, ByVal itcp As TITCP)
        Try
            Dim edp As New ClassExternalDevicePacketGALTEVEX
            If edp.FromBytes(recBytes) Then
                With edp
                    Select Case .cmd
                        Case EnumGBExternalDeviceCmdGALTEVEX.单笔营运数据上报
                            Dim beginSm As ClassSendMsg
                            beginSm = CType(RunHash(tid), ClassSendMsg)
                            BatchRecYingYunData(edp, beginSm, sm, tid, recBytes, pingJia, EnumGBExternalDeviceCmdGALTEVEX.单笔营运数据上报, itcp)
                        Case EnumGBExternalDeviceCmdGALTEVEX.远程调价下发回复 '不需要应答，需要取出该操作码内含操作结果
                            Dim index As Integer
                            index = 3
                            ' The result code is data byte 3, passed on as EnumTiaoJiaResult; the
                            ' sender argument here is the raw frame.
                            RaiseEvent recTaxiTiaoJiaResult(recBytes, recBytes, edp, edp.data(index), tid, sm, itcp)
                        Case EnumGBExternalDeviceCmdGALTEVEX.计价器状态
                            'AA AA AA AA 04 29 06 09 17 15 15 C1 01 C4 2D 01 69 
                            'aa aa aa aa 04 29 06 09 17 20 51 c4 01 c5 39 00 7c
                            '2013年06月08日：
                            'AA AA AA AA 04 22 00 00 00 00 00 36 32 30 30 38 38 31 00 01 99
                            'AA AA AA AA 04 25 06 08 08 36 19 36 32 30 30 38 36 38 00 00 60
                            'AA AA AA AA 04 25 06 08 10 31 54 36 32 30 30 38 36 38 00 00 62
                            '01为在线.
                            My.Application.Log.WriteEntry(String.Format("收到计价器状态,tid:{0},pingJia:{1},recBytes:{2}", tid, pingJia, BitConverter.ToString(recBytes)))
                            Dim azDate As String
                            Dim index As Integer
                            index = 3
                            ' Layout from data index 3: install date 4 bytes, plate 6, run flag at
                            ' index 13, and load flag at index 14.
                            azDate = GetBCDStr(edp.data, 4, index) : index = index + 4 '安装到车上的日期。到“日”，如果没有则为000000 
                            Dim vno As String
                            vno = GetStringFromByteArrayAscii(edp.data, 6, index) : index = index + 6 '出租车牌照号（暂时为六位，不足六位右补空格）
                            Dim runFlag As Byte
                            runFlag = edp.data(index) : index = index + 1 '运行计价状态: &H00:00000001, 用bit位来表示，空闲计时/计程=0/0; 载客计时/计程=0/1; 暂停计时=1/0;   遥控计时/计程 =1/1;‘高位在左 
                            Dim loadFlag As Byte
                            loadFlag = edp.data(index) '载客状态：&H00:00000001, 用bit位来表示，载客=1，空闲=0； 
                            '在线状态
                            Dim preRunSm As ClassSendMsg
                            preRunSm = CType(RunHash(tid), ClassSendMsg)
                            ' The event fires for a terminal's first status, and after that only
                            ' when the stored IsLoadOn differs from the received load flag, so
                            ' repeated identical statuses raise nothing. Each change also replaces
                            ' the stored message, which then becomes the next trip's start
                            ' position.
                            If preRunSm Is Nothing Then
                                sm.IsLoadOn = (loadFlag And 1) '更新通道状态 &H00:00000001, 用bit位来表示，载客=1，空闲=0；
                                RunHash.Add(tid, sm.Clone) '将SEND消息加入hash，以便更新该通道的最新状态，防止增量发送
                                RaiseEvent recTaxiLoadOn(Me, recBytes, tid)
                            Else
                                If preRunSm.IsLoadOn <> loadFlag Then
                                    sm.IsLoadOn = (loadFlag And 1) '更新通道状态 &H00:00000001, 用bit位来表示，载客=1，空闲=0；
                                    RunHash(tid) = sm.Clone '将SEND消息加入hash，以便更新该通道的最新状态，防止增量发送
                                    RaiseEvent recTaxiLoadOn(Me, recBytes, tid)
                                End If
                            End If
                        Case EnumGBExternalDeviceCmdGALTEVEX.单笔补偿营运数据上报
                            BatchRecYingYunData(edp, Nothing, sm, tid, recBytes, pingJia, EnumGBExternalDeviceCmdGALTEVEX.单笔补偿营运数据上报, itcp)
                    End Select
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecData_galtevex" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the 14-byte reply body: serial number at bytes 0-1, command at 2, driver code in BCD
    ''' at 3-6, plate in ASCII at 7-12, and result at 13. It returns the full framed packet from
    ''' SendACKToDevice.
    ''' </summary>
    Public Function SendTradeACKToDevice(ByVal cmd As EnumGBExternalDeviceCmdGALTEVEX, ByVal recSerialNo As Integer, ByVal recDriverCode As String, ByVal recVno As String, ByVal result As EnumGBExternalDeviceResultGALTEVEX, ByVal itcp As TITCP, ByVal tid As String, ByVal recEdp As ClassExternalDevicePacketGALTEVEX) As Byte()
        Dim data(13) As Byte '设置数据域的空间大小
        Dim index As Integer
        Dim tempb() As Byte

        '上报接收成功外部设备数据应答--------------------------------------------------------------
        index = 0
        tempb = ConvertShortToArray(recSerialNo) '流水号
        Array.Copy(tempb, 0, data, index, tempb.Length) : index = index + 2
        data(index) = cmd : index = index + 1
        ' Hex F digits become 0 before BCD conversion, so a code padded with F is echoed back with
        ' zeros.
        recDriverCode = recDriverCode.Replace("f", "0").Replace("F", "0")
        tempb = GetBCDArray(recDriverCode, 8) '司机编码
        ' Offsets are fixed. The driver code fills 4 BCD bytes; a longer plate spills into the
        ' next field or throws, and a shorter one leaves zero bytes. Exceptions here are not caught
        ' in this method.
        Array.Copy(tempb, 0, data, index, tempb.Length) : index = index + 4

        tempb = System.Text.Encoding.ASCII.GetBytes(recVno)
        Array.Copy(tempb, 0, data, index, tempb.Length) : index = index + 6
        data(index) = result

        Return SendACKToDevice(cmd, data, itcp, tid, recEdp)
    End Function

    '所有由主动向设备发送的信息都在这里整理
    Public Function SendACKToDevice(ByVal cmd As EnumGBExternalDeviceCmdGALTEVEX, ByVal data() As Byte, ByVal itcp As TITCP, ByVal tid As String, ByVal recEdp As ClassExternalDevicePacketGALTEVEX) As Byte()
        Dim edp As New ClassExternalDevicePacketGALTEVEX
        edp.data = data
        edp.cmd = cmd
        edp.serialNo = recEdp.serialNo
        Dim bd As Byte() = edp.ToBytes
        RaiseEvent NeedSendToTerminal(data, tid, itcp, bd)
        Return bd
    End Function
End Class
End Namespace
