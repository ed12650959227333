''' <summary>
''' Holds one trip's details: the fields copied from ClassTangCiSet, plus an ordered log of zone
''' state changes. Batch adds to this log only for zones found in ZoneSnListArr, and skips a report
''' that repeats the newest entry. roadRunningLogClear empties the log. ToTangCiSet and ToString
''' give the copied fields back as a ClassTangCiSet or as a comma-separated line after the base
''' string.
''' </summary>
<Serializable()> _
Public Class ClassRoadDetails
    Inherits ClassRoadOrders

    ''' <summary>
    ''' Entries are kept in arrival order, and Batch compares each new report only with the last
    ''' one.
    ''' </summary>
    Private roadRunningLogListValue As New List(Of ClassRoadRunningLog)

    ''' <summary>
    ''' orderName is the creation time written as fourteen digits, year to second, so two details
    ''' made in the same second share a name.
    ''' </summary>
    Public Sub New()
        With Me '默认值
            .centersn = -1
            .createDate = Now
            .orderName = Now.ToString("yyyyMMddHHmmss")
            .orderSn = -1
            .zoneList = ""
        End With
    End Sub

    ''' <summary>
    ''' Copies seven shared fields only; Vehicleno, TerminalID and the running log are not carried
    ''' into the ClassTangCiSet.
    ''' </summary>
    Public Function ToTangCiSet() As ClassTangCiSet
        Dim tcSet = New ClassTangCiSet
        With tcSet
            .centersn = Me.centersn
            .isAlwaysEnable = Me.isAlwaysEnable
            .orderSn = Me.orderSn
            .tcName = Me.tcName
            .tcSN = Me.tcSN
            .tcState = Me.tcState
            .vsn = Me.vsn
        End With
        Return tcSet
    End Function


    Public Property roadRunningLogList As List(Of ClassRoadRunningLog)
        Get
            Return roadRunningLogListValue
        End Get
        Set(ByVal value As List(Of ClassRoadRunningLog))
            ' Stores the given list reference, so the caller and this object then share and change
            ' the same list.
            roadRunningLogListValue = value
        End Set
    End Property

    ''' <summary>
    ''' 清除记录
    ''' </summary>
    Public Sub roadRunningLogClear()
        roadRunningLogListValue.Clear()
        ' The log line names the terminal, trip and order so that a cleared history can be traced.
        My.Application.Log.WriteEntry(String.Format("roadRunningLogListValue清除,Me.TerminalID:{0}, Me.tcName:{1}, Me.orderName:{2}, Me.orderSn:{3}", Me.TerminalID, Me.tcName, Me.orderName, Me.orderSn))

    End Sub

    ''' <summary>
    ''' Only consecutive repeats are suppressed: reports of zone 3 in states A, A, B, A are stored
    ''' as A, B, A.
    ''' </summary>
    Public Sub Batch(ByVal sm As ClassSendMsg, ByVal zoneSn As Integer, ByVal zoneState As EnumZoneState)
        Try
            Dim zoneSnIndex = ZoneSnListArr.IndexOf(zoneSn)
            ' A zone not in ZoneSnListArr is only logged and never recorded; the index is used
            ' just as a membership test.
            If zoneSnIndex <> -1 Then
                Dim tempRoadRunningLog As New ClassRoadRunningLog
                With tempRoadRunningLog
                    .Sm = sm
                    .ZoneSn = zoneSn
                    .ZoneState = zoneState
                End With


                If roadRunningLogListValue.Count = 0 Then
                    roadRunningLogListValue.Add(tempRoadRunningLog)
                    ' The count is read after Add, so the first entry logs a count of 1.
                    My.Application.Log.WriteEntry(String.Format("roadRunningLogList数量为{3}，添加。 zoneSn:{0}, zoneState:{1}, sm.MyTerminalID:{2}",
                                       zoneSn, zoneState, sm.MyTerminalID, roadRunningLogListValue.Count))
                Else
                    Dim lastLog As ClassRoadRunningLog = roadRunningLogListValue(roadRunningLogListValue.Count - 1)
                    ' Both zone and state must match the newest entry to skip; zone 4 in state A
                    ' after zone 3 in state A is still added.
                    If lastLog.ZoneState = zoneState And lastLog.ZoneSn = zoneSn Then
                        My.Application.Log.WriteEntry(String.Format("状态相同，不再添加。 zoneSn:{0}, zoneState:{1}, sm.MyTerminalID:{2},roadRunningLogListValue.Count:{3}",
                                       zoneSn, zoneState, sm.MyTerminalID, roadRunningLogListValue.Count))
                    Else
                        roadRunningLogListValue.Add(tempRoadRunningLog)
                        My.Application.Log.WriteEntry(String.Format("状态不同，添加。 zoneSn:{0}, zoneState:{1}, sm.MyTerminalID:{2},lastLog.ZoneSn:{3} ,lastLog.ZoneState:{4},roadRunningLogListValue.Count:{5}",
                          zoneSn, zoneState, sm.MyTerminalID, lastLog.ZoneSn, lastLog.ZoneState, roadRunningLogListValue.Count))
                    End If
                End If

            Else
                My.Application.Log.WriteEntry(String.Format("ClassRoadDetails_Batch,zoneSn:{0},MyTerminalID:{1},zoneSnIndex=-1", zoneSn, sm.MyTerminalID))
            End If
        Catch ex As Exception
            ' Any exception is logged as Critical and swallowed, so callers never see a failure
            ' and the list keeps whatever was added before it.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadDetails_Batch")
        End Try
    End Sub

#Region "从ClassTangCiSet中复制过来，为了保持兼容"
#Region "基          本"
    Private tcNameValue As String
    Public Property tcName As String
        Get
            Return tcNameValue
        End Get
        Set(ByVal value As String)
            tcNameValue = value
        End Set
    End Property


    Private tcSNValue As Integer
    Public Property tcSN As Integer '此序号用于数据库表索引，在保存数据后，调用窗体更新趟次表ID
        Get
            Return tcSNValue
        End Get
        Set(ByVal value As Integer)
            tcSNValue = value
        End Set
    End Property

    Private vehicleNoValue As String
    Public Property Vehicleno As String
        Get
            Return vehicleNoValue
        End Get
        Set(ByVal value As String)
            vehicleNoValue = value
        End Set
    End Property

    Private terminalIDValue As String
    Public Property TerminalID As String 'CPU板ID
        Get
            Return terminalIDValue
        End Get
        Set(ByVal value As String)
            terminalIDValue = value
        End Set
    End Property


    Private vsnValue As Integer
    Public Property vsn As Integer '车厢序号,对应界面中的 1号车 2号车 3号车
        Get
            Return vsnValue
        End Get
        Set(ByVal value As Integer)
            vsnValue = value
        End Set
    End Property


    Private tcStateValue As EnumTransState
    ''' <summary>
    ''' 指配到达的必要条件需要开始，归位，上车完成，下车完成，故障，趟次结束，丢失，已删除，任务转换
    ''' </summary>
    Public Property tcState As EnumTransState
        Get
            Return tcStateValue
        End Get
        Set(ByVal value As EnumTransState)
            tcStateValue = value
        End Set
    End Property

    Private isAlwaysEnableValue As Boolean
    ''' <summary>
    ''' 是否允许无人值守
    ''' </summary>
    Public Property isAlwaysEnable As Boolean
        Get
            Return isAlwaysEnableValue
        End Get
        Set(ByVal value As Boolean)
            isAlwaysEnableValue = value
        End Set
    End Property
#End Region
#End Region

    Public Overrides Function ToString() As String
        With Me
            ' Converting the enum to Byte throws OverflowException when its value lies outside 0
            ' to 255.
            Dim tcState_byte = CType(Me.tcState, Byte)
            ' The field order after the base string is fixed, so anything splitting this text on
            ' commas depends on it.
            Return MyBase.ToString & "," & .Vehicleno & "," & .TerminalID & "," & .vsn & "," & .tcSN & "," & .tcName & "," & tcState_byte & "," & ConvertBooleanToByte(Me.isAlwaysEnable)
        End With
    End Function

End Class
