' Raises commandsTableChanged whenever SQL Server reports a change to dbo.MelmeMexCommands. The
' constructor starts SqlDependency for the connection string and hands the query to a
' ClassSubMonitorTableChange, whose TableChangeEvent is forwarded unchanged. Failures inside the
' constructor's Try are logged and swallowed, so an instance can exist with nothing registered.
' Dispose stops SqlDependency for the same connection string.
Imports System.Data.SqlClient

Namespace MelmeMex
    ''' <summary>
    ''' Watches dbo.MelmeMexCommands through SQL query notifications and passes each change on as
    ''' commandsTableChanged, without reading the rows.
    ''' </summary>
    Public Class ClassMonitorCommandsChange
        Implements IDisposable
        Private disposedValue As Boolean ' To detect redundant calls
        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The flag makes Dispose stop the dependency at most once.
            If Not Me.disposedValue Then
                If disposing Then
                    SqlClient.SqlDependency.Stop(Me.DbStr)
                End If
            End If
            ' Set even when disposing is False, so a later Dispose(True) will no longer stop the
            ' dependency.
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
        Public Property DbStr As String
        Dim WithEvents commandsTableChange As ClassSubMonitorTableChange
        Dim isWriteLog As Boolean
        Public Event commandsTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs)
        Dim commandsDBManager As ClassMelmeMexCommandsDBManager
        Sub New(ByVal sqlConnection As SqlConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
            ' Created before the Try, so a failure here reaches the caller instead of being
            ' logged.
            Me.commandsTableChange = New ClassSubMonitorTableChange("commandsTableChange")
            commandsDBManager = New ClassMelmeMexCommandsDBManager
            Try


                Me.DbStr = dbStr
                Me.isWriteLog = isWriteLog
                SqlClient.SqlDependency.Stop(Me.DbStr)
                SqlClient.SqlDependency.Start(Me.DbStr)
                Dim sql As String = ""
                ' Query notifications require explicit column names and a schema-qualified table,
                ' so SELECT * or an unqualified table name would not be accepted for notification.
                sql = "SELECT sn, cmd, tidList, para, paraBytes, sendTime, result, resultBytes, resultTime, accessUserName, accessIP FROM dbo.MelmeMexCommands"
                Me.commandsTableChange.Register(sql, sqlConnection, dbStr)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMonitorTableChange_New")
            End Try
        End Sub
        ''' <summary>
        ''' The connection argument is not used here; subscribers get only sender and the
        ''' notification arguments and must read the rows themselves.
        ''' </summary>
        Private Sub commandsTableChange_TableChanged(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlConn As System.Data.SqlClient.SqlConnection) Handles commandsTableChange.TableChangeEvent
            Try
                ' Handlers run synchronously, so an exception thrown by a subscriber lands in the
                ' Catch below and is logged.
                RaiseEvent commandsTableChanged(sender, e)

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "commandsTableChange_TableChanged")
            End Try
        End Sub
    End Class
End Namespace
