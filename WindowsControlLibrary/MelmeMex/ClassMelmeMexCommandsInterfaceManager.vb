' Lets a caller block until dbo.MelmeMexCommands shows a finished result for one sn. GetResult
' stores the sn in _monitorLine, clears the wait handle and waits up to 20 seconds. The change
' handler runs on the notification's thread, loads the last row for that sn into _cmds and signals
' only once resultTime is later than sendTime. _monitorLine and _cmds are single shared fields, so
' a second concurrent GetResult overwrites the sn the first one is waiting for.
Imports System.Threading
Imports System.Data.SqlClient
Namespace MelmeMex
    Public Class ClassMelmeMexCommandsInterfaceManager
        ''' <summary>
        ''' Starts unsignaled; Set releases one waiter and then resets itself.
        ''' </summary>
        Private sp As New Threading.AutoResetEvent(False)
        WithEvents melmeMexTableMonitor As ClassMonitorCommandsChange
        Private _monitorLine As Integer
        Private cmdsDBManager As New ClassMelmeMexCommandsDBManager
        Private _dbStr As String
        Private _cmds As New ClassMelmeMexCommands

        Sub New(ByVal sqlConn As SqlConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
            Me.melmeMexTableMonitor = New ClassMonitorCommandsChange(sqlConn, dbStr, isWriteLog)
            Me._dbStr = dbStr
        End Sub
        Public Function GetResult(monitorLine As Integer) As ClassMelmeMexCommands
            Try
                _monitorLine = monitorLine
                ' Drops any signal left over from an earlier change, so the wait can only end on a
                ' change handled after this call.
                sp.Reset()
                ' On timeout a new, unsuccessful ClassMelmeMexCommands is returned.
                If Not sp.WaitOne(20000) Then
                    Return New ClassMelmeMexCommands
                End If
                Return _cmds

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassSignedFailedFiveDataInterfaceManager_GetSignedFailedFiveData")
            End Try
            ' Reached only when an exception was caught above.
            Return Nothing
        End Function
        Private Sub melmeMexTableMonitor_commandsTableChanged(sender As Object, e As SqlNotificationEventArgs) Handles melmeMexTableMonitor.commandsTableChanged
            Try
                Dim cmdInDb As ClassMelmeMexCommands = cmdsDBManager.GetLastClassBySn(Me._dbStr, _monitorLine)
                If Not cmdInDb Is Nothing Then
                    ' _cmds is replaced even when the result has not arrived yet; only the success
                    ' flag and the signal depend on the time check.
                    _cmds = cmdInDb
                    Dim time_1 = ModulePacket.ConvertDateToUtcMs(cmdInDb.sendTime)
                    Dim time_2 = ModulePacket.ConvertDateToUtcMs(cmdInDb.resultTime)

                    ' Both times are converted the same way, so the difference is positive only
                    ' when resultTime is later than sendTime; if the two converted values are
                    ' equal, the waiter is not released.
                    If time_2 - time_1 > 0 Then
                        _cmds.success = True
                        sp.Set()
                    End If
                Else
                    ' With no row for the sn yet the waiter keeps waiting.
                End If

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "melmeMexTableMonitor_commandsTableChanged")
            End Try
        End Sub
    End Class
End Namespace
