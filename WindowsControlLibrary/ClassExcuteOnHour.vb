' Raises TimeArrial at the top of every hour with the tag given at construction. The first
' interval runs to the next full hour, and each Elapsed resets it to one hour.
Imports System.Timers

Public Class ClassExcuteOnHour
    WithEvents checkTimer As Timers.Timer
    Dim tag As Object
    Event TimeArrial(o As Object, tag As Object)
    Sub New(sendBaseTime As Integer, tagObj As Object)
        tag = tagObj
        checkTimer = New Timers.Timer
        ' For example, at 10:25:30 the base is 10:00:00, which has already passed, so the first
        ' tick is at 11:00:00, 2,070 seconds away.
        Dim baseDate As New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, 0, 0)
        If Now > baseDate Then
            Dim nextSend As Date
            nextSend = baseDate.AddHours(1)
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
            .Interval = 60 * 60 * 1000
        End With

    End Sub

End Class
