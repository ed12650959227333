''' <summary>
''' Raises TimeArrial near the start of each hour whose hour number is in the given list, passing
''' the timer as sender and the stored tag. The constructor arms the timer for one second past the
''' next hour boundary, and every Elapsed then sets the interval to one hour, so ticks keep
''' recurring hourly near that offset.
''' </summary>
Public Class ClassExcuteOnHours
    Private WithEvents checkTimer As New Timers.Timer
    Private tag As Object
    Private _sendBaseTimeList As New List(Of Integer)
    Public Event TimeArrial(ByVal o As Object, ByVal tag As Object)
    Public Sub New(ByVal sendBaseTimeList As List(Of Integer), ByVal tagObj As Object)
        Try
            tag = tagObj
            _sendBaseTimeList = sendBaseTimeList
            ' With an empty list the timer is never started, so TimeArrial is never raised.
            If _sendBaseTimeList.Count > 0 Then
                Dim startDt As Date = New Date(Now.Year, Now.Month, Now.Day, Now.Hour, 0, 0)
                If Now > startDt Then
                    Dim nextDt As Date = startDt.AddHours(1)
                    With checkTimer
                        ' At 10:59:30, nextDt is 11:00:00, the gap is 30 s, and adding 1 gives an
                        ' interval of 31000 ms.
                        .Interval = (Math.Abs(DateDiff(DateInterval.Second, nextDt, Now)) + 1) * 1000
                        .Start()
                    End With
                Else
                    With checkTimer
                        .Interval = (Math.Abs(DateDiff(DateInterval.Second, startDt, Now)) + 1) * 1000
                        .Start()
                    End With
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassExcuteOnHours_new" + ex.StackTrace)
        End Try
    End Sub
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Dim nowHour As Integer = Now.Hour
        With checkTimer
            .Interval = 60 * 60 * 1000
        End With
        ' Now.Hour is read after the tick, so the 11:00:01 tick checks hour 11 against the list.
        If _sendBaseTimeList.IndexOf(nowHour) >= 0 Then


            RaiseEvent TimeArrial(sender, tag)
        End If
    End Sub
End Class
