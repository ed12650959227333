' Holds the state of one incoming taxi call on a voice channel and reports, at most once, whether
' the call was acknowledged. Recorded audio arrives as byte chunks in CallVoiceData, and
' GetVoiceEntireData joins them into one array. Setting IsSendOver to True starts a reply timer.
' From then on, whichever comes first claims the single report under syncLockIsAcked and raises
' userCallAckEvent: IsAcked being set to True, or the timer's Elapsed. Both paths then stop and
' dispose the timer.
Imports WindowsControlLibrary.Voice

<Serializable()>
Public Class ClassTaxiCallVoiceChannel

#Region "一 通话通道属性"
    '呼叫通道关联的用户ID
    Dim _userID As String = ""
    ''' <summary>
    ''' 呼入终端时间
    ''' </summary>
    Private callDateValue As Date
    Public Property callDate() As Date
        Set(value As Date)
            Me.callDateValue = value
        End Set
        Get
            Return Me.callDateValue
        End Get
    End Property
    ''' <summary>
    ''' 呼入终端
    ''' </summary>
    Private callSrcValue As EnumAccessDeviceType
    Public Property CallSrc() As EnumAccessDeviceType
        Set(value As EnumAccessDeviceType)
            Me.callSrcValue = value
        End Set
        Get
            Return Me.callSrcValue
        End Get
    End Property
    ''' <summary>
    ''' 客户按键，数字。
    ''' </summary>
    Private pressKeyValue As Integer
    Public Property pressKey() As Integer
        Set(value As Integer)
            Me.pressKeyValue = value
        End Set
        Get
            Return Me.pressKeyValue
        End Get
    End Property
    ''' <summary>
    ''' 接收到的语音通道
    ''' </summary>
    Private channelValue As Byte
    Public Property Channel() As Byte
        Set(value As Byte)
            Me.channelValue = value
        End Set
        Get
            Return Me.channelValue
        End Get
    End Property
    Private callIndexValue As UShort
    Public Property CallIndex() As UShort
        Set(value As UShort)
            Me.callIndexValue = value
        End Set
        Get
            Return Me.callIndexValue
        End Get
    End Property
    ''' <summary>
    ''' 电召号码
    ''' </summary>
    Private callPhoneNumValue As String
    Public Property callPhoneNum() As String
        Set(value As String)
            Me.callPhoneNumValue = value
        End Set
        Get
            Return Me.callPhoneNumValue
        End Get
    End Property
    ''' <summary>
    ''' 附加信息
    ''' </summary>
    Private callMsgValue As String
    Public Property CallMsg() As String
        Set(value As String)
            Me.callMsgValue = value
        End Set
        Get
            Return Me.callMsgValue
        End Get
    End Property
    ''' <summary>
    ''' 录音数据
    ''' </summary>
    Private callVoiceDataValue As New System.Collections.Generic.List(Of Byte())
    Public Property CallVoiceData() As System.Collections.Generic.List(Of Byte())
        Set(value As System.Collections.Generic.List(Of Byte()))
            Me.callVoiceDataValue = value
        End Set
        Get
            Return Me.callVoiceDataValue
        End Get
    End Property
    ''' <summary>
    ''' 取得完整的录音数据数组
    ''' </summary>
    Public Function GetVoiceEntireData() As Byte()
        ' The result grows once per chunk, and each chunk is copied at the running offset. For
        ' example, chunks of 3 and 5 bytes give an 8-byte array, with the second chunk starting at
        ' index 3. An empty list returns an empty array.
        Dim entireAry As Byte() = {}
        Dim count As Integer = 0
        For Each bAry As Byte() In Me.CallVoiceData
            Array.Resize(entireAry, entireAry.Length + bAry.Length)
            Array.Copy(bAry, 0, entireAry, count, bAry.Length)
            count += bAry.Length
        Next
        Return entireAry
    End Function
    ''' <summary>
    ''' 开始发送语音
    ''' </summary>
    Private isBeginSendValue As Boolean
    Public Property isBeginSend() As Boolean
        Set(value As Boolean)
            Me.isBeginSendValue = value
        End Set
        Get
            Return Me.isBeginSendValue
        End Get
    End Property
    ''' <summary>
    ''' 此客户发送完毕，若app不回复，则进入超时
    ''' </summary>
    Private isSendOverValue As Boolean
    Public Property IsSendOver() As Boolean
        Set(ByVal value As Boolean)
            Me.isSendOverValue = value
            If value Then
                ' Any exception while setting or starting the timer is swallowed, which leaves
                ' IsSendOver True with no timeout running. Setting False neither stops nor resets
                ' the timer.
                Try
                    Select Case Me.CallSrc
                        Case EnumAccessDeviceType.IOS, EnumAccessDeviceType.安卓
                            ' Mobile sources wait twice (3 seconds per recorded chunk plus 5
                            ' seconds). With 4 chunks this is ((4*3)+5)*1000*2 = 34000 ms. Every
                            ' other source gets a fixed 80000 ms.
                            overTimeTimer.Interval = (((Me.CallVoiceData.Count * 3) + 5) * 1000) * 2
                        Case Else
                            overTimeTimer.Interval = 80000  '1.33分钟
                    End Select
                    overTimeTimer.Start()
                Catch ex As Exception
                End Try
            End If
        End Set
        Get
            Return Me.isSendOverValue
        End Get
    End Property

    ''' <summary>
    ''' 服务端的回复超时
    ''' </summary>
    WithEvents overTimeTimer As New Timers.Timer
    ''' <summary>
    ''' The report flag is tested and claimed inside the same lock that the IsAcked setter uses, so
    ''' only one of the two paths raises userCallAckEvent. Here the sender passed on is the timer,
    ''' whereas IsAcked passes Me.
    ''' </summary>
    Private Sub overTimeTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles overTimeTimer.Elapsed
        Try
            Dim report As Boolean
            Dim acked As Boolean
            SyncLock syncLockIsAcked
                report = Not Me.ackReportedValue
                Me.ackReportedValue = True
                acked = Me.isAckedValue
            End SyncLock
            ' If IsAcked has already claimed the report, this path raises nothing and only stops
            ' the timer.
            If report Then
                If Not acked Then
                    RaiseEvent userCallAckEvent(sender, Me.callDate, Me.CallIndex, Me.callPhoneNum, Me.CallSrc, _userID, EnumTaxiCallAckResult.超时无应答)
                Else
                    RaiseEvent userCallAckEvent(sender, Me.callDate, Me.CallIndex, Me.callPhoneNum, Me.CallSrc, _userID, EnumTaxiCallAckResult.已应答_成功确认)
                End If
            End If
            '停止计时器，20110307
            With Me.overTimeTimer
                ' Stopping and disposing makes the timeout fire once, even though Timers.Timer
                ' repeats by default.
                .Stop()
                .Dispose()
            End With
        Catch ex As Exception
            ' Failures are only logged at Critical level, and no report is retried.
            Call My.Application.Log.WriteException(ex, TraceEventType.Critical, "overTimeTimer_Elapsed")
        End Try
    End Sub
    ''' <summary>
    ''' 确认是否已应答
    ''' </summary>
    Public Event userCallAckEvent(o As Object, callDate As Date, callIndex As UShort, callPhoneNum As String, callSrc As EnumAccessDeviceType, userID As String, acked As EnumTaxiCallAckResult)
    ''' <summary>
    ''' 是否已经被处理，即已应答。
    ''' </summary>
    Dim syncLockIsAcked As New Object
    ''' <summary>
    ''' isAckedValue and ackReportedValue are read and written only inside syncLockIsAcked.
    ''' ackReportedValue is never cleared, so a call reports its result at most once.
    ''' </summary>
    Private isAckedValue As Boolean
    Private ackReportedValue As Boolean
    Public Property IsAcked() As Boolean
        Set(ByVal value As Boolean)
            ' The lock covers the flag and the one-time report decision. The event and the
            ' timer stop run outside it.
            Dim report As Boolean
            SyncLock syncLockIsAcked
                Me.isAckedValue = value
                ' Setting False after a report clears the acknowledged flag but cannot produce a
                ' second report.
                report = value AndAlso Not Me.ackReportedValue
                If report Then Me.ackReportedValue = True
            End SyncLock

            Try
                ' The event is raised once, on the first True set, with 已应答_成功确认.
                If report Then
                    RaiseEvent userCallAckEvent(Me, Me.callDate, Me.callIndex, Me.callPhoneNum, Me.callSrc, _userID, EnumTaxiCallAckResult.已应答_成功确认)
                End If

                ' A tick already queued can still run Elapsed after Stop. Elapsed then finds
                ' the result already reported and raises nothing.
                If value Then
                    '停止计时器，20110307
                    With Me.overTimeTimer
                        ' Every True set stops and disposes the timer, including repeats after the
                        ' first.
                        .Stop()
                        .Dispose()
                    End With
                End If
            Catch ex As Exception
                ' The stack trace is appended to the log message text.
                Call My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallVoiceChannel_IsAcked" & ex.StackTrace)
            End Try
        End Set
        Get
            ' Reading under the lock keeps the value consistent with the report decision made in
            ' the setter and in Elapsed.
            SyncLock syncLockIsAcked
                Return Me.isAckedValue
            End SyncLock
        End Get
    End Property
    Private ackVnoValue As String
    ''' <summary>
    ''' 应答者工号，每次应答后更新。人为指定
    ''' </summary>
    Public Property AckVno() As String
        Set(ByVal value As String)
            Me.ackVnoValue = value
        End Set
        Get
            Return Me.ackVnoValue
        End Get
    End Property
    Private ackTidValue As String
    ''' <summary>
    ''' 应答者邀请码，每次应答后更新。人为指定
    ''' </summary>
    Public Property AckTid() As String
        Set(ByVal value As String)
            Me.ackTidValue = value
        End Set
        Get
            Return Me.ackTidValue
        End Get
    End Property
    Private ackDateValue As Date
    ''' <summary>
    ''' 应答日期，每次应答后更新。自动
    ''' </summary>
    Public Property AckDate() As Date
        Set(ByVal value As Date)
            Me.ackDateValue = value
        End Set
        Get
            Return Me.ackDateValue
        End Get
    End Property

#End Region
    ''' <summary>
    ''' Reads IsAcked through its locked getter. pressKey and the audio chunks are not included.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("AckDate:{0}, AckTid:{1}, AckVno:{2}, callDate:{3}, CallIndex:{4}, CallMsg:{5}, callPhoneNum:{6}, CallSrc:{7}, Channel:{8}, IsAcked:{9}, isBeginSend:{10}, IsSendOver:{11}, _userID:{12}",
                             Me.AckDate, Me.AckTid, Me.AckVno, Me.callDate, Me.CallIndex, Me.CallMsg, Me.callPhoneNum, Me.CallSrc, Me.Channel, Me.IsAcked, Me.isBeginSend, Me.IsSendOver, Me._userID)
    End Function
    Public Sub New(ByVal userID As String)
        ' callDate is assigned here and again inside the With block, and the later Now wins.
        callDate = Now
        _userID = userID
        With Me
            .AckDate = Now
            .AckTid = ""
            .AckVno = ""
            .callDate = Now
            ' Nothing assigned to CallIndex and Channel gives 0.
            .CallIndex = Nothing
            .CallMsg = ""
            .callPhoneNum = ""
            .CallSrc = EnumAccessDeviceType.未知
            .CallVoiceData = New List(Of Byte())
            .Channel = Nothing
            ' Setting False raises no event.
            .IsAcked = False
            .isBeginSend = False
            ' False only stores the flag. The timer is armed later, when a caller sets this to
            ' True.
            .IsSendOver = False
            .pressKey = -1

        End With
    End Sub
End Class
