''' <summary>
''' Splits a time-ordered list of speed samples into segments of stopped, idle (below lsg), normal
''' (lsg to osg inclusive) and overspeed driving, and raises one event per closed segment. Each
''' segment event carries its first and last sample. Run events cover the stretch from leaving a
''' stop until the next stop. BatchExtendInfoForSpeedChange walks the list once, keeping the current
''' state and the first sample of each open segment. The Batch_* helpers wrap each pair in a
''' ClassExtendInfoReport, number it from a per-event counter kept on the instance, and raise it.
''' </summary>
Public Class ClassSpeedReport
    Public Event overSpeed_Event(ByVal sender As Object, ByVal SpeedReport As ClassExtendInfoReport)
    Public Event lowSpeed_Event(ByVal sender As Object, ByVal SpeedReport As ClassExtendInfoReport)
    Public Event Stop_Event(ByVal sender As Object, ByVal speedReport As ClassExtendInfoReport)
    Public Event Run_Event(ByVal sender As Object, ByVal speedReport As ClassExtendInfoReport)
    Public Event NormalRun_Event(ByVal sender As Object, ByVal speedReport As ClassExtendInfoReport)
    ''' <summary>
    ''' These counters are never reset, so Sn keeps counting across repeated batch calls on the same
    ''' instance.
    ''' </summary>
    Dim overSpeedCount As Integer = 0
    Dim lowSpeedCount As Integer = 0
    Dim normalRunCount As Integer = 0
    Dim runCount As Integer = 0
    Dim stopCount As Integer = 0

    ''' <summary>
    ''' Samples must be in time order; osg and lsg are the overspeed and idle thresholds. A segment
    ''' is closed when sample sn falls in a different class from curState: the event gets the stored
    ''' start sample and sample sn-1, and sample sn becomes the start of the new segment.
    ''' </summary>
    Public Sub BatchExtendInfoForSpeedChange(ByVal extendInfoList As List(Of ClassSendMsg), ByVal osg As Integer, ByVal lsg As Integer)
        Try
            Dim sn As Integer = 0
            Dim curState As EnumSpeedChangeType = EnumSpeedChangeType.停止状态
            ' Each of these holds the first sample of a segment that is still open; until a
            ' transition sets it, it is an empty new ClassSendMsg.
            Dim stopExtendInfo As New ClassSendMsg
            Dim lowSpeedExtendInfo As New ClassSendMsg
            Dim overSpeedExtendInfo As New ClassSendMsg
            ' runExtendInfo holds the first zero-speed sample of the current stop, and
            ' stopExtendInfo the first moving sample after a stop.
            Dim runExtendInfo As New ClassSendMsg
            Dim normalRunExtendInfo As New ClassSendMsg
            While sn < extendInfoList.Count
                ' Index 0 is never classified; it is only ever read as the previous sample of
                ' index 1.
                If sn >= 1 Then
                    Dim curSpeed As Single = extendInfoList(sn).MyRecSpeed
                    ' Zero is tested before "< lsg", so a speed of 0 always counts as stopped,
                    ' while a negative speed counts as idle.
                    Select Case curSpeed
                        Case 0
                            '当前速度为0，停止状态
                            If sn = 1 Then curState = EnumSpeedChangeType.停止状态
                            Select Case curState
                                ' Leaving overspeed for a stop closes both the overspeed segment
                                ' and the run that began when the vehicle last left a stop.
                                Case EnumSpeedChangeType.超速状态
                                    Batch_OverSpeed_Event(overSpeedExtendInfo, extendInfoList(sn - 1))
                                    runExtendInfo = extendInfoList(sn)
                                    Batch_Run_Event(stopExtendInfo, extendInfoList(sn - 1))
                                Case EnumSpeedChangeType.怠速状态
                                    Batch_LowSpeed_Event(lowSpeedExtendInfo, extendInfoList(sn - 1))
                                    runExtendInfo = extendInfoList(sn)
                                    Batch_Run_Event(stopExtendInfo, extendInfoList(sn - 1))
                                Case EnumSpeedChangeType.停止状态

                                Case EnumSpeedChangeType.正常状态
                                    runExtendInfo = extendInfoList(sn)
                                    Batch_Run_Event(stopExtendInfo, extendInfoList(sn - 1))
                                    Batch_NormalRun_Event(normalRunExtendInfo, extendInfoList(sn - 1))
                            End Select
                            curState = EnumSpeedChangeType.停止状态
                        ' Example with lsg = 10, osg = 60: a speed of 5 lands here, 10 and 60 both
                        ' go to the normal branch, and 60.5 goes to overspeed.
                        Case Is < lsg
                            '当前速度小于怠速，怠速状态
                            If sn = 1 Then curState = EnumSpeedChangeType.怠速状态
                            Select Case curState
                                Case EnumSpeedChangeType.怠速状态

                                Case EnumSpeedChangeType.超速状态
                                    Batch_OverSpeed_Event(overSpeedExtendInfo, extendInfoList(sn - 1))
                                    lowSpeedExtendInfo = extendInfoList(sn)
                                Case EnumSpeedChangeType.正常状态
                                    lowSpeedExtendInfo = extendInfoList(sn)
                                    Batch_NormalRun_Event(normalRunExtendInfo, extendInfoList(sn - 1))
                                ' Moving off from a stop closes the stop segment and opens both an
                                ' idle segment and a new run.
                                Case EnumSpeedChangeType.停止状态
                                    Batch_Stop_Event(runExtendInfo, extendInfoList(sn - 1))
                                    stopExtendInfo = extendInfoList(sn)
                                    lowSpeedExtendInfo = extendInfoList(sn)
                            End Select
                            curState = EnumSpeedChangeType.怠速状态
                        Case lsg To osg
                            '当前速度在怠速与超速之间，正常状态
                            If sn = 1 Then curState = EnumSpeedChangeType.正常状态
                            Select Case curState
                                ' Example with lsg = 10, osg = 60 and speeds 5, 0, 30, 70, 0:
                                ' index 2 arrives here and raises Stop with the empty placeholder
                                ' and sample 1. Index 3 raises NormalRun(2, 2). Index 4 raises
                                ' OverSpeed(3, 3) and Run(2, 3). The final pass then raises
                                ' Stop(4, 4).
                                Case EnumSpeedChangeType.停止状态
                                    stopExtendInfo = extendInfoList(sn)
                                    normalRunExtendInfo = extendInfoList(sn)
                                    Batch_Stop_Event(runExtendInfo, extendInfoList(sn - 1))
                                Case EnumSpeedChangeType.正常状态

                                Case EnumSpeedChangeType.超速状态
                                    Batch_OverSpeed_Event(overSpeedExtendInfo, extendInfoList(sn - 1))
                                    normalRunExtendInfo = extendInfoList(sn)
                                Case EnumSpeedChangeType.怠速状态
                                    Batch_LowSpeed_Event(lowSpeedExtendInfo, extendInfoList(sn - 1))
                                    normalRunExtendInfo = extendInfoList(sn)
                            End Select
                            curState = EnumSpeedChangeType.正常状态
                        ' Only reached when the speed exceeds osg. When lsg > osg, the "lsg To
                        ' osg" range is empty, so speeds from lsg up to osg fall through every
                        ' case, leave curState unchanged and raise nothing.
                        Case Is > osg
                            '当前速度大于超速，超速状态
                            If sn = 1 Then curState = EnumSpeedChangeType.超速状态
                            Select Case curState
                                Case EnumSpeedChangeType.停止状态
                                    Batch_Stop_Event(runExtendInfo, extendInfoList(sn - 1))
                                    overSpeedExtendInfo = extendInfoList(sn)
                                    stopExtendInfo = extendInfoList(sn)
                                Case EnumSpeedChangeType.怠速状态
                                    Batch_LowSpeed_Event(lowSpeedExtendInfo, extendInfoList(sn - 1))
                                    overSpeedExtendInfo = extendInfoList(sn)
                                Case EnumSpeedChangeType.正常状态
                                    Batch_NormalRun_Event(normalRunExtendInfo, extendInfoList(sn - 1))
                                    overSpeedExtendInfo = extendInfoList(sn)
                                Case EnumSpeedChangeType.超速状态
                            End Select
                            curState = EnumSpeedChangeType.超速状态
                    End Select
                End If
                sn += 1
            End While
            ' This closing pass reports the segment still open at the last sample. No Run event is
            ' raised here, so a run that is still under way when the list ends is not reported.
            sn = extendInfoList.Count
            ' An empty list fails here on index -1. This is caught below, and then no closing
            ' event is raised.
            Dim lastSpeed As Single = extendInfoList(sn - 1).MyRecSpeed
            ' With two or more samples, curState was set from the last sample's class, so each
            ' check below matches. With exactly one sample, curState is still the stopped state,
            ' so only a zero speed raises an event: Stop, with the empty placeholder as its start.
            Select Case lastSpeed
                Case 0
                    '当前速度为0，停止状态
                    If curState = EnumSpeedChangeType.停止状态 Then
                        Batch_Stop_Event(runExtendInfo, extendInfoList(sn - 1))
                    End If
                Case Is > osg
                    '当前速度大于超速，超速状态
                    If curState = EnumSpeedChangeType.超速状态 Then
                        Batch_OverSpeed_Event(overSpeedExtendInfo, extendInfoList(sn - 1))
                    End If
                Case lsg To osg
                    '当前速度在怠速与超速之间，正常状态
                    If curState = EnumSpeedChangeType.正常状态 Then
                        Batch_NormalRun_Event(normalRunExtendInfo, extendInfoList(sn - 1))
                    End If
                Case Is < lsg
                    '当前速度小于怠速，怠速状态
                    If curState = EnumSpeedChangeType.怠速状态 Then
                        Batch_LowSpeed_Event(lowSpeedExtendInfo, extendInfoList(sn - 1))
                    End If
            End Select
        Catch ex As Exception
            ' Any exception ends the batch and is only logged. Events raised before it are not
            ' undone.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetExtendInfo")
        End Try
    End Sub
    ''' <summary>
    ''' Creates the overspeed report from its start and end samples and numbers it with the current
    ''' overSpeedCount.
    ''' </summary>
    Sub Batch_OverSpeed_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
        Try
            Dim newSpeedReport As New ClassExtendInfoReport
            With newSpeedReport
                .PreExtendInfo = preEI
                .CurExtendInfo = curEI
                .Sn = overSpeedCount
                ' The counter is incremented before the event is raised, so a handler that throws
                ' still uses up a number.
                overSpeedCount += 1
            End With
            ' The report is passed as both sender and argument. Handlers run synchronously, and an
            ' exception from one of them is caught and logged below.
            RaiseEvent overSpeed_Event(newSpeedReport, newSpeedReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_OverSpeed_Event")
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as the overspeed helper, numbered by lowSpeedCount.
    ''' </summary>
    Sub Batch_LowSpeed_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
        Try
            Dim newSpeedReport As New ClassExtendInfoReport
            With newSpeedReport
                .PreExtendInfo = preEI
                .CurExtendInfo = curEI
                .Sn = lowSpeedCount
                lowSpeedCount += 1
            End With
            RaiseEvent lowSpeed_Event(newSpeedReport, newSpeedReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_LowSpeed_Event")
        End Try
    End Sub
    ''' <summary>
    ''' Reports a stop segment; preEI is its first zero-speed sample and curEI its last.
    ''' </summary>
    Sub Batch_Stop_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
        Try
            Dim newSpeedReport As New ClassExtendInfoReport
            With newSpeedReport
                .PreExtendInfo = preEI
                .CurExtendInfo = curEI
                .Sn = stopCount
                stopCount += 1
            End With
            RaiseEvent Stop_Event(newSpeedReport, newSpeedReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Stop_Event")
        End Try
    End Sub
    ''' <summary>
    ''' Reports a run segment, from the first moving sample after a stop to the sample just before
    ''' the next stop.
    ''' </summary>
    Sub Batch_Run_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
        Try
            Dim newSpeedReport As New ClassExtendInfoReport
            With newSpeedReport
                .PreExtendInfo = preEI
                .CurExtendInfo = curEI
                .Sn = runCount
                runCount += 1
            End With
            RaiseEvent Run_Event(newSpeedReport, newSpeedReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Run_Event")
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern, numbered by normalRunCount.
    ''' </summary>
    Sub Batch_NormalRun_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
        Try
            Dim newSpeedReport As New ClassExtendInfoReport
            With newSpeedReport
                .PreExtendInfo = preEI
                .CurExtendInfo = curEI
                .Sn = normalRunCount
                normalRunCount += 1
            End With
            RaiseEvent NormalRun_Event(newSpeedReport, newSpeedReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_NormalRun_Event")
        End Try
    End Sub
End Class
