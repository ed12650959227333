''' <summary>
''' 点火点火熄火报警，发送给前端用于中控改变地图显示
''' </summary>
''' <remarks></remarks>
<System.Serializable()> Public Class ClassACCReportManager
    ''' <summary>
    ''' Per terminal ID, the record at which the current ignition state began; Add replaces it only
    ''' when IsPowerOn changes, so it is the anchor for state durations and for the on/off counts.
    ''' </summary>
    Dim lastStateHash As Hashtable
    ''' <summary>
    ''' Per terminal ID, the day-start record as kept by Add (replaced when MyRecDate.Date changes);
    ''' BatchExcuteDailyReportOnDate uses it as the start of each daily report.
    ''' </summary>
    Dim todayFirstSmHash As Hashtable

    ''' <summary>
    ''' Per terminal ID, a ClassExtendInfoReport with the latest record, the record at the last
    ''' run-state change and the derived run state; Add uses it to decide when to raise
    ''' workStateEvent.
    ''' </summary>
    Dim workStateHash As Hashtable

    ''' <summary>
    ''' Drops the terminal from all three tables; the event lists and the batch counters are left as
    ''' they are. Removing a key that is absent does nothing.
    ''' </summary>
    Public Sub Remove(tid As String)
        Try
            lastStateHash.Remove(tid)
            todayFirstSmHash.Remove(tid)
            workStateHash.Remove(tid)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassACCReportManager_Remove")
        End Try
    End Sub

    Public Function SaveMemFileLastState(fn As String) As Boolean
        ' Passes FileMode.Create, so any existing file at fn is replaced rather than appended to.
        Return SaveMemFileFromHashtable(fn, lastStateHash, "SaveMemFileLastState", IO.FileMode.Create)
    End Function

    Public Function SaveWorkStateFile(fn As String) As Boolean
        Return SaveMemFileFromHashtable(fn, workStateHash, "SaveWorkStateFile", IO.FileMode.Create)
    End Function

    Public Function SaveMemFileTodayFirst(fn As String) As Boolean
        Return SaveMemFileFromHashtable(fn, todayFirstSmHash, "SaveMemFileTodayFirst", IO.FileMode.Create)
    End Function

    Public Function ReadMemFileLastState(fn As String) As Boolean
        ' A Nothing result keeps the current table, and True is returned in every case, so the
        ' return value does not show whether anything was loaded.
        Dim ls As Hashtable = ReadMemFile2Hashtable(fn)
        If ls IsNot Nothing Then
            lastStateHash = ls
        End If
        Return True
    End Function

    Public Function ReadMemFileWorkState(fn As String) As Boolean
        Dim ws As Hashtable = ReadMemFile2Hashtable(fn)
        If ws IsNot Nothing Then
            workStateHash = ws
        End If
        Return True
    End Function

    Public Function ReadMemFileTodayFirst(fn As String) As Boolean
        Dim tfs As Hashtable = ReadMemFile2Hashtable(fn)
        If tfs IsNot Nothing Then
            todayFirstSmHash = tfs
        End If
        Return True
    End Function

    Public Function GetMemCount() As String
        ' The first figure is todayFirstSmHash.Count and the second lastStateHash.Count;
        ' workStateHash is not counted.
        Return String.Format("lastDistanceHash.Count:{0}, lastStateHash.Count:{1}", _
                             todayFirstSmHash.Count, lastStateHash.Count)
    End Function

    ''' <summary>
    ''' Raised only by BatchDailyReport, with the day-start record as sender.
    ''' </summary>
    Public Event recDailyReport(ByVal sender As Object, ByVal dailyDistance As Double, ByVal dailyAccCount As Integer, ByVal dailyDataUsage As Double,
                                ByVal preTmpSm As ClassSendMsg, ByVal curTmpSm As ClassSendMsg)

    ''' <summary>
    ''' 根据速度获取当前行驶状态
    ''' </summary>
    ''' <param name="sm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCurrentWorkState(sm As ClassSendMsg) As EnumCarRunState
        ' cur starts as 停车, so any IsPowerOn value not matched below also gives 停车. Only 点火 can
        ' give motion: speed 6 gives 行驶, while speed 5 or less gives 怠速.
        Dim cur = EnumCarRunState.停车
        Select Case sm.IsPowerOn 'STATE为0 正常上报点火状态  STATE为其他 点火状态不详(0是正常，其他异常)
            Case EnumIsPowerOn.熄火
                cur = EnumCarRunState.停车
            Case EnumIsPowerOn.点火
                If sm.MyRecSpeed > 5 Then
                    cur = EnumCarRunState.行驶
                Else
                    cur = EnumCarRunState.怠速
                End If
            Case EnumIsPowerOn.否
                cur = EnumCarRunState.停车
            Case EnumIsPowerOn.未知 '点火状态不详的时候认为是停车运行状态
                cur = EnumCarRunState.停车
        End Select
        Return cur
    End Function

    ''' <summary>
    ''' Raised from Add when a terminal's run state changes; sender and argument are the same stored
    ''' report.
    ''' </summary>
    Public Event workStateEvent(ByVal o As Object, ByVal cur As ClassExtendInfoReport)

    ''' <summary>添加定位)
    ''' </summary>
    ''' <param name="sm">当前定位</param>
    ''' <param name="lastSm">上一个定位（当前没有查询到）</param>
    ''' <param name="i">用于援助信息记录批量添加的时候标识序号（以实现添加到事件的顺序排序的时候就是原来顺序）</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Add(sm As ClassSendMsg, lastSm As ClassSendMsg, Optional i As Integer = 0) As Boolean
        ' Steps run in a fixed order: day-start record, then ignition state and ACC events, then
        ' run state. Faults inside the first two steps are logged and processing goes on. Any
        ' other exception is logged and leaves the result False.
        Try

            Dim smCopy As ClassSendMsg
            ' The tables store smCopy. sm itself only receives the two duration fields set below.
            smCopy = sm.Clone
            Try
                '存储每个车当天最新状态，用于点火时间计算
                If Not todayFirstSmHash.ContainsKey(smCopy.MyTerminalID) Then
                    todayFirstSmHash.Add(smCopy.MyTerminalID, smCopy)
                Else '表示已经存在。则判断是否跨越密度
                    ' Read before the distance correction below, so the date test compares against
                    ' the day start stored before this call.
                    Dim lastFirstSm As ClassSendMsg = todayFirstSmHash.Item(smCopy.MyTerminalID)
                    ' The batch path passes Nothing here, so batch records never get the distance
                    ' correction.
                    If lastSm IsNot Nothing Then
                        ' Only a zero distance where lastSm's is positive is replaced. Example:
                        ' Distance 0 and lastSm.Distance 1200 give smCopy.Distance 1200, and
                        ' smCopy becomes the day start even within the same day.
                        If smCopy.Distance = 0 And (smCopy.Distance < lastSm.Distance) Then
                            smCopy.Distance = lastSm.Distance
                            todayFirstSmHash.Item(smCopy.MyTerminalID) = smCopy
                        End If
                    End If
                    ' The whole date is compared. A new record becomes the day start when its day
                    ' differs from the stored one.
                    If lastFirstSm.MyRecDate.Date <> smCopy.MyRecDate.Date Then
                        '更新定位
                        todayFirstSmHash.Item(smCopy.MyTerminalID) = smCopy
                    End If
                End If

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ACCReport_Add3:" & ex.StackTrace & " sm:" & smCopy.ToString)
            End Try

            ' On a terminal's first record tmpSmState is smCopy itself, so the same-state branch runs
            ' with a duration of 0 seconds.
            If Not lastStateHash.ContainsKey(smCopy.MyTerminalID) Then
                ' The first record seen for a terminal becomes its state anchor.
                lastStateHash.Add(smCopy.MyTerminalID, smCopy)
            End If
            Dim tmpSmState As ClassSendMsg = lastStateHash.Item(smCopy.MyTerminalID)
            Try
                ' Equal states only extend the durations; a differing IsPowerOn closes the old
                ' state and counts a change.
                If tmpSmState.IsPowerOn = smCopy.IsPowerOn Then
                    '熄火状态不变
                    Try
                        ' DateDiff counts second boundaries crossed and is negative when smCopy is
                        ' older than the anchor.
                        Dim sec As Double = DateDiff(DateInterval.Second, tmpSmState.MyRecDate, smCopy.MyRecDate)
                        ' Seconds since the current state began; for example, anchor 10:00:00 and
                        ' record 10:05:30 give 330. The previous state's length is carried forward
                        ' from the anchor.
                        smCopy.CurAccStateTime = sec
                        smCopy.LastAccStateTime = tmpSmState.LastAccStateTime

                        ' The caller's sm gets the same duration values so it reflects them even
                        ' though only smCopy is stored.
                        sm.CurAccStateTime = sec
                        sm.LastAccStateTime = tmpSmState.LastAccStateTime
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "ACCReport_Add21:" & ex.StackTrace & " sm:" & sm.ToString)
                    End Try
                Else
                    '触发报警
                    Try
                        ' Length of the state just ended, for example 08:00:00 to 08:20:00 gives
                        ' 1200. The new state's own duration restarts at 0.
                        smCopy.LastAccStateTime = DateDiff(DateInterval.Second, tmpSmState.MyRecDate, smCopy.MyRecDate)
                        smCopy.CurAccStateTime = 0
                        '解决持续时间上报问题（上一状态停留时间总为0）
                        tmpSmState.LastAccStateTime = smCopy.LastAccStateTime
                        '计算点火熄火统计次数
                        If tmpSmState.IsPowerOn = EnumIsPowerOn.点火 Then
                            ' The event method sets the same counts again on smCopy. Example:
                            ' anchor on 3, off 2 gives on 4, off 2 here.
                            smCopy.AccPowerOnCount = tmpSmState.AccPowerOnCount + 1
                            ACC_PowerOn_Event(tmpSmState, smCopy, i)
                        Else
                            smCopy.AccPowerOffCount = tmpSmState.AccPowerOffCount + 1
                            ACC_PowerOff_Event(tmpSmState, smCopy, i)
                        End If
                        '更新停留时间的最近一个状态
                        lastStateHash.Item(smCopy.MyTerminalID) = smCopy


                        ' Mirrors smCopy so the caller's record shows the change.
                        sm.CurAccStateTime = 0
                        sm.LastAccStateTime = smCopy.LastAccStateTime
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "ACCReport_Add22:" & ex.StackTrace & " sm:" & sm.ToString)
                    End Try

                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ACCReport_Add2:" & ex.StackTrace & " sm:" & sm.ToString)
            End Try


            '状态类型变化(清扫，其他)),有变化才更新
            If Not workStateHash.ContainsKey(sm.MyTerminalID) Then
                '不存在的时候立刻进行添加，为了显示所有信息时能够取得最新的车辆信息
                Dim ef1 = New ClassExtendInfoReport
                ' Cur and Pre start as clones of the same record with equal MyRecDate; this holds
                ' back the first run-state change until a record in the stored state moves
                ' CurExtendInfo on.
                With ef1
                    .CurExtendInfo = sm.Clone
                    .PreExtendInfo = sm.Clone
                    .RunState = GetCurrentWorkState(sm)
                End With
                workStateHash.Add(sm.MyTerminalID, ef1)

            End If
            ' Lookup uses sm.MyTerminalID, which matches smCopy's key as long as Clone copies the
            ' ID.
            Dim ef As ClassExtendInfoReport = workStateHash.Item(sm.MyTerminalID)
            '获取函数计算的行驶状态
            Dim curRunState = GetCurrentWorkState(sm)
            '获取对象里保存的ExtendInfoReport，目的：用对象中的460收到时间和上一次进行比较，如果是同一个时间就仅仅更新ef对象，防止462多次上传同一时间的460产生重复状态变更报警产生
            Dim efRunState = GetCurrentWorkState(ef.CurExtendInfo)

            If curRunState <> efRunState Then '如果函数计算的和保存的ef对象里的不一样：如果：保存的ef对象里进行比较（保存的是上一个460状态，这个时候ef的最后一个tag为2（只比较了ef保存的两个464对象)
                '状态变更，如果ef里的现有的时间和上传时间一样的话就证明这一秒又出现一次460有信息，所以不能当做460状态变更（防止460中还有462，这样一秒内就会出现多次460信息）
                If (ef.CurExtendInfo.MyRecDate <> sm.MyRecDate) And (ef.CurExtendInfo.MyRecDate <> ef.PreExtendInfo.MyRecDate) Then
                    '这里changeExtendInfo作为一个临时的变量不加入到workStateHash用在前端显示时取值，仅仅用于报警事件状态变更
                    Dim changeExtendInfo = ef
                    ' Handlers get ef before it is overwritten, so its CurExtendInfo still holds
                    ' the last record of the state being left.
                    changeExtendInfo.RunState = efRunState
                    RaiseEvent workStateEvent(ef, ef)


                    ' Pre and Cur become the same record, which resets the equal-date condition
                    ' above for the next change.
                    With ef
                        .PreExtendInfo = sm.Clone
                        .CurExtendInfo = sm.Clone
                        .RunState = curRunState
                    End With
                    workStateHash.Item(sm.MyTerminalID) = ef
                Else
                    '这一时间点如果出现第一个状态变更则不再改变状态（因为第一个是正确的，这个时候我们需要的是变化的状态，而不是新的消息的状态）
                End If

            Else
                ' State unchanged: only the latest record moves, and PreExtendInfo keeps the
                ' record where this state began.
                With ef
                    .CurExtendInfo = sm.Clone
                    .RunState = curRunState
                End With
                workStateHash.Item(sm.MyTerminalID) = ef

            End If
            ' Reached only when no exception escaped to the outer handler; otherwise the function
            ' returns False.
            Add = True
        Catch ex As Exception
            Try
                ' sm.ToString can itself throw, for example when sm is Nothing and Clone has
                ' already failed; the inner Try then writes a fixed entry.
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ACCReport_Add:" & ex.StackTrace & " sm:" & sm.ToString)
            Catch ex2 As Exception
                My.Application.Log.WriteEntry("ACCReport_Add ShowStackTrace Error")
            End Try

        End Try
    End Function

    ''' <summary>
    ''' curEI is changed in place: on count becomes preEI's plus 1 and off count is copied. Sn is
    ''' preEI's on count before the increment, for example pre 3 gives Sn 3 and cur 4. Tag carries
    ''' the batch index.
    ''' </summary>
    Public Sub ACC_PowerOn_Event(preEI As ClassSendMsg, curEI As ClassSendMsg, ByVal i As Integer)
        Try
            Dim arg = New ClassExtendInfoReport()
            With arg
                .PreExtendInfo = preEI
                .CurExtendInfo = curEI
                .CurExtendInfo.AccPowerOnCount = preEI.AccPowerOnCount + 1
                .CurExtendInfo.AccPowerOffCount = preEI.AccPowerOffCount
                .Sn = preEI.AccPowerOnCount
                .Tag = i
            End With
            RaiseEvent ACC_PowerOn(Me, arg)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ACC_PowerOn_Event")
        End Try

    End Sub

    ''' <summary>
    ''' 熄火触发事件
    ''' </summary>
    ''' <param name="preEI"></param>
    ''' <param name="curEI"></param>
    ''' <remarks></remarks>
    Public Sub ACC_PowerOff_Event(preEI As ClassSendMsg, curEI As ClassSendMsg, i As Integer)
        ' The off-count counterpart of ACC_PowerOn_Event: preEI's off count plus 1 goes to curEI,
        ' Sn is the count before the increment, and on count is copied.
        Try
            Dim arg = New ClassExtendInfoReport()
            With arg
                .PreExtendInfo = preEI
                .CurExtendInfo = curEI
                .CurExtendInfo.AccPowerOnCount = preEI.AccPowerOnCount
                .CurExtendInfo.AccPowerOffCount = preEI.AccPowerOffCount + 1
                .Sn = preEI.AccPowerOffCount
                .Tag = i
            End With
            RaiseEvent ACC_PowerOff(Me, arg)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ACC_PowerOff_Event")
        End Try
    End Sub

    ''' <summary>
    ''' Both events are also handled inside this class, which appends the reports to the lists while
    ''' IsCollectEventList is True.
    ''' </summary>
    Public Event ACC_PowerOn(ByVal sender As Object, ByVal ACCReport As ClassExtendInfoReport)
    Public Event ACC_PowerOff(ByVal sender As Object, ByVal ACCReport As ClassExtendInfoReport)

    ''' <summary>
    ''' Counters used only by the Batch_ methods and set to 0 in the constructor; Clear does not
    ''' reset them, so Sn keeps rising across batches.
    ''' </summary>
    Dim accPowerOnCount As Integer = 0
    Dim accPowerOnCountDaily As Integer = 0
    Dim accPowerOffCount As Integer = 0

    Public Sub Batch_ACC_PowerOn_Event(preEI As ClassSendMsg, curEI As ClassSendMsg, ByVal i As Integer)
        Try
            ' Unlike ACC_PowerOn_Event, the records' counts are not touched. Sn comes from the
            ' class counter, read before it is incremented, so the first event gets Sn 0.
            Dim arg = New ClassExtendInfoReport()
            With arg
                .PreExtendInfo = preEI
                .CurExtendInfo = curEI
                .Sn = accPowerOnCount
                .Tag = i
                accPowerOnCount += 1
                accPowerOnCountDaily += 1
            End With
            RaiseEvent ACC_PowerOn(Me, arg)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_ACC_PowerOn_Event")
        End Try

    End Sub
    ''' <summary>
    ''' 熄火触发事件（批量）
    ''' </summary>
    ''' <param name="preEI"></param>
    ''' <param name="curEI"></param>
    ''' <remarks></remarks>
    Public Sub Batch_ACC_PowerOff_Event(preEI As ClassSendMsg, curEI As ClassSendMsg, i As Integer)
        Try
            Dim arg = New ClassExtendInfoReport()
            With arg
                .PreExtendInfo = preEI
                .CurExtendInfo = curEI
                .Sn = accPowerOffCount
                .Tag = i
                accPowerOffCount += 1
            End With
            RaiseEvent ACC_PowerOff(Me, arg)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_ACC_PowerOff_Event")
        End Try
    End Sub
    ''' <summary>
    ''' Created in the constructor and filled by the event handlers and the _Add methods; Clear
    ''' empties them.
    ''' </summary>
    Dim ACCPowerOnListValue As List(Of ClassExtendInfoReport)
    Dim ACCPowerOffListValue As List(Of ClassExtendInfoReport)

    Private Sub ClassAccReport_ACC_PowerOff(ByVal sender As Object, ByVal ACCReport As ClassExtendInfoReport) Handles Me.ACC_PowerOff
        ' With collection off, reports are raised but not kept, so BatchExtendInfoForACCChange
        ' then always sees empty lists.
        If IsCollectEventList Then
            ACCPowerOffList.Add(ACCReport)
        End If
    End Sub

    Private Sub ClassAccReport_ACC_PowerOn(ByVal sender As Object, ByVal ACCReport As ClassExtendInfoReport) Handles Me.ACC_PowerOn
        If IsCollectEventList Then
            ACCPowerOnList.Add(ACCReport)
        End If
    End Sub

    ''' <summary>
    ''' Only the two lists are emptied; the per-terminal tables and the counters remain.
    ''' </summary>
    Public Sub Clear()
        ACCPowerOffListValue.Clear()
        ACCPowerOnListValue.Clear()
    End Sub
    Public ReadOnly Property ACCPowerOnList As List(Of ClassExtendInfoReport)
        Get
            Return ACCPowerOnListValue
        End Get
    End Property
    Public ReadOnly Property ACCPowerOffList As List(Of ClassExtendInfoReport)
        Get
            Return ACCPowerOffListValue
        End Get
    End Property

    Dim isCollectEventListValue As Boolean
    Public Property IsCollectEventList As Boolean
        Get
            Return isCollectEventListValue
        End Get
        Set(value As Boolean)
            isCollectEventListValue = value
        End Set
    End Property

    Public Sub New(ByVal isCollect As Boolean)
        ' Hashtable.Synchronized locks each single operation; enumeration, as in
        ' BatchExcuteDailyReportOnDate, is not covered by that lock.
        lastStateHash = Hashtable.Synchronized(New Hashtable)
        todayFirstSmHash = Hashtable.Synchronized(New Hashtable)
        workStateHash = Hashtable.Synchronized(New Hashtable)
        accPowerOnCount = 0
        accPowerOnCountDaily = 0
        accPowerOffCount = 0
        ACCPowerOnListValue = New List(Of ClassExtendInfoReport)
        ACCPowerOffListValue = New List(Of ClassExtendInfoReport)
        IsCollectEventList = isCollect
    End Sub

    ''' <summary>
    ''' 批量提取，专用于报警产生
    ''' </summary>
    ''' <param name="extendInfoList"></param>
    ''' <remarks></remarks>
    Public Sub BatchExtendInfoForACCChange(extendInfoList As List(Of ClassSendMsg))
        ' Records are fed to Add in list order with their index as i, so the events' Tag values
        ' keep that order. The per-terminal tables persist between calls, so a batch's first
        ' record is compared with the state left by earlier calls.
        Try
            Clear()
            If extendInfoList.Count = 0 Then Exit Sub
            Dim i As Integer
            Dim ACCPre As EnumIsPowerOn = EnumIsPowerOn.熄火
            For i = 0 To extendInfoList.Count - 1
                If extendInfoList(i).MyTerminalID Is Nothing Then
                    ' A record without a terminal ID is keyed by its Vno instead.
                    extendInfoList(i).MyTerminalID = extendInfoList(i).Vno
                End If
                Add(extendInfoList(i), Nothing, i)
            Next
            ' With no ACC change collected, one event is built from the first and last records,
            ' chosen by the last record's state. 未知 and 否 produce none. Example: 5 records ending
            ' in 点火 give Batch_ACC_PowerOn_Event(record 0, record 4, 4).
            If ACCPowerOffList.Count = 0 And ACCPowerOnList.Count = 0 Then
                i = extendInfoList.Count - 1
                Select Case extendInfoList(i).IsPowerOn
                    Case EnumIsPowerOn.点火
                        extendInfoList(i).Tag = i
                        Batch_ACC_PowerOn_Event(extendInfoList(0), extendInfoList(i), i)
                    Case EnumIsPowerOn.熄火
                        extendInfoList(i).Tag = i
                        Batch_ACC_PowerOff_Event(extendInfoList(0), extendInfoList(i), i)
                End Select
            End If


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetExtendInfo")
        End Try
    End Sub

    Public Sub ACCPowerOn_Add(extInfo As ClassExtendInfoReport)
        ' Duplicates, as judged by List.Contains and the report's Equals, are not added twice.
        If Not ACCPowerOnList.Contains(extInfo) Then
            ACCPowerOnList.Add(extInfo)
        End If
    End Sub
    Public Sub ACCPowerOff_Add(extInfo As ClassExtendInfoReport)
        If Not ACCPowerOffList.Contains(extInfo) Then
            ACCPowerOffList.Add(extInfo)
        End If
    End Sub

    Public Sub BatchExcuteDailyReportOnDate(lastHash As Hashtable)
        Try
            ' Each terminal with a day-start record gets one daily report; terminals present only
            ' in lastHash are skipped.
            For Each en As Object In todayFirstSmHash
                Try
                    If en IsNot Nothing Then

                        Dim tmpPreSm As ClassSendMsg
                        Dim tmpCurSm As ClassSendMsg
                        Dim tmp As DictionaryEntry = en
                        tmpCurSm = CType(tmp.Value, ClassSendMsg)

                        Dim termID = CType(tmp.Key, String)
                        tmpPreSm = lastHash.Item(termID)
                        Dim lastStateSm As ClassSendMsg = lastStateHash.Item(termID)
                        ' Counts from the state anchor are copied to both records only when both
                        ' exist, so the reported on count is the latest one.
                        If (lastStateSm IsNot Nothing) And (tmpPreSm IsNot Nothing) Then
                            tmpCurSm.AccPowerOffCount = lastStateSm.AccPowerOffCount
                            tmpPreSm.AccPowerOffCount = lastStateSm.AccPowerOffCount
                            tmpCurSm.AccPowerOnCount = lastStateSm.AccPowerOnCount
                            tmpPreSm.AccPowerOnCount = lastStateSm.AccPowerOnCount
                        End If
                        ' When lastHash holds no record for today, both records become copies of
                        ' the day start timed Now. Distance and data usage then both come out as
                        ' 0.
                        If tmpPreSm IsNot Nothing Then
                            '昨天有定位，当天有第一个定位
                            If tmpPreSm.MyRecDate.Date = Now.Date Then
                                '应对全部更新情况使得定位刷新,这个是防止跨越密度刷新
                                BatchDailyReport(tmpCurSm, tmpPreSm)
                            Else
                                ' The clone is taken before the time stamps are set, so both
                                ' records end with the same content and the time Now.
                                tmpPreSm = tmpCurSm.Clone
                                tmpPreSm.MyRecDate = Now
                                tmpCurSm.MyRecDate = Now
                                BatchDailyReport(tmpCurSm, tmpPreSm)
                            End If

                        Else
                            '昨天不存在定位
                            tmpPreSm = tmpCurSm.Clone
                            tmpPreSm.MyRecDate = Now
                            tmpCurSm.MyRecDate = Now
                            '日报表查询上传   
                            BatchDailyReport(tmpCurSm, tmpPreSm)
                        End If
                    End If

                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "ACCReport_Add4111:" & ex.StackTrace & " sm:")
                End Try
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ACCReport_Add4:" & ex.StackTrace & " sm:")
        End Try
    End Sub
    Public Sub BatchDailyReport(preTmp As ClassSendMsg, curTmpSm As ClassSendMsg)
        Try
            ' Clamped at 0 so a counter reset never gives a negative distance: start 1000 and end
            ' 1350 give 350, while start 1350 and end 1000 give 0. The data-usage difference is
            ' not clamped.
            Dim dailyDistance = (curTmpSm.Distance - preTmp.Distance)
            If dailyDistance < 0 Then dailyDistance = 0

            ' The ACC count reported is the first record's AccPowerOnCount, which
            ' BatchExcuteDailyReportOnDate has copied from the state anchor.
            RaiseEvent recDailyReport(preTmp, dailyDistance, preTmp.AccPowerOnCount, curTmpSm.DataUsage - preTmp.DataUsage, preTmp, curTmpSm)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchDailyReport")
        End Try
    End Sub
End Class
