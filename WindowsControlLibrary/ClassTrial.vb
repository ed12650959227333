' Raises Trial_Arrial once a given end date has passed, checking once per minute on a
' System.Timers.Timer.
Imports System.Timers

Public Class ClassTrial
    Private WithEvents myTimer As New Timers.Timer
    Private myEndDate As New DateTime
    Public Event Trial_Arrial(ByVal sender As Object, ByVal endDate As DateTime)
    Public Sub New(ByVal endDate As DateTime)
        Try
            With myTimer
                .Interval = 60000
                .Start()
            End With

            myEndDate = endDate
        Catch ex As Exception

        End Try
    End Sub

    Private Sub myTimer_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles myTimer.Elapsed
        Try
            ' DateDiff counts minute boundaries crossed, so the event fires on every tick after
            ' the first minute boundary past the end date.
            If DateDiff(DateInterval.Minute, myEndDate, Now) > 0 Then
                RaiseEvent Trial_Arrial(sender, myEndDate)
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
