Imports System.Data.SqlClient

'=============================================
' Class to wrap the SqlDependency object. 
' The class allows many subscribers to be informed when 
' changes occur in the underlying database, by raising its
' own mailSettingsTableChanged event.
' The static Start and Stop methods should be called by 
' the main application.

''' <summary>
''' Turns each change to dbo.MailSetting into a freshly loaded settings list for subscribers.
''' </summary>
Public Class ClassMonitorTableMailChange
    Implements IDisposable

    Private disposedValue As Boolean
    Private dbStrValue As String

    Public Property DbStr As String
        Get
            Return dbStrValue
        End Get
        Set(ByVal value As String)
            dbStrValue = value
        End Set
    End Property

    Private WithEvents mailSettingsTableChange As ClassSubMonitorTableChange
    Public Sub New(ByVal sqlConnection As Sqlconnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)

        mailSettingsTableChange = New ClassSubMonitorTableChange("mailSettingsTableChange")
        mailSettingsManager = New ClassMailSettingManager

        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            ' Stop then Start resets the listener for this connection string. Start must come
            ' before Register executes its command.
            SqlDependency.Stop(Me.DbStr)
            SqlDependency.Start(Me.DbStr)

            Dim sql As String = ""
            ' Query notifications need an explicit column list and a two-part table name. SELECT *
            ' or a bare table name would not subscribe.
            sql = "SELECT sn, sendTimer1, sendTimer2, smtpServer, smtpPort, smtpUsername, smtpUserPass, mailFrom, mailToList, createDate FROM  dbo.MailSetting"
            ' Register logs its own failures and returns False, and the constructor still
            ' completes.
            mailSettingsTableChange.Register(sql, sqlConnection, dbStr)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMonitorTableChange_New")
        End Try
    End Sub
    Private isWriteLog As Boolean

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                SqlDependency.Stop(Me.DbStr)
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。请将清理代码放入上面的 Dispose(ByVal disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private mailSettingsManager As ClassMailSettingManager
    ''' <summary>
    ''' 当要监听的表有改变时，触发此事件
    ''' </summary>
    ''' <remarks></remarks>
    Public Event mailSettingsTableChanged(sender As Object, e As SqlNotificationEventArgs, mailSettingsList As List(Of ClassMailSetting))
    ''' <summary>
    ''' Exceptions from loading or from subscribers are caught here, so they never reach
    ''' dep_OnChange and re-registration still happens.
    ''' </summary>
    Private Sub mailSettingsTableChange_TableChanged(sender As Object, e As SqlNotificationEventArgs, sqlConn As SqlConnection) Handles mailSettingsTableChange.TableChangeEvent
        Try
            ' Settings are reloaded whatever e.Info reports, and they are read on the connection
            ' the dependency uses.
            RaiseEvent mailSettingsTableChanged(sender, e, mailSettingsManager.GetMailSettings(sqlConn))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "mailSettingsTableChange_TableChanged")
        End Try
    End Sub


End Class
