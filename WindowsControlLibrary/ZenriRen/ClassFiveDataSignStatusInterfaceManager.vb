' Turns the event-based sign-status query into a blocking call. GetFiveDataSignStatus resets the
' shared fields and starts the request. It then waits up to 180000 ms (three minutes) on an
' AutoResetEvent, which the event handler sets after storing the result. The result and flag are
' instance fields, so one instance should serve one call at a time.
Imports System.Threading

Namespace ZenriRen
Public Class ClassFiveDataSignStatusInterfaceManager
    Private WithEvents fdfInterface As New ClassFiveDataSignStatusInterface
    '判断是否有回调
    Private hasRecFiveDataResult As Boolean = False
    Private fdf As New ClassFiveDataSignStatus
    Private sp As New AutoResetEvent(False)

    Public Function GetFiveDataSignStatus(ByVal lineID As String, ByVal headerID As String, ByVal oa As String, ByVal isInterval As Boolean, ByVal isTest As Boolean) As ClassFiveDataSignStatus
        Try
            ' Assigning a WithEvents field moves the Handles wiring to the new instance, so
            ' fdf_recFiveData hears only this request.
            fdfInterface = New ClassFiveDataSignStatusInterface
            fdf = New ClassFiveDataSignStatus
            hasRecFiveDataResult = False
            sp.Reset()
            fdfInterface.GetFiveDataSignStatus(lineID, headerID, oa, isInterval, isTest)
            sp.WaitOne(180000)
            If hasRecFiveDataResult Then
                Return Me.fdf
            Else
                ' On timeout, this marks the empty result made for this request as failed.
                Me.fdf.success = False
                Return Me.fdf
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDataSignStatusInterfaceManager_GetFiveDataSignStatus")
        End Try
        ' Reached only when an exception escapes, in which case the caller gets Nothing instead of
        ' a status.
        Return Nothing
    End Function

    Private Sub fdf_recFiveData(ByVal o As Object, ByVal fdf As ClassFiveDataSignStatus, ByVal recStr As String) Handles fdfInterface.recFiveData
        hasRecFiveDataResult = True
        Me.fdf = fdf
        sp.Set()
    End Sub
End Class
End Namespace
