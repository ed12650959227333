' Sends weather-warning text messages about delivery sites to drivers, project managers, carrier
' staff and configured users of other roles, and records each message in the database. A sync
' timer loads the alert configuration and the warning list. When automatic sending is enabled, a
' second timer built from the configured send hour runs SendSmsOnTime. That pass matches each
' online five-data record's Rcv_Name against the warnings and hands every recipient to
' SendSmsToUser. SendSmsToUser builds the text for the recipient's role, throttles repeats per
' phone and site through sendSmsHash, raises NeedSendSms for delivery and then calls WriteSmsToDB.
' sendSmsHash can be saved to and restored from a file, so throttling can carry over between runs.
Imports System.Data.SqlClient

Namespace ZenriRen

Public Class ClassZenriRenWeatherSendSmsManager
    Private yuJingSmsManager As New ClassZenrirenYujingSmsManager
    Private zenrirenWeatherAlertConfManager As New ClassZenriRenWeatherAlertConfigManager
    Private zenriRenWeatherALertUserManager As New ClassZenrirenWeatherAlertUserManager
    Private zenriRenCarrierUserManager As New ClassZenriRenCarrierUserManager
    Private zenriRenWeatherDBManager As New ClassZenriRenWeatherYuJingDBManager
    Private zenriRenManager As New ClassZenriRenManager
    Private userinfoManager As New ClassUserInfoManager
    ''' <summary>
    ''' Starts as a fresh object, but every sync replaces it with whatever GetClass returns, which
    ''' can be Nothing; each sending path checks for Nothing before using it.
    ''' </summary>
    Private userAlertConf As New ClassZenriRenWeatherAlertConf
    ''' <summary>
    ''' Raised once for each message that passes throttling; this class does not deliver anything
    ''' itself, so a handler must send msg to phone.
    ''' </summary>
    Event NeedSendSms(ByVal o As Object, ByVal phone As String, ByVal username As String, ByVal rcvName As String, ByVal userRole As EnumZenriRenUserRole, ByVal msg As String)

    ''' <summary>
    ''' Keys are KeyValuePair(phone, rcv_name) and values are the last send time, so one phone is
    ''' throttled per site while it can still receive messages for other sites.
    ''' </summary>
    Private sendSmsHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private _dbStr As String = ""

    ''' <summary>
    ''' Built for the hour after construction; its TimeArrial event reloads the configuration and
    ''' the warnings through SyncAlertConfOnHour.
    ''' </summary>
    Dim WithEvents syncTimer As New ClassExcuteOnHour(Now.Hour + 1, Nothing)

    ''' <summary>
    ''' Created only when auto send is enabled, and rebuilt on each sync so that a changed
    ''' smsSendTime takes effect; assigning a WithEvents field moves the TimeArrial handler to the
    ''' new instance.
    ''' </summary>
    Dim WithEvents sendSMSTimer As ClassExcuteOnHours

    Public Sub New(ByVal dbStr As String, ByVal isEnableAutoSend As Boolean)
        Try
            _dbStr = dbStr
            ' This runs before _isEnableAutoSend is set, so this first sync never builds the send
            ' timer; the block below builds it once instead.
            SyncAlertConfOnHour()

            _isEnableAutoSend = isEnableAutoSend
            If isEnableAutoSend Then
                Dim intList As New List(Of Integer)
                ' If the configuration failed to load, userAlertConf is Nothing here and this
                ' access throws. The exception is logged and no send timer exists until a later
                ' sync builds one.
                intList.Add(userAlertConf.smsSendTime)
                sendSMSTimer = New ClassExcuteOnHours(intList, "")
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherSendSms_ new" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' A field initializer, so the path is fixed in the application's directory when the object is
    ''' created.
    ''' </summary>
    Dim sendSmsHashFile As String = My.Application.Info.DirectoryPath & "\sendSmsHash.mem"

    Public Sub SaveCurrentData()  '保存发送短信的状态信息，指在某个时间"不要给司机发，但给物流服协"发了的情况
        Try
            My.Application.Log.WriteEntry("正在保存发送短信状态数据，共：" & sendSmsHash.Count)
            ' FileMode.Create overwrites any earlier file, so only the current throttle state is
            ' kept.
            SaveMemFileFromHashtable(sendSmsHashFile, sendSmsHash, "SaveCurrentData_sendSmsHashFile", IO.FileMode.Create)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveCurrentData_sendSmsHashFile")
        End Try
    End Sub

    Public Sub ReadCurrentData() '读取上次保存的发送短信的状态信息，指在某个时间"不要给司机发，但给物流服协"发了的情况
        Try
            My.Application.Log.WriteEntry("正在读取状态数据")
            Dim ht As Hashtable = ReadMemFile2Hashtable(sendSmsHashFile)
            ' The whole table is replaced only when the file yields one; on Nothing the existing
            ' in-memory entries stay.
            If ht IsNot Nothing Then
                sendSmsHash = ht
            End If
            My.Application.Log.WriteEntry("状态数据读取完成")
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadCurrentData")
        End Try
    End Sub

    Public Sub SendSmsOnTime()  '每隔一个小时，需要执行该函数，以判断当前的系统时间，是否需要开始发短信
        Try
            My.Application.Log.WriteEntry("定时到，开始执行发送天气短信")
            ' One connection serves every lookup and insert of this pass, and the Using block
            ' closes it, including on the early exit below.
            Using sqlConn As New SqlConnection(_dbStr)
                sqlConn.Open()

                If userAlertConf Is Nothing Then
                    My.Application.Log.WriteEntry(String.Format("天气预警用户配置为空，不再执行"))
                    Exit Sub
                End If

                Dim allOnlineFDList As List(Of ClassFiveData) = zenriRenManager.GetAllOnlineFiveDataList(sqlConn) '获取所有的在线风机的五数据

                ' Roles are walked in the order Enum.GetValues returns them; each case picks
                ' recipients differently, but all of them match warnings to a record by Rcv_Name.
                For Each roleItem As EnumZenriRenUserRole In [Enum].GetValues(GetType(EnumZenriRenUserRole))
                    Select Case roleItem
                        Case EnumZenriRenUserRole.司机
                            For Each subFD In allOnlineFDList
                                ' For example, a beginDate 13 hours ago gives 13, which is above
                                ' 12, so the driver is considered; 10 hours ago gives 10 and the
                                ' record is skipped.
                                If DateDiff(DateInterval.Hour, subFD.beginDate, Now) <= 12 Then '只有启运时间是在12小时之前，才需要向物流服务商提示
                                    My.Application.Log.WriteEntry(String.Format("{0}启运时间在12小时内，不给司机{1}发送短信", subFD.Rcv_Name, subFD.Driver_Name))
                                    Continue For
                                End If

                                Dim weatherYuJingListOfDriver As List(Of ClassZenrirenWeatherYuJingWeek) '向司机发送同样的短信，向所有的指定角色的人员，发送相同的内容
                                ' Only warnings whose infoName equals the record's Rcv_Name are
                                ' used; a record with no matching warning produces no call.
                                weatherYuJingListOfDriver = (From yjw In allWeatherAlertList Where yjw.infoName = subFD.Rcv_Name).ToList

                                If weatherYuJingListOfDriver.Count > 0 Then
                                    SendSmsToUser(subFD.Driver_Phone, subFD.Driver_Name, roleItem, subFD.Rcv_Name, weatherYuJingListOfDriver, userAlertConf, subFD, sqlConn)
                                End If
                            Next


                        Case EnumZenriRenUserRole.项目经理
                            For Each subFD In allOnlineFDList
                                If DateDiff(DateInterval.Hour, subFD.beginDate, Now) <= 12 Then '只有启运时间是在12小时之前，才需要向物流服务商提示
                                    My.Application.Log.WriteEntry(String.Format("{0}启运时间在12小时内，不给项目经理:{1}发送短信", subFD.Rcv_Name, subFD.PROJECT_OA_LOGIN))
                                    Continue For
                                End If

                                ' An empty PROJECT_OA_LOGIN skips the record without logging; a
                                ' login with no user record is only logged. The user lookup
                                ' supplies only the name, because the phone comes from the
                                ' record's pm_phone.
                                If subFD.PROJECT_OA_LOGIN.Length > 0 Then
                                    Dim userinfo As ClassUserInfo
                                    userinfo = userinfoManager.GetUserinfoByUsername(subFD.PROJECT_OA_LOGIN, sqlConn, True)
                                    If userinfo IsNot Nothing Then
                                        Dim weatherYuJingListOfPM As List(Of ClassZenrirenWeatherYuJingWeek) '向司机发送同样的短信，向所有的指定角色的人员，发送相同的内容
                                        weatherYuJingListOfPM = (From yjw In allWeatherAlertList Where yjw.infoName = subFD.Rcv_Name).ToList

                                        If weatherYuJingListOfPM.Count > 0 Then
                                            SendSmsToUser(subFD.pm_phone, userinfo.UserName, roleItem, subFD.Rcv_Name, weatherYuJingListOfPM, userAlertConf, subFD, sqlConn)
                                        End If
                                    Else
                                        My.Application.Log.WriteEntry(String.Format("项目经理{0}不存在，不执行", subFD.PROJECT_OA_LOGIN))
                                    End If
                                End If

                            Next

                        Case EnumZenriRenUserRole.物流服务商
                            For Each subFD In allOnlineFDList
                                If DateDiff(DateInterval.Hour, subFD.beginDate, Now) <= 12 Then '只有启运时间是在12小时之前，才需要向物流服务商提示
                                    My.Application.Log.WriteEntry(String.Format("{0}启运时间在12小时内，不给物流服务商{1}发送短信", subFD.Rcv_Name, subFD.Carrier_Name))
                                    Continue For
                                End If

                                Dim userinfoList As List(Of ClassUserInfo)
                                ' Every user returned for the carrier number gets a separate
                                ' message, and each one is throttled by its own phone.
                                userinfoList = userinfoManager.GetUserinfoByCarrier_NumForZenrirenWeather(sqlConn, subFD.Carrier_Number)
                                If userinfoList IsNot Nothing Then
                                    For Each userinfoItem In userinfoList '向物流服务商的所有相关人员发送alertConf定义的短信
                                        Dim weatherYuJingListOfCarrier As List(Of ClassZenrirenWeatherYuJingWeek) '向司机发送同样的短信，向所有的指定角色的人员，发送相同的内容
                                        weatherYuJingListOfCarrier = (From yjw In allWeatherAlertList Where yjw.infoName = subFD.Rcv_Name).ToList
                                        If weatherYuJingListOfCarrier.Count > 0 Then
                                            SendSmsToUser(userinfoItem.Phone, userinfoItem.ContactUser, roleItem, subFD.Rcv_Name, weatherYuJingListOfCarrier, userAlertConf, subFD, sqlConn)
                                        Else
                                            My.Application.Log.WriteEntry(String.Format("没有当前角色{0}的配置，不执行", roleItem))
                                        End If

                                    Next
                                Else
                                    My.Application.Log.WriteEntry(String.Format("物流服务商{0}不存在，不执行", subFD.PROJECT_OA_LOGIN))
                                End If

                            Next
                        Case Else
                            ' Other roles take their recipients from the alert-user table. There
                            ' is no 12-hour start check here, so each listed user is matched
                            ' against every online record.
                            Dim userAlertList = zenriRenWeatherALertUserManager.GetListByUserRole(sqlConn, roleItem)
                            If userAlertList Is Nothing Then
                                Continue For
                            End If

                            For Each userItem In userAlertList
                                For Each subFD In allOnlineFDList
                                    Dim weatherYuJingListOfPMAndOther As List(Of ClassZenrirenWeatherYuJingWeek) '向司机发送同样的短信，向所有的指定角色的人员，发送相同的内容
                                    weatherYuJingListOfPMAndOther = (From yjw In allWeatherAlertList Where yjw.infoName = subFD.Rcv_Name).ToList

                                    If weatherYuJingListOfPMAndOther.Count > 0 Then
                                        SendSmsToUser(userItem.phone, userItem.accountName, roleItem, subFD.Rcv_Name, weatherYuJingListOfPMAndOther, userAlertConf, subFD, sqlConn)
                                    End If

                                Next
                            Next


                    End Select
                Next

            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendSms_ ClassZenriRenWeatherSendSms" & ex.StackTrace)
        End Try

    End Sub

    Public Sub SendSmsToUser(ByVal phone As String, ByVal userName As String, ByVal userRole As EnumZenriRenUserRole, ByVal rcv_name As String, ByVal yuJingWeekList As List(Of ClassZenrirenWeatherYuJingWeek), ByVal weatherAlertConf As ClassZenriRenWeatherAlertConf, ByVal fd As ClassFiveData, ByVal sqlConn As SqlConnection)
        Try

            ' A role with no level configuration gets nothing. The level configuration decides
            ' what each weekly warning contributes to the text.
            Dim yujingLevelConf As ClassZenriRenWeatherYujingLevelConf = weatherAlertConf.yuJingUserRoleConf.GetYujingLevelConfByUserRole(userRole)
            If yujingLevelConf Is Nothing Then
                Exit Sub
            End If

            Dim elem As ClassZenrirenWeatherYuJingWeek
            ' For example, an 11-character number passes, while a 10-character one is logged and
            ' dropped; a Nothing phone throws and is caught below.
            If phone.Length > 10 Then '手机号码有效，判断是开始发短信，并开始发送
                Dim pair As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)(phone, rcv_name)
                Dim sendSms As String = ""
                For Each elem In yuJingWeekList
                    ' Text from all matched warnings is joined, so one message covers every
                    ' warning for the site.
                    sendSms = sendSms & elem.ToStringByYuJingLevel(yujingLevelConf)
                Next

                If Trim(sendSms).Length = 0 Then Exit Sub '如果没有可以发送的内容，则不发送，退出

                If sendSmsHash.ContainsKey(pair) = False Then '向某一个手机号码发送第一次短信
                    ' The first message for this phone and site goes out without a time check, and
                    ' the send time is recorded before the event is raised. If a handler throws,
                    ' the entry stays stored and no database row is written.
                    sendSmsHash.Add(pair, Now)
                    RaiseEvent NeedSendSms(Me, phone, userName, rcv_name, userRole, sendSms)
                    Call WriteSmsToDB(sendSms, phone, userName, userRole, fd, sqlConn)
                Else
                    Dim lastSendTime As Date = sendSmsHash.Item(pair)
                    ' For example, a message sent at 09:00 and a next-day run at 09:00 gives 24,
                    ' which meets 23, so it is sent; a rerun at 15:00 on the same day gives 6 and
                    ' is suppressed.
                    If DateDiff(DateInterval.Hour, lastSendTime, Now) >= 23 Then '距离上一次发送时间，超过23个小时，则发送新消息。不足23小时内发送的，就不再发送了
                        sendSmsHash.Item(pair) = Now
                        RaiseEvent NeedSendSms(Me, phone, userName, rcv_name, userRole, sendSms)
                        Call WriteSmsToDB(sendSms, phone, userName, userRole, fd, sqlConn)
                    Else
                        My.Application.Log.WriteEntry(String.Format("userName:{0}, userRole:{1}, rcv_name:{2}, phone:{3},上次发送时间为：{4},23小时内已发送过短信，不再发送，退出", userName, userRole, rcv_name, phone, lastSendTime))
                        Exit Sub
                    End If
                End If
            Else '号码无效
                My.Application.Log.WriteEntry(String.Format("userName:{0}, userRole:{1}, rcv_name:{2}, phone:{3}电话长度不够，不发送短信，退出", userName, userRole, rcv_name, phone))
                Exit Sub
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendSmsToUser")
        End Try

    End Sub

    Public Sub WriteSmsToDB(ByVal sendSms As String, ByVal phone As String, ByVal userName As String, ByVal userRole As EnumZenriRenUserRole, ByVal fd As ClassFiveData, ByVal sqlConn As SqlConnection)
        Try

            ' For example, "123-4567-8901" becomes "12345678901" and is stored. A phone that is
            ' still not numeric after cleaning is not recorded, although NeedSendSms was already
            ' raised for it.
            phone = Trim(phone)
            phone = phone.Replace("-", "")
            If IsNumeric(phone) = False Then
                Exit Sub
            End If

            Dim sms As ClassZenrirenYujingSms
            sms = New ClassZenrirenYujingSms
            With sms
                .createDate = Now
                .Doc_Number = fd.Doc_Number
                .yuJingSite = fd.Rcv_Name
                .yuJingContent = sendSms
                .rcvPhone = phone
                .userName = userName
                .userRole = userRole
            End With
            ' Doc_Number and the warning site come from the five-data record, which ties each
            ' stored message to one shipment.
            yuJingSmsManager.Insert(sqlConn, sms)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteSmsToDB")
        End Try
    End Sub

    ''' <summary>
    ''' Opens its own connection for callers that lack one and delegates to the overload below,
    ''' which closes with it.
    ''' </summary>
    Public Sub SendSmsToDriver(ByVal dbStr As String, ByVal fd As ClassFiveData)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                SendSmsToDriver(sqlconn, fd)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendSmsToDriver")
        End Try
    End Sub

    Dim _isEnableAutoSend As Boolean
    ''' <summary>
    ''' Sends to one driver immediately, without the 12-hour start check used by the scheduled pass;
    ''' the per-phone, per-site throttle in SendSmsToUser still applies.
    ''' </summary>
    Public Sub SendSmsToDriver(ByVal sqlConn As SqlConnection, ByVal fd As ClassFiveData)
        Try

            If userAlertConf Is Nothing Then
                My.Application.Log.WriteEntry(String.Format("天气预警用户配置为空，不再执行"))
                Exit Sub
            End If
            Dim weatherYuJingListOfDriver As List(Of ClassZenrirenWeatherYuJingWeek) '向司机发送同样的短信，向所有的指定角色的人员，发送相同的内容
            weatherYuJingListOfDriver = (From yjw In allWeatherAlertList Where yjw.infoName = fd.Rcv_Name).ToList

            If weatherYuJingListOfDriver.Count > 0 Then
                SendSmsToUser(fd.Driver_Phone, fd.Driver_Name, EnumZenriRenUserRole.司机, fd.Rcv_Name, weatherYuJingListOfDriver, userAlertConf, fd, sqlConn)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendSmsToDriver_ ClassZenriRenWeatherSendSms" & ex.StackTrace)
        End Try
    End Sub

    Private Sub syncTimer_TimeArrial(ByVal o As Object, ByVal tag As Object) Handles syncTimer.TimeArrial
        SyncAlertConfOnHour()
    End Sub

    Public Sub SyncAlertConfOnHour()
        Try
            Using sqlconn As New SqlConnection(_dbStr)
                sqlconn.Open()
                ' The parsed alertConfig string fills the role and level settings that
                ' SendSmsToUser reads through yuJingUserRoleConf.
                userAlertConf = zenrirenWeatherAlertConfManager.GetClass(sqlconn, "")
                If userAlertConf IsNot Nothing Then userAlertConf.ConvertStringToConf(userAlertConf.alertConfig)
                If _isEnableAutoSend AndAlso userAlertConf IsNot Nothing Then '如果过了一个小时，还不存当前的配置为何，则确保另外的一个定时器，
                    Dim intList As New List(Of Integer)
                    intList.Add(userAlertConf.smsSendTime)
                    sendSMSTimer = New ClassExcuteOnHours(intList, "")
                End If

                ' The warning list is refreshed on every sync, and the sending methods read it
                ' without reloading, so messages reflect the last sync.
                allWeatherAlertList = zenriRenWeatherDBManager.GetYuJingList(sqlconn)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SyncAlertConfOnHour:" & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Starts empty, so any sending before the first successful sync finds no matching warnings.
    ''' </summary>
    Private allWeatherAlertList As New List(Of ClassZenrirenWeatherYuJingWeek)

    ''' <summary>
    ''' Raised by the timer built from smsSendTime; it runs the full scheduled pass over all roles.
    ''' </summary>
    Private Sub sendSMSTimer_TimeArrial(ByVal o As Object, ByVal tag As Object) Handles sendSMSTimer.TimeArrial
        SendSmsOnTime()
    End Sub

End Class

End Namespace
