' Parses comma-separated command lines addressed to terminals, raises one typed event per command,
' then raises an acknowledgement event that carries a ClassSendMsg. BatchCommStr is the single
' entry point. It checks and splits the line, finds the terminal through the supplied
' ClassTerminalLoginInfoManager or builds an offline placeholder, and picks the command by enum
' name. It then raises that command's event, with fields converted implicitly from text, and ends
' with RecCommCmdAck. Taxi messages parsed from cmdtmsg lines are also kept in a dictionary that
' AddTaxiMsg, GetTaxiMsg and RemoveTaxiMsg share. Every public method catches and logs its own
' exceptions instead of throwing them.
Imports WindowsControlLibrary.GBPlatform
Imports System.Web

Public Class ClassNormalGate
    ''' <summary>
    ''' Every event below is raised from BatchCommStr with the split field array sa as sender,
    ''' except RecCmdTaxiFeeSet, which passes this instance. String fields are converted implicitly
    ''' to the declared parameter types at the RaiseEvent call, so a malformed field throws before
    ''' any handler runs.
    ''' </summary>
    Public Event RecVoiceAdv(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal advType As EnumAdvType, ByVal advContent As String, ByVal advProperty As String)
    ''' <summary>
    ''' routeJsonStr is the raw text of field 3, and mml is the same data parsed by
    ''' MMLine.FromStrForTrans. The event fires only when that parse succeeds.
    ''' </summary>
    Public Event RecNaviRoute(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal routeJsonStr As String, ByVal mml As Mapx.MMLine)
    Public Event RecCmdOKNavi(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal lng As Double, ByVal lat As Double)
    Public Event RecCmdShakeAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal xAlert As Double, ByVal yAlert As Double, ByVal zAlert As Double, ByVal xWarning As Double, ByVal yWarning As Double, ByVal zWarning As Double)
    Public Event RecCmdSetLtInterval(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal isValideGpsInfo As EnumIsValideGps, ByVal setInterval As Byte, ByVal count As Byte)
    Public Event RecCmdTaxiFeeSet(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal feeSet As ClassTaxiFeeSet)
    ''' <summary>
    ''' Unlike most command events, this one receives the terminal ID string rather than a
    ''' ClassTerminalLoginInfo.
    ''' </summary>
    Public Event RecCmdIpt(ByVal o As Object, ByVal tid As String, ByVal lng As Double, ByVal lat As Double)
    Public Event RecCommVinfo(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Event RecCommLedAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Event RecCommCmdGuaiDian(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal angle As Byte)
    ''' <summary>
    ''' Carries the command sequence number csn and no terminal, because cmdvehicle lines are
    ''' handled without using the looked-up terminal.
    ''' </summary>
    Public Event RecCommCmdVehicle(ByVal o As Object, ByVal opr As EnumVehicleOpr, ByVal v As ClassVehicleInfo, ByVal csn As Integer)
    Public Event RecCommCmdComOilSet(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal vsn As Integer)
    Public Event RecCommCmdBusTTS(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal cmd As AckInfo, ByVal ptname As String, ByVal nextName As String)
    Public Event RecCommCmdDftTTS(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal dftTts As EnumDefaultTtsContent, ByVal ptName As String)
    Public Event RecCommCmdPosForMobile(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal addr As String, ByVal phoneNum As String)
    Public Event RecCommCmdPosForMobileXin(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal addr As String, ByVal phoneNum As String)
    Public Event RecCommCmdMsgTransMit(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal action As EnumMsgOprMode)
    Public Event RecCommCmdAutoTakePhotoSet(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal action As EnumSetModePara, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal camera As Byte, ByVal interval As Integer, ByVal photoResolution As EnumPhotoResolution)
    Public Event RecCommCmdTakePhoto(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal photoType As EnumMultiMediaEnCodeType2, ByVal photoResolution As EnumPhotoResolution, ByVal camera As Byte)
    Public Event RecCommCmdJZArea(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal distance As Short)
    Public Event RecCommCmdSleep(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal subCmd As EnumSleepMode)
    Public Event RecCommCmdQuery(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal subCmd As EnumQueryCommand)
    Public Event RecCommCmdReset(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Event RecCommCmdOilAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal oilAlertContinueTime As Integer, ByVal oilAlertValue As Integer, ByVal oprMode As EnumSetModePara)
    Public Event RecCommCmdListen(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal phone As String, ByVal subCmd As EnumListenType)
    Public Event RecCommCmdOilSet(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Event RecCommCmdlEDAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal alertNo As String)
    Public Event RecCommCmdlEDLight(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal lightStr As String)
    Public Event RecCommCmdlEDTime(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal cTime As Date)
    Public Event RecCommCmdlEDMsgBoxDelete(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Event RecCommCmdLedOpenClose(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal openOrClose As EnumSetModePara)
    Public Event RecCommCmdPhoneSet(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal storePos As Integer, ByVal mode As EnumSetModePara, ByVal phoneNum As String)
    Public Event RecCommCmdModeSelect(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal mode As Integer, ByVal model As Integer)
    Public Event RecCommCmdOverspeedTips(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal overSpeed As Integer)
    Public Event RecCommCmdOverspeed(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal overSpeed As Integer, ByVal continueTime As Integer)
    Public Event RecCommCmdCut(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal cmd As EnumCmdCutMode)
    Public Event RecCommCmdSetDistance(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal distance As Integer, ByVal driverNotLoginDistance As Integer, ByVal sleepDistance As Integer, ByVal emergencyDistance As Integer)
    Public Event RecCommCmdDistance(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal mode As EnumDistanceMode, ByVal distance As Integer)
    Public Event RecCommCmdSendMsg(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal msg As String, ByVal isPhoneNum As Boolean)
    Public Event RecCommCmdLowSpdAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal stoptime As Byte, ByVal setMode As EnumSetModePara)
    Public Event RecCommCmdDLTAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal mode As EnumDriveLongTimeAlertOprMode, ByVal workTime As Integer, ByVal restTime As Integer)
    Public Event RecCommCmdStopAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal stopTime As Integer, ByVal mode As EnumSetModePara)
    Public Event RecCommCmdCancelAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Event RecCommCmdModifyIp(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal newip As String, ByVal newPort As Integer)
    Public Event RecCommCmdModifyId(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal newid As String)
    Public Event RecCommCmdAccAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal subCmd As Integer)
    Public Event RecCommCmdUpdate(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    ''' <summary>
    ''' Raised last for each line that gets past parsing and the case handling. The cmdpos and
    ''' cmdposxin cases and exceptions are the exits that skip it.
    ''' </summary>
    Public Event RecCommCmdAck(ByVal o As Object, ByVal sm As ClassSendMsg)
    Public Event RecCommCmdInterval(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal powerOnInterval As Integer, ByVal powerOffInterval As Integer, ByVal heartInterval As Integer, ByVal batch As Integer, ByVal driverNotLoginInterval As Integer, ByVal emergencyInterval As Integer)
    Public Event RecCommCmdComCtrl(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal comControlType As EnumComControlType, ByVal isCancel As Byte)
    Public Event RecCommCmdPosition(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Event RecCommCmdOilOm(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal oilOmString As String)
    Public Event RecCommCmdCorrectTime(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Event RecCommCmdQueryTime(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Event RecCommCmdSetWorkModeFor3Y(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal mode As EnumCmdCorrectTimeMode, ByVal data As String)
    Public Event RecCommCmdSetWorkDayFor3Y(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal mode As EnumCmdCorrectTimeMode, ByVal subMode As EnumCmdCorrectTimeMode2, ByVal workDay As Integer, ByVal data() As Byte)
    Public Event RecCommCmdControlEquipment(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal openOrClose As Boolean, ByVal workTime As Integer, ByVal tempUpper As Integer, ByVal tempLower As Integer)
    Public Event RecCommCmdVoiceModiListenChannel(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal listenChannel As Byte)
    Public Event RecCommCmdVoiceModiChannelLockStatus(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal isLockIt As Boolean)
    Public Event RecCommCmdVoiceOpenCloseMode(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal oc As EnumVoiceOpenCloseMode)
    Public Event RecCommCmdVoiceModiSpeakChannel(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal speakChannel As Byte)
    Public Event RecCommCmdVoiceModiServer(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal ip As String, ByVal port As UInt16)
    Public Event RecCommCmdVoiceQueryPara(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    ''' <summary>
    ''' Keyed by TaxiMsgNo. AddTaxiMsg keeps the first message stored under a number and ignores
    ''' later ones with the same number.
    ''' </summary>
    Private taxiMsgList As New Dictionary(Of String, ClassTaxiMsg)
    Public Sub AddTaxiMsg(ByVal tm As ClassTaxiMsg)
        Try
            ' A duplicate number is silently ignored, so a newer message with the same number does
            ' not replace the stored one until RemoveTaxiMsg clears it. A Nothing tm or a Nothing
            ' TaxiMsgNo throws, and the exception is only logged.
            If Not taxiMsgList.ContainsKey(tm.TaxiMsgNo) Then taxiMsgList.Add(tm.TaxiMsgNo, tm)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddTaxiMsg")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the stored message, or Nothing when the number is unknown or the lookup throws (for
    ''' example, on a Nothing key).
    ''' </summary>
    Public Function GetTaxiMsg(ByVal msgNo As String) As ClassTaxiMsg
        Try
            If taxiMsgList.ContainsKey(msgNo) Then Return taxiMsgList.Item(msgNo)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTaxiMsg")
        End Try
        ' Reached both when the key is absent and after a logged exception.
        Return Nothing
    End Function
    ''' <summary>
    ''' Removes by message number alone, and does nothing when the number is absent.
    ''' </summary>
    Public Sub RemoveTaxiMsg(ByVal tid As String, ByVal msgNo As String)
        Try
            If taxiMsgList.ContainsKey(msgNo) Then taxiMsgList.Remove(msgNo)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveTaxiMsg")
        End Try
    End Sub
    ''' <summary>
    ''' Handles one command line of the form "command,csn,tid,field3,...". A line that fails a
    ''' check, has an unknown command name, or throws while a case reads its fields ends without an
    ''' acknowledgement. tidLen and isNumberic are handed to ISValideTerminalID, and tm is used only
    ''' to look up an existing terminal.
    ''' </summary>
    Public Sub BatchCommStr(ByVal para As String, ByVal tidLen As Integer, ByVal isNumberic As Boolean, ByVal tm As ClassTerminalLoginInfoManager)
        Try
            ' The length test runs on the raw line, before semicolons are stripped. For example,
            ' "cmdreset,1" (10 characters) passes this test and is then rejected by the
            ' field-count check below.
            If para.Length < 10 Then Exit Sub
            ' Semicolons are removed everywhere, which is why cmdsendmsg carries them in escaped
            ' form.
            para = para.Replace(";", "")
            ' Fields are split on every comma with no quoting, so a comma inside a value shifts
            ' all later indexes.
            Dim sa() As String = para.Split(New Char() {","c})
            If sa(0).Length = 0 Then Exit Sub
            ' csn and tid need indexes 1 and 2. Cases that read index 3 or higher throw
            ' IndexOutOfRange on shorter lines, and the outer Catch logs it.
            If sa.Length < 3 Then Exit Sub
            ' Implicit conversion: a non-numeric csn throws and the command is dropped without
            ' ack. Example: "cmdposition,12,1234567" gives csn 12 and tid "1234567".
            Dim csn As Integer = sa(1)
            Dim tid As String = sa(2)
            ' An invalid terminal ID ends processing silently, with no acknowledgement.
            If Not ISValideTerminalID(tid, tidLen, isNumberic) Then Exit Sub
            Dim cmd As EnumCommCmd
            Try
                ' Matching ignores case, so "CMDRESET" and "cmdreset" select the same member.
                ' Enum.Parse also accepts a numeric string, which yields that underlying value
                ' directly. An unrecognized name throws and is dropped without logging.
                cmd = System.Enum.Parse(GetType(EnumCommCmd), sa(0).ToLower, True)
            Catch ex As Exception
                Exit Sub
            End Try
            ' An existing login record is reused as is, and its online state and connection are
            ' not checked here.
            Dim ti As ClassTerminalLoginInfo = tm.IsContainsTerminal(tid)
            If ti Is Nothing Then
                ' For an unknown terminal, handlers still receive a non-null ti that is marked
                ' offline and has no TCP connection. The placeholder is not added to tm here.
                ti = New ClassTerminalLoginInfo
                With ti
                    .terminalID = tid
                    .isOnline = False
                    .ITcp = Nothing
                End With
            End If
            ' Commands that never assign ack still raise RecCommCmdAck, with AckInfo.None.
            ' Among them are the voice commands, cmdComOilSet, CmdVinfo, cmdvehicle, cmdipt
            ' and cmdVoiceAdv.
            Dim ack As AckInfo = AckInfo.None
            ' sm is disposed when the Using block ends, right after RecCommCmdAck returns, so
            ' handlers must copy what they need from it during the event.
            Using sm As New ClassSendMsg
                With sm
                    ' Example: "cmdposition,12,1234567" is stored as "cmdposition//12//1234567".
                    ' Semicolons are already gone at this point.
                    .MySendInfoSeq = para.Replace(",", "//")
                    ' Each case only raises its event and chooses ack. The shared ack fields are
                    ' filled after the Select, so every case that completes gets the same
                    ' ClassSendMsg treatment.
                    Select Case cmd
                        Case EnumCommCmd.cmdVoiceModiLtnChn
                            ' Field 3 is converted implicitly to Byte. A value outside 0 to 255
                            ' throws an overflow, which is logged, and no ack follows.
                            RaiseEvent RecCommCmdVoiceModiListenChannel(sa, ti, sa(3))
                        Case EnumCommCmd.cmdVoiceModiLckSta
                            RaiseEvent RecCommCmdVoiceModiChannelLockStatus(sa, ti, sa(3))
                        Case EnumCommCmd.cmdVoiceOpenClose
                            RaiseEvent RecCommCmdVoiceOpenCloseMode(sa, ti, sa(3))
                        Case EnumCommCmd.cmdVoiceModiSpkChn
                            RaiseEvent RecCommCmdVoiceModiSpeakChannel(sa, ti, sa(3))
                        Case EnumCommCmd.cmdVoiceModiSvr
                            ' The port in field 4 converts to UInt16, so a negative value or a
                            ' value above 65535 throws and stops the line.
                            RaiseEvent RecCommCmdVoiceModiServer(sa, ti, sa(3), sa(4))
                        Case EnumCommCmd.cmdVoiceQryPara
                            RaiseEvent RecCommCmdVoiceQueryPara(sa, ti)
                        Case EnumCommCmd.cmdctrequ
                            ' Fields 3 to 6 map in order to openOrClose (Boolean conversion of the
                            ' text), workTime, tempUpper and tempLower.
                            RaiseEvent RecCommCmdControlEquipment(sa, ti, sa(3), sa(4), sa(5), sa(6))
                        Case EnumCommCmd.Cmdcorrecttime
                            ' The sub-mode in field 3 is the numeric enum value. Values matching
                            ' none of the three cases below raise no event but still set the
                            ' Cmdcorrecttime ack.
                            Dim cmdt As EnumCmdCorrectTimeMode = sa(3)
                            Select Case cmdt
                                Case EnumCmdCorrectTimeMode.校时
                                    ' A second numeric level in field 4 chooses between querying
                                    ' and correcting the time. Any other value raises nothing.
                                    Dim cmdts As EnumCmdCorrectTimeMode0 = sa(4)
                                    Select Case cmdts
                                        Case EnumCmdCorrectTimeMode0.查询时间
                                            RaiseEvent RecCommCmdQueryTime(sa, ti)
                                        Case EnumCmdCorrectTimeMode0.校正时间
                                            RaiseEvent RecCommCmdCorrectTime(sa, ti)
                                    End Select
                                Case EnumCmdCorrectTimeMode.设置工作日作息时间表
                                    ' Field 4 is passed as the subMode argument, converted
                                    ' implicitly to EnumCmdCorrectTimeMode2, and field 5 is the
                                    ' work day.
                                    Dim actionStart As Byte = sa(4)
                                    Dim workDay As Integer = sa(5)
                                    Dim str As String = sa(6)
                                    ' Field 6 is expected to be a hex string, and
                                    ' ConvertHexStringToArray1 turns it into the byte array passed
                                    ' on to the handler.
                                    Dim byts() As Byte = ConvertHexStringToArray1(str)

                                    RaiseEvent RecCommCmdSetWorkDayFor3Y(sa, ti, cmdt, actionStart, workDay, byts)
                                Case EnumCmdCorrectTimeMode.设置追踪器工作模式
                                    ' Starting at index 3 keeps the mode field itself in the
                                    ' rebuilt data. For fields 3 to 5 holding m, 5 and 6, the loop
                                    ' builds ",m,5,6", and the Mid call leaves "m,5,6".
                                    Dim ind As Integer = 3
                                    Dim str As String = ""
                                    Do While ind < sa.Length
                                        str &= "," & sa(ind)
                                        ind += 1
                                    Loop
                                    ' Mid is 1-based, so starting at 2 with Length - 1 characters
                                    ' drops only the leading comma. The guard keeps Mid from being
                                    ' called on an empty string.
                                    If str.Length > 0 Then str = Mid(str, 2, str.Length - 1)
                                    RaiseEvent RecCommCmdSetWorkModeFor3Y(sa, ti, cmdt, str)
                            End Select
                            ' ack receives the numeric value of the EnumCommCmd member, converted
                            ' implicitly to AckInfo, rather than a member named in AckInfo.
                            ack = EnumCommCmd.Cmdcorrecttime

                        Case EnumCommCmd.cmdoilom
                            Dim oom As String = sa(3)
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdOilOm(sa, ti, oom)
                                ack = AckInfo.cmdoilom
                            End If
                        Case EnumCommCmd.cmdposition
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdPosition(sa, ti)
                                ack = AckInfo.AckPositionOk
                            End If
                        Case EnumCommCmd.cmdcomctrl
                            If Not ti Is Nothing Then
                                ' Field 3 becomes EnumComControlType and field 4 the isCancel
                                ' byte.
                                RaiseEvent RecCommCmdComCtrl(sa, ti, sa(3), sa(4))
                                ack = AckInfo.ackComControl
                            End If
                        Case EnumCommCmd.cmdinterval
                            If Not ti Is Nothing Then
                                ' These defaults apply when the line omits the trailing optional
                                ' fields.
                                Dim driverNotLoginInterval As Integer = 1
                                Dim emergencyInterval As Integer = 120
                                Dim heartInterval As Integer = 120
                                ' Nine or more fields supply field 7 and field 8, and ten or more
                                ' also field 9. With exactly eight fields only field 7 is read.
                                ' For example, "cmdinterval,1,T,30,60,5,1" (seven fields) keeps
                                ' all three defaults.
                                If sa.Length > 8 Then
                                    driverNotLoginInterval = sa(7)
                                    emergencyInterval = sa(8)
                                    If sa.Length > 9 Then heartInterval = sa(9)
                                Else
                                    If sa.Length > 7 Then
                                        driverNotLoginInterval = sa(7)
                                    End If
                                End If
                                RaiseEvent RecCommCmdInterval(sa, ti, sa(3), sa(4), sa(5), driverNotLoginInterval, emergencyInterval, heartInterval)
                                ack = AckInfo.AckIntervalOk
                            End If
                        Case EnumCommCmd.cmdupdate
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdUpdate(sa, ti)
                                ack = AckInfo.cmdupdate
                            End If
                        Case EnumCommCmd.cmdaccalert
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdAccAlert(sa, ti, sa(3))
                                ack = AckInfo.AckAccAlertOk
                            End If
                        Case EnumCommCmd.cmdmodifyip
                            If Not ti Is Nothing Then
                                Dim newip As String = sa(3)
                                Dim newPort As Integer = 0
                                ' An empty address leaves the method at once, so neither the event
                                ' nor RecCommCmdAck is raised.
                                If newip.Length = 0 Then
                                    Exit Sub
                                End If
                                newip = newip.Replace(" ", "")
                                If sa.Length >= 6 Then newPort = sa(5)
                                RaiseEvent RecCommCmdModifyIp(sa, ti, newip, newPort)
                                ack = AckInfo.AckModifyIPOk
                            End If
                        Case EnumCommCmd.cmdmodifyid
                            If Not ti Is Nothing Then
                                Dim newid As String = sa(3)
                                ' As with cmdmodifyip, an empty value exits with no event and no
                                ' acknowledgement.
                                If newid.Length = 0 Then
                                    Exit Sub
                                End If
                                newid = newid.Replace(" ", "")

                                RaiseEvent RecCommCmdModifyId(sa, ti, newid)
                                ack = AckInfo.AckModifyIdOk
                            End If
                        Case EnumCommCmd.cmdcancelalert
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdCancelAlert(sa, ti)
                                ack = AckInfo.AckCancelAlertOk
                            End If
                        Case EnumCommCmd.cmdstopalert
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdStopAlert(sa, ti, sa(3), sa(4))
                                ack = AckInfo.AckStopAlertOk
                            End If
                        Case EnumCommCmd.cmddltalert
                            If Not ti Is Nothing Then
                                ' Field 3 is the numeric operation mode. Fields 4 and 5 are the
                                ' work and rest times.
                                Dim mode As EnumDriveLongTimeAlertOprMode = sa(3)
                                RaiseEvent RecCommCmdDLTAlert(sa, ti, mode, sa(4), sa(5))
                                ack = AckInfo.AckDriveLongTimeAlertOk
                            End If
                        Case EnumCommCmd.cmdlowspdalert
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdLowSpdAlert(sa, ti, sa(3), sa(4))
                                ack = AckInfo.AckLowSpdAlertOk
                            End If
                        Case EnumCommCmd.cmdsendmsg
                            If Not ti Is Nothing Then
                                If sa.Length > 4 Then
                                    ' The message text arrives with "//" standing for ";" and a
                                    ' double backslash standing for ",", because both characters
                                    ' would otherwise be stripped or split above. For example,
                                    ' "a//b\\c" becomes "a;b,c". Field 4, when present, is
                                    ' converted to the isPhoneNum flag.
                                    RaiseEvent RecCommCmdSendMsg(sa, ti, sa(3).Replace("//", ";").Replace("\\", ","), sa(4))
                                Else
                                    RaiseEvent RecCommCmdSendMsg(sa, ti, sa(3).Replace("//", ";").Replace("\\", ","), False)
                                End If

                                ack = AckInfo.AckSendMsgOk
                            End If
                        Case EnumCommCmd.cmddistance
                            If Not ti Is Nothing Then
                                ' Field 3 converts to EnumDistanceMode and field 4 is the
                                ' distance.
                                RaiseEvent RecCommCmdDistance(sa, ti, sa(3), sa(4))
                                ack = AckInfo.AckDistanceOk
                            End If
                        Case EnumCommCmd.cmdsetdis
                            If Not ti Is Nothing Then
                                Dim driverNotLoginDistance As Integer = 200
                                Dim sleepDistance As Integer = 200
                                Dim emergencyDistance As Integer = 200
                                ' The three optional distances are read only when all of fields 5
                                ' to 7 exist, otherwise all keep 200. Field 4 is not read.
                                If sa.Length >= 8 Then
                                    driverNotLoginDistance = sa(5)
                                    sleepDistance = sa(6)
                                    emergencyDistance = sa(7)
                                End If
                                RaiseEvent RecCommCmdSetDistance(sa, ti, sa(3), driverNotLoginDistance, sleepDistance, emergencyDistance)
                                ack = AckInfo.AckCmdSetDistance
                            End If
                        Case EnumCommCmd.cmdcut
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdCut(sa, ti, sa(3))
                                ack = AckInfo.AckCutOk
                            End If
                        Case EnumCommCmd.cmdoverspeed
                            If Not ti Is Nothing Then
                                ' Without field 4, the continuous over-speed time defaults to 180.
                                Dim continueTime As Integer = 180
                                If sa.Length > 4 Then
                                    continueTime = sa(4)
                                End If
                                RaiseEvent RecCommCmdOverspeed(sa, ti, sa(3), continueTime)
                                ack = AckInfo.AckOverspeedOk
                            End If
                        Case EnumCommCmd.cmdostips
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdOverspeedTips(sa, ti, sa(3))
                                ' Tips share the acknowledgement value used by cmdoverspeed.
                                ack = AckInfo.AckOverspeedOk
                            End If
                        Case EnumCommCmd.cmdmodeselect
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdModeSelect(sa, ti, sa(3), sa(4))
                                ack = AckInfo.AckModeSelectOk
                            End If
                        Case EnumCommCmd.cmdphoneset
                            If Not ti Is Nothing Then
                                ' Fields 3 to 5 are the storage position, the set mode and the
                                ' phone number, in that order.
                                RaiseEvent RecCommCmdPhoneSet(sa, ti, sa(3), sa(4), sa(5))
                                ack = AckInfo.AckPhoneSetOk
                            End If
                        Case EnumCommCmd.cmdledopenclose
                            If Not ti Is Nothing Then
                                ' The text in field 3 is added to 1 numerically before the byte
                                ' conversion, so "0" becomes 1 and "1" becomes 2. The handler
                                ' receives that shifted value as EnumSetModePara.
                                Dim openOrClose As Byte = CByte(sa(3) + 1)
                                RaiseEvent RecCommCmdLedOpenClose(sa, ti, openOrClose)
                                ack = AckInfo.AckLedOpenCloseOk
                            End If
                        Case EnumCommCmd.cmdledmsgboxdelete
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdlEDMsgBoxDelete(sa, ti)
                                ack = AckInfo.AckLedMsgBoxDeleteOk
                            End If
                        Case EnumCommCmd.cmdledtime
                            If Not ti Is Nothing Then
                                ' The time sent is the server's current local time, and no field
                                ' of the line is read.
                                RaiseEvent RecCommCmdlEDTime(sa, ti, Now)
                                ack = AckInfo.AckLedTimeOk
                            End If
                        Case EnumCommCmd.cmdledlight
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdlEDLight(sa, ti, sa(3))
                                ack = AckInfo.AckLedLightOk
                            End If
                        ' cmdledalert (edalert) is handled below with the LED alert ack
                        Case EnumCommCmd.cmdlisten
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdListen(sa, ti, sa(3), sa(4))
                                ack = AckInfo.AckListenOk
                            End If
                        Case EnumCommCmd.cmdoilalert
                            If Not ti Is Nothing Then
                                ' Field order differs from the event's parameter order. Field 4
                                ' goes to oilAlertContinueTime, field 3 to oilAlertValue, and
                                ' field 5 to oprMode.
                                RaiseEvent RecCommCmdOilAlert(sa, ti, sa(4), sa(3), sa(5))
                                ack = AckInfo.AckOilAlertOk
                            End If
                        Case EnumCommCmd.cmdreset
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdReset(sa, ti)
                                ack = AckInfo.AckResetOk
                            End If
                        Case EnumCommCmd.cmdquery
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdQuery(sa, ti, sa(3))
                                ack = AckInfo.AckQueryOk
                            End If
                        Case EnumCommCmd.cmdsleep
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdSleep(sa, ti, sa(3))
                                ack = AckInfo.AckSleepOk
                            End If
                        Case EnumCommCmd.cmdjzarea
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdJZArea(sa, ti, sa(3))
                                ack = AckInfo.AckJZAreaOk
                            End If
                        Case EnumCommCmd.cmdtakephoto
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdTakePhoto(sa, ti, sa(3), sa(4), sa(5))
                                ack = AckInfo.AckTakePhotoOk
                            End If
                        Case EnumCommCmd.cmdatpopen
                            If Not ti Is Nothing Then
                                ' Field 3 must fit in a Byte. Codes 0, 1 and 2 map to query, set
                                ' or open, and cancel or clear or close. Any other code leaves
                                ' actiont at the enum's zero value.
                                Dim actionCode As Byte = sa(3)
                                Dim actiont As EnumSetModePara
                                Select Case actionCode
                                    Case 0
                                        actiont = EnumSetModePara.查询
                                    Case 1
                                        actiont = EnumSetModePara.设置或打开
                                    Case 2
                                        actiont = EnumSetModePara.取消或清零或关闭
                                End Select

                                ' Fields 4 and 5 must convert to DateTime. Field 6 is the camera,
                                ' field 7 the interval, and field 8 the photo resolution.
                                RaiseEvent RecCommCmdAutoTakePhotoSet(sa, ti, actiont, sa(4), sa(5), sa(6), sa(7), sa(8))
                                ack = AckInfo.AckAtpSetOk
                            End If
                        Case EnumCommCmd.cmdmsg
                            If Not ti Is Nothing Then
                                ' Field 3 is the numeric EnumMsgOprMode value.
                                Dim action As EnumMsgOprMode = sa(3)
                                RaiseEvent RecCommCmdMsgTransMit(sa, ti, action)
                                ack = AckInfo.AckMsgOk
                            End If
                        Case EnumCommCmd.cmdpos
                            If Not ti Is Nothing Then
                                ' Exit Sub leaves before the ack fields are set, so
                                ' cmdpos and cmdposxin never raise RecCommCmdAck.
                                ' sm is still disposed by Using.
                                My.Application.Log.WriteEntry(String.Format("向终端：{0},地址：{1},电话：{2}", ti.terminalID, sa(3), sa(4)))
                                RaiseEvent RecCommCmdPosForMobile(sa, ti, sa(3), sa(4))
                                ack = AckInfo.AckGetPosForMobile
                                Exit Sub
                            End If
                        Case EnumCommCmd.cmdposxin
                            If Not ti Is Nothing Then
                                My.Application.Log.WriteEntry(String.Format("向终端：{0},地址：{1},电话：{2}", ti.terminalID, sa(3), sa(4)))
                                RaiseEvent RecCommCmdPosForMobileXin(sa, ti, sa(3), sa(4))
                                ack = AckInfo.AckGetPosForMobile
                                Exit Sub
                            End If
                        Case EnumCommCmd.cmddfttts
                            If Not ti Is Nothing Then
                                ' Field 4 is not read. Field 3 selects the default TTS content and
                                ' field 5 is the point name. The acknowledgement reuses
                                ' AckSendMsgOk.
                                RaiseEvent RecCommCmdDftTTS(sa, ti, sa(3), sa(5))
                                ack = AckInfo.AckSendMsgOk
                            End If
                        Case EnumCommCmd.cmdbusTts
                            If Not ti Is Nothing Then
                                ' Fields are passed out of order: field 4 becomes the AckInfo
                                ' argument, field 3 the current point name, and field 5 the next
                                ' name.
                                RaiseEvent RecCommCmdBusTTS(sa, ti, sa(4), sa(3), sa(5))
                                ack = AckInfo.AckSendMsgOk
                            End If
                        Case EnumCommCmd.cmdComOilSet
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdComOilSet(sa, ti, sa(3))
                            End If
                        Case EnumCommCmd.cmdvehicle
                            ' The vehicle operation in field 3 is numeric. Vehicle data starts at
                            ' field 4 and is read by ClassVehicleInfo.FromStr.
                            Dim vopr As EnumVehicleOpr = sa(3)
                            Dim v As New ClassVehicleInfo
                            v.FromStr(sa, 4)
                            If v Is Nothing Then Exit Select
                            RaiseEvent RecCommCmdVehicle(sa, vopr, v, csn)
                        Case EnumCommCmd.CmdVinfo
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommVinfo(sa, ti)
                            End If
                        Case EnumCommCmd.cmdledalert
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommLedAlert(sa, ti)
                                ack = AckInfo.AckLedAlertOk
                            End If
                        Case EnumCommCmd.cmdgdian
                            If Not ti Is Nothing Then
                                RaiseEvent RecCommCmdGuaiDian(sa, ti, sa(3))
                                ack = AckInfo.cmdgdian
                            End If
                        Case EnumCommCmd.cmdipt
                            ' Field 3 is the longitude and field 4 the latitude, both converted
                            ' implicitly to Double.
                            RaiseEvent RecCmdIpt(sa, tid, sa(3), sa(4))
                        ' Only a line that FromStr accepts is stored and announced; on a rejected
                        ' line ack stays None.
                        Case EnumCommCmd.cmdtmsg 'cmdtmsg,csn,tid,msgno,active|unactive,starttime,endtime,starp,endp,content,deavtive
                            Dim tmsg As New ClassTaxiMsg
                            ' FromStr reads the message from field 3 onward and reports success as
                            ' a Boolean.
                            If tmsg.FromStr(sa, 3) Then
                                AddTaxiMsg(tmsg)
                                ' Raised even when AddTaxiMsg ignored the message as a duplicate
                                ' number, so the event's tmsg may differ from the dictionary
                                ' entry.
                                RaiseEvent RecTaxiMsg(sa, csn, tmsg)
                                ack = AckInfo.cmdtmsg
                            End If
                        Case EnumCommCmd.cmdoknavi
                            If Not ti Is Nothing Then
                                RaiseEvent RecCmdOKNavi(sa, ti, sa(3), sa(4))
                                ack = AckInfo.cmdoknavi
                            End If
                        Case EnumCommCmd.cmdsetshakealert
                            If Not ti Is Nothing Then
                                RaiseEvent RecCmdShakeAlert(sa, ti, sa(3), sa(4), sa(5), sa(6), sa(7), sa(8))
                                ack = AckInfo.cmdshakealert
                            End If
                        Case EnumCommCmd.cmdsetltinterval
                            If Not ti Is Nothing Then
                                RaiseEvent RecCmdSetLtInterval(sa, ti, sa(3), sa(4), sa(5))
                                ack = AckInfo.cmdsetltinterval
                            End If
                        Case EnumCommCmd.naviroute
                            If Not ti Is Nothing Then
                                Dim jsonStr As String = sa(3)
                                Dim mml As New Mapx.MMLine
                                ' The acknowledgement is set whether or not the route parsed,
                                ' while the event fires only on a successful parse.
                                If mml.FromStrForTrans(sa, 3) Then RaiseEvent RecNaviRoute(sa, ti, jsonStr, mml)
                                ack = AckInfo.NaviRoute
                            End If
                        Case EnumCommCmd.cmdTaxiFeeSet 'taxifeeset,csn,tid,taxifeesetjsonstr
                            If Not ti Is Nothing Then
                                ' The JSON in field 3 is URL-encoded, so commas and semicolons
                                ' inside it cannot break the split above.
                                Dim json As String = System.Web.HttpUtility.UrlDecode(sa(3))
                                Dim taxifeeSet As New ClassTaxiFeeSet
                                Dim js As New ClassJSONHelper
                                ' Deserialization starts from a fresh ClassTaxiFeeSet, and the
                                ' handler receives whatever ClassJSONHelper returns.
                                taxifeeSet = js.JsonDeserializer(Of ClassTaxiFeeSet)(json, taxifeeSet)
                                RaiseEvent RecCmdTaxiFeeSet(Me, ti, taxifeeSet)
                                ack = AckInfo.cmdTaxiFeeSet
                            End If
                        Case EnumCommCmd.cmdVoiceAdv
                            Dim advType As EnumAdvType = sa(3)
                            ' Fields 4 and 5 are decoded by ModuleZip.FromBase64NoZip. Base64 text
                            ' contains no commas or semicolons, so it survives the split intact.
                            Dim advC As String = ModuleZip.FromBase64NoZip(sa(4), False)
                            Dim advP As String = ModuleZip.FromBase64NoZip(sa(5), False)
                            RaiseEvent RecVoiceAdv(sa, ti, advType, advC, advP)

                    End Select
                    ' These three fields are set after the Select, so any command whose case did
                    ' not assign ack reports AckInfo.None. csn travels back in MyRecBytesTotal.
                    .MyTerminalID = tid
                    .MyProtocolNo = ack
                    .MyRecBytesTotal = csn
                End With
                ' Runs inside the Using block, before sm is disposed.
                RaiseEvent RecCommCmdAck(sa, sm)
            End Using
        Catch ex As Exception
            ' Catches conversion and index errors from the cases and exceptions thrown by event
            ' handlers, since events run synchronously. In both situations RecCommCmdAck is not
            ' raised.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchCommStr")
        End Try
    End Sub

    ''' <summary>
    ''' Raised for each cmdtmsg line whose message parses, with the line's csn.
    ''' </summary>
    Public Event RecTaxiMsg(ByVal sender As Object, ByVal csn As Integer, ByVal tam As ClassTaxiMsg)
End Class
