''' <summary>
''' Sorts speed reports into five lists: over speed, low speed, normal run, run and stop. Each list
''' is filled when the wrapped ClassSpeedReport raises the matching event.
''' BatchExtendInfoForSpeedChange empties every list and then passes the message list and the two
''' thresholds to ClassSpeedReport, whose events then fill the lists. Every add method ignores
''' Nothing and reports already in its list, and logs errors instead of throwing. The read-only
''' properties return the list objects themselves, so callers see later additions and clears.
''' </summary>
Public Class ClassSpeedReportManager
    ''' <summary>
    ''' Declared WithEvents and created here, so the Handles clauses below receive this instance's
    ''' events for the whole life of the manager.
    ''' </summary>
    Private WithEvents cSpeedReport As New ClassSpeedReport()

    ''' <summary>
    ''' Each list field is created once and never reassigned, so its property always returns the
    ''' same object.
    ''' </summary>
    Private overSpeedListValue As New List(Of ClassExtendInfoReport)

    Public ReadOnly Property overSpeedList() As List(Of ClassExtendInfoReport)
        Get
            Return overSpeedListValue
        End Get
    End Property

    Private lowSpeedListValue As New List(Of ClassExtendInfoReport)

    Public ReadOnly Property lowSpeedList() As List(Of ClassExtendInfoReport)
        Get
            Return lowSpeedListValue
        End Get
    End Property

    Private normalRunListValue As New List(Of ClassExtendInfoReport)

    Public ReadOnly Property normalRunList() As List(Of ClassExtendInfoReport)
        Get
            Return normalRunListValue
        End Get
    End Property

    Private RunListValue As New List(Of ClassExtendInfoReport)


    Public ReadOnly Property RunList() As List(Of ClassExtendInfoReport)
        Get
            Return RunListValue
        End Get
    End Property

    Private stopListValue As New List(Of ClassExtendInfoReport)


    Public ReadOnly Property stopList() As List(Of ClassExtendInfoReport)
        Get
            Return stopListValue
        End Get
    End Property


    ''' <summary>
    ''' Empties the lists in place, so a list a caller got earlier from a property becomes empty too
    ''' and does not keep old entries.
    ''' </summary>
    Public Sub Clear()
        normalRunListValue.Clear()
        overSpeedListValue.Clear()
        lowSpeedListValue.Clear()
        RunListValue.Clear()
        stopListValue.Clear()
    End Sub

    ''' <summary>
    ''' Each handler only forwards to the matching public add method, so reports added by an event
    ''' and by a direct call follow the same null and duplicate rules.
    ''' </summary>
    Private Sub cSpeedReport_lowSpeed_Event(ByVal sender As Object, ByVal SpeedReport As ClassExtendInfoReport) Handles cSpeedReport.lowSpeed_Event
        Try
            lowSpeedListAdd(SpeedReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "cSpeedReport_lowSpeed_Event")
        End Try
    End Sub

    ''' <summary>
    ''' Contains scans the whole list using the type's Equals, so adding n reports one by one costs
    ''' on the order of n² comparisons.
    ''' </summary>
    Public Sub lowSpeedListAdd(ByVal speedReport As ClassExtendInfoReport)
        Try
            If Not speedReport Is Nothing Then
                If lowSpeedListValue.Contains(speedReport) = False Then
                    lowSpeedListValue.Add(speedReport)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "lowSpeedListAdd")
        End Try

    End Sub

    Private Sub cSpeedReport_NormalRun_Event(ByVal sender As Object, ByVal speedReport As ClassExtendInfoReport) Handles cSpeedReport.NormalRun_Event
        Try
            NormalRunListAdd(speedReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "cSpeedReport_NormalRun_Event")
        End Try
    End Sub

    ''' <summary>
    ''' Same rules as lowSpeedListAdd, applied to the normal-run list.
    ''' </summary>
    Public Sub NormalRunListAdd(ByVal speedReport As ClassExtendInfoReport)
        Try
            If speedReport IsNot Nothing Then
                If normalRunListValue.Contains(speedReport) = False Then
                    normalRunListValue.Add(speedReport)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "NormalRunListAdd")
        End Try

    End Sub

    Private Sub cSpeedReport_overSpeed_Event(ByVal sender As Object, ByVal SpeedReport As ClassExtendInfoReport) Handles cSpeedReport.overSpeed_Event
        Try
            overSpeedListAdd(SpeedReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "cSpeedReport_overSpeed_Event")
        End Try
    End Sub

    Public Sub overSpeedListAdd(ByVal speedReport As ClassExtendInfoReport)
        Try
            If speedReport IsNot Nothing Then
                If overSpeedListValue.Contains(speedReport) = False Then
                    overSpeedListValue.Add(speedReport)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "overSpeedListAdd")
        End Try
    End Sub

    ''' <summary>
    ''' RunList and normalRunList are filled from different events and each checks duplicates only
    ''' against itself, so a report raised by both events appears in both lists.
    ''' </summary>
    Private Sub cSpeedReport_Run_Event(ByVal sender As Object, ByVal speedReport As ClassExtendInfoReport) Handles cSpeedReport.Run_Event
        Try
            RunListAdd(speedReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "cSpeedReport_Run_Event")
        End Try
    End Sub

    Public Sub RunListAdd(ByVal speedReport As ClassExtendInfoReport)
        Try
            If speedReport IsNot Nothing Then
                If RunListValue.Contains(speedReport) = False Then
                    RunListValue.Add(speedReport)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RunListAdd")
        End Try

    End Sub

    Private Sub cSpeedReport_Stop_Event(ByVal sender As Object, ByVal speedReport As ClassExtendInfoReport) Handles cSpeedReport.Stop_Event
        Try
            StopListAdd(speedReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "cSpeedReport_Stop_Event")
        End Try
    End Sub

    Public Sub StopListAdd(ByVal speedReport As ClassExtendInfoReport)
        Try
            If speedReport IsNot Nothing Then
                If stopListValue.Contains(speedReport) = False Then
                    stopListValue.Add(speedReport)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "StopListAdd")
        End Try

    End Sub


    ''' <summary>
    ''' Clear runs first so results never mix with the previous batch. extendInfoList, osg and lsg
    ''' are passed on unchanged, and the lists fill only as ClassSpeedReport raises its events.
    ''' </summary>
    Public Sub BatchExtendInfoForSpeedChange(ByVal extendInfoList As List(Of ClassSendMsg), ByVal osg As Integer, ByVal lsg As Integer)
        Clear()
        cSpeedReport.BatchExtendInfoForSpeedChange(extendInfoList, osg, lsg)

    End Sub
End Class
