' Builds the text commands sent to terminals, one function per command kind. Each command is
' comma-separated fields ended by a semicolon: the command keyword, then csn and tid, then that
' command's parameters. Every builder first checks tid with IsValidTid and returns Nothing if it
' fails, so callers must test for Nothing before sending. The later builders take their keyword
' from an EnumTerminalCmdEnglish member name. GetChineseCmd maps a finished command's keyword back
' to an EnumTerminalCmdChinese name by shared numeric value. ReplaceTidWithVnoForWebCommands
' rewrites finished command text afterwards, swapping later tid occurrences for vno.
Imports WindowsControlLibrary.GBPlatform
Imports System.Web
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Text

Public Module ModuleTerminalCommand

#Region "终端指令"

    ''' <summary>
    ''' Command keywords as Byte values. Each member's numeric value must equal that of the
    ''' EnumTerminalCmdChinese member for the same command, because GetChineseCmd converts between
    ''' the two by number only. Builders that use Enum.GetName send the member name itself as the
    ''' keyword, so renaming a member changes the text sent to the terminal.
    ''' </summary>
    Enum EnumTerminalCmdEnglish As Byte
        cmdquery = 0
        cmdinterval = 1
        cmdoverspeed = 2
        cmdsendmsg = 3
        cmdcut = 4
        cmdmodifyid = 5
        cmdmodifyip = 6
        cmdcancelalert = 7
        cmdlisten = 8
        cmdreset = 9

        cmdtakephoto = 10
        cmdposition = 11
        cmdmsg = 12
        cmdatpopen = 13

        cmdaccalert = 14 '点火熄火报警
        cmdmodeselect = 15 '传输模式
        cmddistance = 16 '里程设置
        cmdupdate = 17 '远程升级
        cmdgdian = 18 '拐点补传

        cmdsetdis = 19 '定距
        cmdlowspdalert = 20 '怠速报警
        cmdstopalert = 21 '停车超过xx分钟
        cmdsleep = 22 '休眠
        cmddltalert = 23 '驾驶超时报警
        cmdjzarea = 24 '位移报警

        cmdcompress = 25 '压缩模式
        cmdsealalert = 26 '封存震动报警

        cmdctrequ = 27 '控制加热外设，加热外设指温压补偿一体机

        cmdSetLtInterval = 28 '长待机定位汇报间隔
        cmdVoiceQryPara = 29 '语音对讲参数查询
        cmdVoiceModiSpkChn = 30 '修改对讲通道
        cmdVoiceModiLtnChn = 31 '修改语音对讲监听通道
        cmdVoiceModiSvr = 32 '修改语音对讲服务器参数
        cmdVoiceModiLckSta = 33 '修改语音对讲锁定状态

        cmdVoiceAdv = 34 '语音广告
        cmdVoiceOpenClose = 35

        cmdTaxiFeeSet = 36
    End Enum

    ''' <summary>
    ''' Display names matched to EnumTerminalCmdEnglish purely by numeric value. A new command needs
    ''' the same number in both enums, or GetChineseCmd returns the wrong name or an undefined
    ''' value.
    ''' </summary>
    Enum EnumTerminalCmdChinese As Byte
        查询参数 = 0
        设置时间间隔 = 1
        设置超速报警 = 2
        下发短消息 = 3
        下发断油电和通油电 = 4
        修改设备ID = 5
        修改设备Ip = 6
        取消报警 = 7
        监听 = 8
        重启 = 9
        拍照 = 10
        点名 = 11
        短信透传 = 12
        自动拍照 = 13
        点火熄火报警 = 14
        传输模式 = 15
        里程设置 = 16
        远程升级 = 17
        拐点补传 = 18
        定距上传 = 19
        怠速报警 = 20
        停车超时报警 = 21
        休眠 = 22
        驾驶超时报警 = 23
        位移报警 = 24
        压缩模式 = 25
        封存报警 = 26

        控制加热外设 = 27

        长待机定位间隔 = 28 ' 长待机时，定位汇报间隔
        语音对讲参数查询 = 29 'cmdVoiceQryPara 语音对讲参数指令
        修改对讲通道 = 30 'cmdVoiceModiSpkChn	修改对讲通道（单工、半双工、全双工）
        修改语音对讲监听通道 = 31 'cmdVoiceModiLtnChn 修改语音对讲监听通道
        修改语音对讲服务器参数 = 32 'cmdVoiceModiSvr	修改语音对讲服务器参数
        修改语音对讲锁定状态 = 33 'cmdVoiceModiLckSta	修改语音对讲锁定状态
        语音广告 = 34
        对讲功能状态 = 35 '开启/关闭对讲功能
        出租车调价 = 36
    End Enum

    Public Function GetCmdQuery(ByVal csn As Integer, ByVal tid As String, ByVal subCmd As EnumQueryCommand) As String
        ' The sub-command is sent as its Byte value, not its name.
        If IsValidTid(tid) = False Then Return Nothing
        Dim subCmdByte As Byte = CType(subCmd, Byte)
        Return String.Format("cmdquery,{0},{1},{2};", csn, tid, subCmdByte)
    End Function

    Public Function GetCmdInterval(ByVal csn As Integer, ByVal tid As String, ByVal vno As String, _
                                   Optional ByVal batchNum As Integer = 0, Optional ByVal powerOnInterval As Integer = 60, _
                                   Optional ByVal powerOffInterval As Integer = 120, Optional ByVal heartInterval As Integer = 60, _
                                   Optional ByVal driverNotLoginInterval As Integer = 120, Optional ByVal emergencyInterval As Integer = 30) As String
        If IsValidTid(tid) = False Then Return Nothing

        ' Every value must fit in 0..65535, and one bad value makes the whole command Nothing. The
        ' fields are written in a different order than the parameters: powerOn, powerOff, heart,
        ' vno, batchNum, driverNotLogin, emergency. With the defaults, csn 5, tid "123456" and vno
        ' "A1" give "cmdinterval,5,123456,60,120,60,A1,0,120,30;".
        If IsValidInterval(batchNum) And IsValidInterval(powerOnInterval) And IsValidInterval(powerOffInterval) _
            And IsValidInterval(heartInterval) And IsValidInterval(driverNotLoginInterval) And IsValidInterval(emergencyInterval) Then
            Return String.Format("cmdinterval,{0},{1},{2},{3},{4},{5},{6},{7},{8};", csn, tid, powerOnInterval, powerOffInterval, heartInterval, vno, batchNum, driverNotLoginInterval, emergencyInterval)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Accepts the range of an unsigned 16-bit value; for example, 70000 is rejected. IIf evaluates
    ''' both branches, which is harmless here because they are constants.
    ''' </summary>
    Private Function IsValidInterval(ByVal i As Integer) As Boolean
        Return IIf(i >= 0 And i < 65536, True, False)
    End Function

    Public Function GetCmdOverSpeed(ByVal csn As Integer, ByVal tid As String, Optional ByVal speed As Integer = 80, Optional ByVal continueTime As Integer = 60) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' Speed must be 1..254, so 255 or 0 returns Nothing; continueTime is passed through
        ' unchecked.
        If speed > 0 And speed < 255 Then
            Return String.Format("cmdoverspeed,{0},{1},{2},{3};", csn, tid, speed, continueTime)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetCmdSendMsg(ByVal csn As Integer, ByVal tid As String, ByVal msg As String, ByVal isPhoneNum As Boolean) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' Trims the message and replaces ";" with "//" and "," with two backslashes, so message
        ' text cannot end the command or add fields. For example, "hi, there;" becomes "hi\\
        ' there//". The Boolean is written as "True" or "False".
        msg = Trim(msg).Replace(";", "//").Replace(",", "\\")
        Return String.Format("cmdsendmsg,{0},{1},{2},{3};", csn, tid, msg, isPhoneNum)
    End Function

    Public Function GetCmdCut(ByVal csn As Integer, ByVal tid As String, ByVal subCmd As EnumCmdCutMode, ByVal vno As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The cut mode goes out as its Integer value.
        Dim subCmdInt As Integer = CType(subCmd, Integer)
        Return String.Format("cmdcut,{0},{1},{2},{3};", csn, tid, subCmdInt, vno)
    End Function

    Public Function GetCmdModifyId(ByVal csn As Integer, ByVal tid As String, ByVal newId As String, ByVal vno As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The new ID must pass the same length rule as tid.
        If IsValidTid(newId) = False Then Return Nothing
        Return String.Format("cmdmodifyid,{0},{1},{2},{3};", csn, tid, newId, vno)
    End Function

    Public Function GetCmdModifyIp(ByVal csn As Integer, ByVal tid As String, ByVal newIp As String, ByVal vno As String, ByVal newPort As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' Rejects an address that ModuleFuctions.IsValideAddr does not accept, and any port that
        ' is zero or negative. The output puts vno between the IP and the port.
        If ModuleFuctions.IsValideAddr(newIp) = False Then Return Nothing
        If newPort <= 0 Then Return Nothing

        Return String.Format("cmdmodifyip,{0},{1},{2},{3},{4};", csn, tid, newIp, vno, newPort)
    End Function

    Public Function GetCmdCancelAlert(ByVal csn As Integer, ByVal tid As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        Return String.Format("cmdcancelalert,{0},{1};", csn, tid)
    End Function

    Public Function GetcmdsetshakeAlert(ByVal csn As Integer, ByVal tid As String, ByVal xAlert As Double, ByVal yAlert As Double, ByVal zAlert As Double, ByVal xWarning As Double, ByVal yWarning As Double, ByVal zWarning As Double) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' All six thresholds are formatted by String.Format with the current culture and are not
        ' range-checked.
        Return String.Format("cmdsetshakealert,{0},{1},{2},{3},{4},{5},{6},{7};", _
                             csn, tid, xAlert, yAlert, zAlert, xWarning, yWarning, zWarning)
    End Function

    ''' <summary>
    ''' A tid counts as valid only when it is longer than five characters, so "12345" fails and
    ''' "123456" passes. Calling Length on a Nothing tid throws instead of returning False.
    ''' </summary>
    Private Function IsValidTid(ByVal tid As String) As Boolean
        Return IIf(tid.Length > 5, True, False)
    End Function

    Public Function GetCmdListen(ByVal csn As Integer, ByVal tid As String, ByVal phoneNo As String, ByVal subCmd As EnumListenType, ByVal vno As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The phone number is inserted as given; only the listen type is converted to its Byte
        ' value.
        Dim subCmdByte As Byte = CType(subCmd, Byte)
        Return String.Format("cmdlisten,{0},{1},{2},{3},{4};", csn, tid, phoneNo, subCmdByte, vno)
    End Function

    Public Function GetCmdReset(ByVal csn As Integer, ByVal tid As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        Return String.Format("cmdreset,{0},{1};", csn, tid)
    End Function

    Public Function GetCmdTakePhoto(ByVal csn As Integer, ByVal tid As String, ByVal photoType As EnumMultiMediaEnCodeType2, ByVal photoResolution As EnumPhotoResolution, ByVal camera As Byte) As String

        If IsValidTid(tid) = False Then Return Nothing
        ' Both enums are sent as their Byte values, followed by the camera number.
        Dim photoTypeB As Byte = CType(photoType, Byte)
        Dim photoResolutionB As Byte = CType(photoResolution, Byte)
        Return String.Format("cmdtakephoto,{0},{1},{2},{3},{4};", csn, tid, photoTypeB, photoResolutionB, camera)

    End Function

    Public Function GetCmdPosition(ByVal csn As Integer, ByVal tid As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        Return String.Format("cmdposition,{0},{1};", csn, tid)
    End Function

    Public Function GetCmdMsg(ByVal csn As Integer, ByVal tid As String, ByVal isTrans As Boolean) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The flag is sent as 1 or 0. IIf returns an Object that is narrowed implicitly to Byte.
        Dim transB As Byte = IIf(isTrans, 1, 0)
        Return String.Format("cmdmsg,{0},{1},{2};", csn, tid, transB)
    End Function

    Public Function GetCmdAtpOpen(ByVal csn As Integer, ByVal tid As String, ByVal subCmd As EnumSetModePara, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal camera As Byte, ByVal interval As Byte, ByVal resolution As EnumPhotoResolution) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim openB As Byte = CType(subCmd, Byte)
        Dim resolutionB As Byte = CType(resolution, Byte)
        ' The start and end times are formatted with the current culture's default DateTime
        ' pattern, so their text depends on the machine's regional settings.
        Return String.Format("cmdatpopen,{0},{1},{2},{3},{4},{5},{6},{7};", csn, tid, openB, startTime, endTime, camera, interval, resolutionB)
    End Function

    Public Function GetCmdAccAlert(ByVal csn As Integer, ByVal tid As String, ByVal Open As Boolean) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' On is sent as 1 and off as 0.
        Dim openB As Byte = IIf(Open, 1, 0)
        Return String.Format("cmdaccalert,{0},{1},{2};", csn, tid, openB)
    End Function

    Public Function GetCmdModeSelect(ByVal csn As Integer, ByVal tid As String, ByVal transMode As Byte, ByVal deviceModel As Byte) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' Both mode bytes are passed through without a range check.
        Return String.Format("cmdmodeselect,{0},{1},{2},{3};", csn, tid, transMode, deviceModel)
    End Function

    Public Function GetCmdDistance(ByVal csn As Integer, ByVal tid As String, ByVal modeSelect As EnumDistanceMode, ByVal disSet As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The distance mode goes out as its Byte value, followed by the unchecked distance
        ' setting.
        Dim modeSelectB As Byte = CType(modeSelect, Byte)
        Return String.Format("cmddistance,{0},{1},{2},{3};", csn, tid, modeSelectB, disSet)
    End Function

    Public Function GetCmdUpdate(ByVal csn As Integer, ByVal tid As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        Return String.Format("cmdupdate,{0},{1};", csn, tid)
    End Function

    Public Function GetCmdGDian(ByVal csn As Integer, ByVal tid As String, ByVal angle As Short) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' Only angles above 90 are rejected; any other Short value passes through.
        If angle > 90 Then Return Nothing
        Return String.Format("cmdgdian,{0},{1},{2};", csn, tid, angle)
    End Function

    Public Function GetCmdSetDis(ByVal csn As Integer, ByVal tid As String, ByVal distance As Integer, ByVal vno As String, ByVal DistanceDriverNotLogin As Integer, ByVal DistanceSleep As Integer, ByVal DistanceEmergency As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The three extra distances follow vno in parameter order and are not validated.
        Return String.Format("cmdsetdis,{0},{1},{2},{3},{4},{5},{6};", csn, tid, distance, vno, DistanceDriverNotLogin, DistanceSleep, DistanceEmergency)
    End Function

    Public Function GetCmdLowSpdAlert(ByVal csn As Integer, ByVal tid As String, ByVal stopTime As Integer, ByVal oprMode As EnumSetModePara) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim oprModeB As Byte = CType(oprMode, Byte)
        ' The mode is sent as a Byte after the stop time.
        Return String.Format("cmdlowspdalert,{0},{1},{2},{3};", csn, tid, stopTime, oprModeB)
    End Function

    Public Function GetCmdStopLongTimeAlert(ByVal csn As Integer, ByVal tid As String, ByVal stopTime As Integer, ByVal oprMode As EnumSetModePara) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim oprModeB As Byte = CType(oprMode, Byte)
        ' Same field layout as GetCmdLowSpdAlert, but with the cmdstopalert keyword.
        Return String.Format("cmdstopalert,{0},{1},{2},{3};", csn, tid, stopTime, oprModeB)
    End Function

    Public Function GetCmdSleep(ByVal csn As Integer, ByVal tid As String, ByVal sleepMode As EnumSleepMode) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' CInt widens the enum, and assigning to Byte narrows it again implicitly.
        Dim sleepModeB As Byte = CInt(sleepMode)
        Return String.Format("cmdsleep,{0},{1},{2};", csn, tid, sleepModeB)
    End Function

    Public Function GetCmdDriveLongTimeAlert(ByVal csn As Integer, ByVal tid As String, ByVal oprMode As EnumDriveLongTimeAlertOprMode, ByVal workTime As Integer, ByVal restTime As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim oprModeB As Byte = CType(oprMode, Byte)
        ' The operation mode comes before the work and rest times.
        Return String.Format("cmddltalert,{0},{1},{2},{3},{4};", csn, tid, oprModeB, workTime, restTime)
    End Function

    Public Function GetCmdWeiYiAlert(ByVal csn As Integer, ByVal tid As String, ByVal distance As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' Keyword cmdjzarea, matching EnumTerminalCmdEnglish.cmdjzarea.
        Return String.Format("cmdjzarea,{0},{1},{2};", csn, tid, distance)
    End Function

    Public Function GetCmdCompress(ByVal csn As Integer, ByVal tid As String, ByVal compressMode As EnumCompressMode) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim compressB As Byte = CType(compressMode, Byte)
        Return String.Format("cmdcompress,{0},{1},{2};", csn, tid, compressB)
    End Function

    Public Function GetCmdSealAlert(ByVal csn As Integer, ByVal tid As String, ByVal accAlertSet As ClassAccAlert) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The keyword comes from the enum name, "cmdsealalert". The remaining fields are whatever
        ' ClassAccAlert.ToString returns, placed after csn.
        Return String.Format("{0},{1},{2};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdsealalert), csn, accAlertSet.ToString)
    End Function

    Public Function GetCmdSetLtInterval(ByVal csn As Integer, ByVal tid As String, ByVal isValideGpsInfo As EnumIsValideGps, ByVal setInterval As Byte, ByVal count As Byte) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim isValideB As Byte = CType(isValideGpsInfo, Byte)
        ' Enum.GetName yields the mixed-case keyword "cmdSetLtInterval" as sent. The GPS flag is
        ' sent as a Byte, followed by the interval and count.
        Return String.Format("{0},{1},{2},{3},{4},{5};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdSetLtInterval), csn, tid, isValideB, setInterval, count)
    End Function

    Public Function GetCmdVoiceQueryPara(ByVal csn As Integer, ByVal tid As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' Only csn and tid follow the keyword.
        Return String.Format("{0},{1},{2};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceQryPara), csn, tid)
    End Function

    Public Function GetCmdVoiceModiLtnChn(ByVal csn As Integer, ByVal tid As String, ByVal listenChn As Byte) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The listen channel byte is sent as a number.
        Return String.Format("{0},{1},{2},{3};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceModiLtnChn), csn, tid, listenChn)
    End Function
    Public Function GetCmdVoiceModiLockStatus(ByVal csn As Integer, ByVal tid As String, ByVal isLockIt As Boolean) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The lock flag is written as "True" or "False", not 1 or 0 as in GetCmdAccAlert.
        Return String.Format("{0},{1},{2},{3};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceModiLckSta), csn, tid, isLockIt)
    End Function

    Public Function GetCmdVoiceModiSpkChn(ByVal csn As Integer, ByVal tid As String, ByVal spkChn As Byte) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The talk channel byte is sent as a number.
        Return String.Format("{0},{1},{2},{3};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceModiSpkChn), csn, tid, spkChn)
    End Function

    Public Function GetCmdVoiceAdv(ByVal csn As Integer, ByVal tid As String, ByVal advType As Byte, ByVal advContent As String, ByVal advProperty As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The content and property strings are inserted unescaped, so any commas or semicolons in
        ' them become field separators or terminators in the command text.
        Return String.Format("{0},{1},{2},{3},{4},{5};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceAdv), csn, tid, advType, advContent, advProperty)
    End Function

    Public Function GetCmdVoiceModiSvr(ByVal csn As Integer, ByVal tid As String, ByVal ip As String, ByVal port As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The IP and port are not validated here, unlike in GetCmdModifyIp.
        Return String.Format("{0},{1},{2},{3},{4};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceModiSvr), csn, tid, ip, port)
    End Function

    Public Function GetCmdVoiceOpenClose(ByVal csn As Integer, ByVal tid As String, ByVal openMode As EnumVoiceOpenCloseMode) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The open/close mode is sent as its Byte value.
        Dim opB As Byte = CType(openMode, Byte)
        Return String.Format("{0},{1},{2},{3};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceOpenClose), csn, tid, opB)
    End Function

    Public Function GetCmdTaxiFeeSet(ByVal csn As Integer, ByVal tid As String, ByVal feeSetJson As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The JSON text is inserted unchanged, so any commas in it also appear as separators in
        ' the command text.
        Return String.Format("{0},{1},{2},{3};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdTaxiFeeSet), csn, tid, feeSetJson)
    End Function

    Public Function GetCmdCtrlEquipmentForZFX(ByVal csn As Integer, ByVal tid As String, ByVal Open As Boolean, ByVal workTime As Integer, ByVal tempUpper As Integer, ByVal tempLower As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The on/off flag is sent as 1 or 0, followed by the work time and the upper and lower
        ' temperature limits.
        Dim openB As Byte = IIf(Open, 1, 0)
        Return String.Format("{0},{1},{2},{3},{4},{5},{6};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdctrequ), csn, tid, openB, workTime, tempUpper, tempLower)
    End Function
#End Region

    ''' <summary>
    ''' Turns finished command text into the Chinese display name of its command. It returns an
    ''' empty string for blank input and for any failure.
    ''' </summary>
    Public Function GetChineseCmd(ByVal cmdTxt As String) As String
        Try
            If Trim(cmdTxt).Length = 0 Then
                Return ""
            End If
            Dim subCmds() As String = cmdTxt.Split(",")
            ' The first field is parsed case-sensitively as an EnumTerminalCmdEnglish name, and
            ' its number is assigned to the Chinese enum. For example, "cmdreset,5,123456;" gives
            ' 9, which is 重启. A keyword not in the enum, such as "cmdsetshakealert", makes Parse
            ' throw, which is logged.
            Dim c As EnumTerminalCmdEnglish = CByte([Enum].Parse(GetType(EnumTerminalCmdEnglish), subCmds(0)))
            Dim cc As EnumTerminalCmdChinese = c
            Return [Enum].GetName(GetType(EnumTerminalCmdChinese), cc)
        Catch ex As Exception
            ' Failures are logged as Critical with the input text, and then execution falls
            ' through to return "".
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetChineseCmd:" & cmdTxt)
        End Try
        Return ""
    End Function

#Region "服务器发送指令时将TID换成VNO"
    ''' <summary>
    ''' Sends a command with vno in place of the tid. The first field containing tid stays
    ''' unchanged, normally the tid field itself, and every later field containing it has each tid
    ''' substring replaced by vno. For example, "cmdx,7,123456,123456;" with vno "V1" gives
    ''' "cmdx,7,123456,V1;".
    ''' </summary>
    Public Function ReplaceTidWithVnoForWebCommands(ByVal cmdTxt As String, ByVal tid As String, ByVal vno As String) As String
        Try
            If cmdTxt Is Nothing Then
                Return Nothing
            End If
            Dim subCmds() As String = cmdTxt.Split(",")
            Dim isVnoReplaced As Boolean = False
            Dim index As Integer = 0
            Dim sbCmd As New Text.StringBuilder
            For Each subCmd As String In subCmds
                ' The match is by substring, so a field such as "1234567" also contains tid
                ' "123456"; after the first match, that field would become "V17".
                If subCmd.Contains(tid) Then
                    If isVnoReplaced Then
                        sbCmd.Append(subCmd.Replace(tid, vno) & ",")
                    Else
                        isVnoReplaced = True
                        sbCmd.Append(subCmd & ",")
                    End If
                Else
                    sbCmd.Append(subCmd & ",")
                End If
                index += 1
            Next
            ' Each field was appended with a trailing comma, so the last comma is removed before
            ' the text is returned.
            If Right(sbCmd.ToString, 1) = "," Then
                Return Left(sbCmd.ToString, sbCmd.ToString.Length - 1)
            Else
                Return sbCmd.ToString
            End If
        Catch ex As Exception
            ' Any exception, for example from a Nothing tid in Contains, is logged, and the
            ' function returns Nothing.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReplaceTidWithVno")
        End Try
        Return Nothing
    End Function
#End Region

End Module
