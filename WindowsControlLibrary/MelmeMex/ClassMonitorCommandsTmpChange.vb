' Treats dbo.MelmeMexCommandsTmp as a queue and relays changes to dbo.ZipTerminalServer. Each
' table has its own ClassSubMonitorTableChange, and both are registered only if the given
' connection is open during construction. When the commands table changes, the handler reads its
' rows, raises commandsTableChanged with them, and then deletes exactly the rows it read. When the
' server table changes, the handler reloads the whole list and raises ztsTableChanged without
' deleting anything. Both handlers do nothing unless the connection passed with the event is open,
' and they log and swallow errors.
Imports System.Data.SqlClient

Namespace MelmeMex
    ''' <summary>
    ''' Watches dbo.MelmeMexCommandsTmp and dbo.ZipTerminalServer, reloads the rows on each change
    ''' and passes them along with the event.
    ''' </summary>
    Public Class ClassMonitorCommandsTmpChange
        Implements IDisposable
        Private disposedValue As Boolean ' To detect redundant calls
        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Stops SqlDependency for DbStr; disposedValue keeps this to a single call.
                    SqlClient.SqlDependency.Stop(Me.DbStr)
                End If
            End If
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
        WithEvents commandsTableChange As ClassSubMonitorTableChange
        WithEvents ZipTerminalServerTableChange As ClassSubMonitorTableChange
        Dim isWriteLog As Boolean
        Public Event commandsTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal commandsList As List(Of ClassMelmeMexCommands))
        Dim commandsDBManager As ClassMelmeMexCommandsDBManager
        Dim ztsManager As ClassZipTerminalServerManager
        Public Event ztsTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal ztsList As List(Of ClassZipTerminalServer))
        Sub New(ByVal sqlConnection As SqlConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
            Me.commandsTableChange = New ClassSubMonitorTableChange("commandsTableChange")
            Me.ZipTerminalServerTableChange = New ClassSubMonitorTableChange("ZipTerminalServerTableChange")

            commandsDBManager = New ClassMelmeMexCommandsDBManager
            ztsManager = New ClassZipTerminalServerManager
            Try


                Me.DbStr = dbStr
                Me.isWriteLog = isWriteLog
                SqlClient.SqlDependency.Stop(Me.DbStr)
                SqlClient.SqlDependency.Start(Me.DbStr)

                ' With a closed connection nothing is registered, no exception is raised, and
                ' neither event will ever fire for this instance.
                If sqlConnection.State = ConnectionState.Open Then
                    Dim sql As String = ""
                    ' oprState is included because the delete below matches on it as well as on
                    ' sn.
                    sql = "SELECT sn, cmd, tidList, para, paraBytes, sendTime, result, resultBytes, resultTime, accessUserName, accessIP, oprState FROM dbo.MelmeMexCommandsTmp"
                    Me.commandsTableChange.Register(sql, sqlConnection, dbStr)
                    ' Explicit column names and the dbo prefix are what query notifications
                    ' require.
                    sql = "SELECT     Zip, Ip, Port, createDate FROM dbo.ZipTerminalServer"
                    Me.ZipTerminalServerTableChange.Register(sql, sqlConnection, dbStr)
                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMonitorCommandsTmpChange_New")
            End Try
        End Sub
        Private Sub commandsTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles commandsTableChange.TableChangeEvent
            Try
                If sqlConn.State = ConnectionState.Open Then
                    ' Rows are read through DbStr; the event's connection is used only for the
                    ' state check and the delete.
                    Dim commandsList = commandsDBManager.GetCmdsListFromTmp(Me.DbStr)
                    ' Subscribers run before the delete and still see the rows in the table; if
                    ' one of them throws, execution jumps to the Catch and the delete is skipped,
                    ' so the rows remain until the next notification.
                    RaiseEvent commandsTableChanged(sender, e, commandsList)

                    '-----首先查找，然后删除------------------------------
                    Dim n = 0
                    ' An empty read skips the delete, so a notification with no rows changes
                    ' nothing. Only the rows read are deleted; rows written meanwhile stay for the
                    ' next notification.
                    If commandsList.Count > 0 Then
                        ' Each pair binds sn to @p0 and oprState to @p1; a row read with sn 7 and
                        ' oprState 1 that was updated to oprState 2 before this point is not
                        ' matched and stays in the table.
                        n = DeleteReadRows(sqlConn, "delete from dbo.MelmeMexCommandsTmp where sn=@p0 and oprState=@p1", commandsList.Select(Function(item) New Object() {item.sn, CInt(item.OprState)}))
                    End If
                    ' n stays 0 when nothing was read; each row's text is followed by five spaces
                    ' in the log line.
                    If Me.isWriteLog Then
                        Dim str = ""
                        For Each item In commandsList
                            str += item.ToString & Space(5)
                        Next
                        My.Application.Log.WriteEntry(String.Format("DeleteAllTmp:{0},commandsList.Count:{1},cmdStr:{2}", n, commandsList.Count, str))
                    End If

                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMonitorCommandsTmpChange_TableChanged")
            End Try
        End Sub


        Private Sub ZipTerminalServerTableChange_TableChangeEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlConn As System.Data.SqlClient.SqlConnection) Handles ZipTerminalServerTableChange.TableChangeEvent
            Try
                If sqlConn.State = ConnectionState.Open Then
                    ' The full table is reloaded on every change, not only the changed rows.
                    Dim list = ztsManager.GetList(Me.DbStr)
                    RaiseEvent ztsTableChanged(sender, e, list)
                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZipTerminalServerTableChange_TableChangeEvent")
            End Try
        End Sub
    End Class
End Namespace
