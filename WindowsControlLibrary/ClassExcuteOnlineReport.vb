' Runs two SQL Server stored procedures once a day at a chosen hour, driven by a ClassExcuteOnTime
' timer. Each tick opens a new connection from the stored connection string. It executes
' GetOnlineReport and then GetOfflineReport with no parameters, reads no results, and logs any
' exception.
Imports System.Data.SqlClient
Public Class ClassExcuteOnlineReport
    WithEvents excuteOnTime As ClassExcuteOnTime
    Dim dbaseStr As String
    Sub New(excuteTime As Integer, tag As Object, dbStr As String)
        dbaseStr = dbStr
        excuteOnTime = New ClassExcuteOnTime(excuteTime, tag)

    End Sub

    Private Sub excuteOnTime_TimeArrial(o As Object, tag As Object) Handles excuteOnTime.TimeArrial
        Try
            ' A failure in the first procedure skips the second. The handler runs on the timer's
            ' thread-pool thread, and the tag is not used here.
            Using conn As New SqlConnection(dbaseStr)
                conn.Open()

                Using cmd As New SqlCommand("GetOnlineReport", conn)
                    With cmd
                        .CommandType = CommandType.StoredProcedure
                        .ExecuteNonQuery()
                    End With
                End Using
                Using cmd As New SqlCommand("GetOfflineReport", conn)
                    With cmd
                        .CommandType = CommandType.StoredProcedure
                        .ExecuteNonQuery()
                    End With
                End Using
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ExcuteOnlineReport")
        End Try
    End Sub
End Class
