' Raises TimeArrial once a day at a whole hour, with the tag given at construction. The first
' interval runs to that hour today, or tomorrow if it has passed, and each Elapsed resets it to 24
' hours.
Imports System.Timers

Public Class ClassExcuteOnTime
    WithEvents checkTimer As Timers.Timer
    Dim tag As Object
    Event TimeArrial(o As Object, tag As Object)
    Sub New(sendBaseTime As Integer, tagObj As Object)
        tag = tagObj
        checkTimer = New Timers.Timer
        ' sendBaseTime must be 0 to 23 for this constructor; for example, 2 at 23:00:00 targets
        ' 02:00:00 the next day, 10,800 seconds away.
        Dim baseDate As New DateTime(Now.Year, Now.Month, Now.Day, sendBaseTime, 0, 0)
        If Now > baseDate Then
            Dim nextSend As Date
            nextSend = baseDate.AddDays(1)
            With checkTimer
                .Interval = Math.Abs(DateDiff(DateInterval.Second, nextSend, Now)) * 1000
                .Start()
            End With
        Else
            With checkTimer
                .Interval = Math.Abs(DateDiff(DateInterval.Second, baseDate, Now)) * 1000
                .Start()
            End With
        End If
    End Sub

    Private Sub checkTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles checkTimer.Elapsed
        RaiseEvent TimeArrial(sender, tag)
        With checkTimer
            .Interval = 24 * 60 * 60 * 1000
        End With

    End Sub

End Class
