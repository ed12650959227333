''' <summary>
''' Pairs a previous and a current driver work log and writes them as their two comma lines joined
''' by an asterisk. FromString splits on that asterisk and parses each half with the log's own
''' FromString. It builds a new report rather than filling this instance, and returns Nothing unless
''' both halves parse.
''' </summary>
Public Class ClassDriverWorkReport

    Public Property PreDriverWorkLog As New ClassDriverWorkLog
    Public Property CurDriverWorkLog As New ClassDriverWorkLog

    Public ReadOnly Property WorkTime As Long
        Get
            ' DateDiff counts from its first date to its second, so this is Pre minus Cur in whole
            ' minutes; for example, Cur at 08:00 and Pre at 09:30 gives 90.
            Return DateDiff(DateInterval.Minute, CurDriverWorkLog.createDate, PreDriverWorkLog.createDate)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return PreDriverWorkLog.ToString() + "*" + CurDriverWorkLog.ToString()
    End Function

    Public Function FromString(recstr As String) As ClassDriverWorkReport
        Try
            Dim tempsplit As String() = recstr.Split("*"c)
            If tempsplit.Length < 2 Then Return Nothing
            Dim preDrived As New ClassDriverWorkLog
            Dim rtn As Boolean = preDrived.FromString(tempsplit(0))
            If rtn Then
                Dim curDrived As New ClassDriverWorkLog
                rtn = curDrived.FromString(tempsplit(1))
                If rtn Then
                    Dim drivedrpt As New ClassDriverWorkReport
                    drivedrpt.PreDriverWorkLog = preDrived
                    drivedrpt.CurDriverWorkLog = curDrived
                    Return drivedrpt
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FromString")
        End Try
        Return Nothing
    End Function

End Class
