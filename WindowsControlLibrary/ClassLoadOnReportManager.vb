' Tracks the load-on state (IsLoadOn) of each terminal's reports and measures how long each state
' lasts. Add keeps a clone of the report that began the current state, and later same-state
' reports get their elapsed seconds. A report with a different state closes the old span, raises
' loadOnStateChange and becomes the new start. When IsCollectEvent is set, the class handles its
' own event by storing each before/after pair in LoadOnList. BatchLoadOn replays a list of reports
' through Add.
Imports System.Threading.Thread
Imports System.IO
<Serializable> _
Public Class ClassLoadOnReportManager

    ''' <summary>
    ''' Keyed by terminal ID. Holds the clone of the message that started each terminal's current
    ''' load state.
    ''' </summary>
    Private lastStateHash As Hashtable '保存上一个状态

    Public Sub Remove(ByVal tid As String)
        lastStateHash.Remove(tid)
    End Sub
    Public Function GetMemCount() As Integer
        Return lastStateHash.Count
    End Function
    ''' <summary>
    ''' Replaces the stored states only when the file yields a table. Otherwise the current states
    ''' are kept and False is returned.
    ''' </summary>
    Public Function ReadMemFile(ByVal fn As String) As Boolean
        Dim hash As Hashtable = ReadMemFile2Hashtable(fn)
        If hash IsNot Nothing Then
            lastStateHash = hash
        End If
        Return hash IsNot Nothing
    End Function
    Public Function SaveMemFile(ByVal fn As String) As Boolean
        Return SaveMemFileFromHashtable(fn, lastStateHash, "ClassLoadOnReportManager" & fn, FileMode.Create)
    End Function
    ''' <summary>
    ''' Reports must arrive in time order per terminal, and one older than the stored start returns
    ''' False. Durations are written both to the stored clone and to the caller's sm. An exception
    ''' inside either branch is logged there, and the function still returns True.
    ''' </summary>
    Public Function Add(ByVal sm As ClassSendMsg) As Boolean
        Try
            Dim tmpSm As ClassSendMsg = sm.Clone

            If Not lastStateHash.ContainsKey(tmpSm.MyTerminalID) Then
                lastStateHash.Add(tmpSm.MyTerminalID, tmpSm)
            Else
                Dim preTmpSm As ClassSendMsg = lastStateHash(tmpSm.MyTerminalID)

                If preTmpSm.MyRecDate > tmpSm.MyRecDate Then Return False

                If preTmpSm.IsLoadOn = tmpSm.IsLoadOn Then

                    Try
                        ' The stored entry stays the report that started the state, so this is
                        ' seconds since the state began: 10:00:00, 10:00:30, then 10:01:00 gives 60.
                        Dim curLoadOnTime As UInt64 = DateAndTime.DateDiff(DateInterval.Second, preTmpSm.MyRecDate, tmpSm.MyRecDate)
                        tmpSm.CurLoadOnTime = curLoadOnTime
                        tmpSm.LastLoadOnTime = preTmpSm.LastLoadOnTime

                        sm.CurLoadOnTime = curLoadOnTime
                        sm.LastLoadOnTime = preTmpSm.LastLoadOnTime
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "LoadonReport_Add2 pretmp:" & preTmpSm.MyRecDate & " curTmpSm:" & tmpSm.MyRecDate)
                    End Try

                Else

                    Try
                        'preTmpsm是curloadon，tmpsm是curloadoff
                        tmpSm.LastLoadOnTime = DateAndTime.DateDiff(DateInterval.Second, preTmpSm.MyRecDate, tmpSm.MyRecDate)
                        tmpSm.CurLoadOnTime = 0
                        preTmpSm.LastLoadOnTime = tmpSm.LastLoadOnTime

                        ' Raised before the entry is replaced, so handlers see the old start with
                        ' its LastLoadOnTime already set.
                        RaiseEvent loadOnStateChange(sm, preTmpSm, tmpSm)
                        lastStateHash(tmpSm.MyTerminalID) = tmpSm


                        sm.CurLoadOnTime = 0
                        sm.LastLoadOnTime = tmpSm.LastLoadOnTime
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "LoadonReport_Add1 pretmp:" & preTmpSm.MyRecDate & " curTmpSm:" & tmpSm.MyRecDate)
                    End Try

                End If


            End If
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "LoadonReport_Add")
        End Try
        Return False
    End Function

    Public Event loadOnStateChange(ByVal sender As Object, ByVal preSm As ClassSendMsg, ByVal curSm As ClassSendMsg)

    Private Sub ClassLoadOnReport_loadOnStateChange(ByVal sender As Object, ByVal preSm As ClassSendMsg, ByVal curSm As ClassSendMsg) Handles Me.loadOnStateChange
        If IsCollectEvent Then
            Dim info As New ClassExtendInfoReport
            info.PreExtendInfo = preSm
            info.CurExtendInfo = curSm

            LoadOnList.Add(info)
        End If
    End Sub
    Public Property IsCollectEvent As Boolean
    Public Sub New(ByVal isCollect As Boolean)
        lastStateHash = Hashtable.Synchronized(New Hashtable)
        IsCollectEvent = isCollect
    End Sub


    ''' <summary>
    ''' 删除所有统计数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' Only the collected pairs are cleared; the per-terminal states remain.
        LoadOnList.Clear()
        LoadOnOrphantList.Clear()
    End Sub

    Private LoadOnListValue As New Generic.List(Of ClassExtendInfoReport)
    ReadOnly Property LoadOnList() As Generic.List(Of ClassExtendInfoReport)
        Get
            Return LoadOnListValue
        End Get
    End Property

    Private LoadOnOrphantListValue As New Generic.List(Of ClassExtendInfoReport)
    ReadOnly Property LoadOnOrphantList() As Generic.List(Of ClassExtendInfoReport)
        Get
            Return LoadOnOrphantListValue
        End Get
    End Property

    ''' <summary>
    ''' Clears the collected lists but not the per-terminal states, so a state left from an earlier
    ''' call still affects this batch. The list should be in time order. A missing terminal ID is
    ''' filled from Vno on the caller's item.
    ''' </summary>
    Public Sub BatchLoadOn(ByVal lljList As Generic.List(Of ClassSendMsg))
        Try
            LoadOnList.Clear()
            LoadOnOrphantList.Clear()

            If lljList Is Nothing Then Return

            For m = 0 To lljList.Count - 1
                If lljList(m).MyTerminalID Is Nothing Then
                    lljList(m).MyTerminalID = lljList(m).Vno
                End If
                Me.Add(lljList(m))
            Next

            ' When no state change was collected, one pair spanning the first and last report is
            ' added. This always happens when IsCollectEvent is off.
            If LoadOnList.Count = 0 AndAlso lljList.Count > 0 Then
                Dim info As New ClassExtendInfoReport
                info.PreExtendInfo = lljList(0)
                info.CurExtendInfo = lljList(lljList.Count - 1)

                LoadOnList.Add(info)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchLoadOn")
        End Try
    End Sub


    Public Sub LoadOnList_Add(ByVal ACCReport As ClassExtendInfoReport)
        Try
            If ACCReport Is Nothing Then Exit Sub
            ' Membership is judged by List.Contains.
            If LoadOnList.Contains(ACCReport) Then Exit Sub '不可重复添加
            LoadOnList.Add(ACCReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "LoadOnList_Add")
        End Try
    End Sub

    Public Sub LoadOnOrphantList_Add(ByVal ACCReport As ClassExtendInfoReport)
        Try
            If ACCReport Is Nothing Then Exit Sub
            If LoadOnOrphantList.Contains(ACCReport) Then Exit Sub '不可重复添加
            LoadOnOrphantList.Add(ACCReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "LoadOnOrphantList_Add")
        End Try
    End Sub

End Class
