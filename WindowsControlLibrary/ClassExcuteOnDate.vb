' Raises TimeArrial once a day at a given hour, minute and second, passing the tag given at
' construction. The first interval runs to that time today, or to the same time tomorrow if it has
' already passed. Each Elapsed then raises the event and resets the interval to 24 hours.
Imports System.Timers

<Serializable()>
Public Class ClassExcuteOnDate
    ''' <summary>
    ''' The timer is left out of serialization, so a serialized copy carries only the tag.
    ''' </summary>
    <NonSerialized()>
    WithEvents checkTimer As Timers.Timer
    Dim tag As Object
    Event TimeArrial(o As Object, tag As Object)
    Sub New(h As Integer, m As Integer, s As Integer, tagObj As Object)
        tag = tagObj
        checkTimer = New Timers.Timer
        Dim baseDate As New DateTime(Now.Year, Now.Month, Now.Day, h, m, s)
        ' For example, created at 14:00:00 for 09:30:00, the target is 09:30:00 tomorrow, 70,200
        ' seconds away.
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
            ' The timer keeps running after Elapsed, so only the interval changes; the event is
            ' raised on a thread-pool thread.
            .Interval = 24 * 60 * 60 * 1000
        End With

    End Sub

End Class
