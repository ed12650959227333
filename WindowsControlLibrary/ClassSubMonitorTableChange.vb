Imports System.Data.SqlClient
Imports System.Security.Permissions

'=============================================
' Class to wrap the SqlDependency object. 
' The class allows many subscribers to be informed when 
' changes occur in the underlying database, by raising its
' own TableChangeEvent event.
' The static Start and Stop methods should be called by 
' the main application.
'
''' <summary>
''' Wraps a one-shot SqlDependency and keeps it armed by subscribing again after every notification,
''' so any number of handlers of TableChangeEvent hear each change.
''' </summary>
Public Class ClassSubMonitorTableChange
    Implements IDisposable

    Private _dbStrValue As String

    Private _tableName As String
    Public Property _DbStr As String
        Get
            Return _dbStrValue
        End Get
        Set(ByVal value As String)
            _dbStrValue = value
        End Set
    End Property

    Private cmdTxtValue As String
    Public Property CmdTxt() As String
        Get
            Return cmdTxtValue
        End Get
        Set(ByVal value As String)
            cmdTxtValue = value
        End Set
    End Property

    Private sqlConnValue As SqlConnection
    Public Property SqlConn() As Sqlconnection
        Get
            Return sqlConnValue
        End Get
        Set(ByVal value As Sqlconnection)
            sqlConnValue = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when the SqlClientPermission demand fails for any reason, not only for a
    ''' security exception.
    ''' </summary>
    Private Function CanRequestNotifications() As Boolean
        Dim permission As New SqlClientPermission(PermissionState.Unrestricted)
        Try
            permission.Demand()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Event TableChangeEvent(ByVal sender As [Object], ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection)
    ''' <summary>
    ''' The order is detach, raise, then re-register, so subscribers run before the next
    ''' subscription exists. If a handler throws, RegisterInterval is not reached and notifications
    ''' stop.
    ''' </summary>
    Private Sub dep_OnChange(ByVal sender As [Object], ByVal e As SqlNotificationEventArgs)
        Try
            Dim dep As SqlDependency = DirectCast(sender, SqlDependency)
            ' Notices are only 1-shot events. 
            ' You must re-register to get more. 
            RemoveHandler dep.OnChange, AddressOf dep_OnChange
            ' Raise our own TableChangeEvent event. 
            RaiseEvent TableChangeEvent(sender, e, SqlConn)

            ' Re-register the SqlDependency, unless the subscription itself was rejected
            If e.Type <> SqlNotificationType.Subscribe Then RegisterInterval()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "dep_OnChange")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the subscription from the CmdTxt and SqlConn stored by Register. It logs any
    ''' failure and returns False.
    ''' </summary>
    Private Function RegisterInterval() As Boolean
        Try
            Dim cmd As New SqlCommand(CmdTxt, SqlConn)
            Using cmd
                ' The dependency must be bound to the command before it executes, because
                ' executing is what subscribes the query.
                Dim dep As New SqlDependency(cmd)
                ' The connection is opened only when needed and stays open between notifications.
                If SqlConn.State <> ConnectionState.Open Then SqlConn.Open()
                RemoveHandler dep.OnChange, AddressOf dep_OnChange
                AddHandler dep.OnChange, AddressOf dep_OnChange
                ' The query runs only to create the subscription, so its rows are discarded.
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RegisterInterval" & _tableName)
        End Try
        Return False
    End Function

    ' Register for event notifications.   
    Public Function Register(ByVal commandTxt As String, ByVal sqlConnection As SqlConnection, ByVal dbStr As String) As Boolean
        Try
            ' These values are kept so that each notification can rebuild the same command.
            CmdTxt = commandTxt
            SqlConn = sqlConnection
            _DbStr = dbStr

            ' Fails before any connection is opened.
            If Not CanRequestNotifications() Then
                My.Application.Log.WriteEntry("SqlDependcy没有权限")
                Return False
            End If

            Dim cmd As New SqlCommand(CmdTxt, SqlConn)
            Using cmd
                cmd.Notification = Nothing
                Dim dep As New SqlDependency(cmd)
                If SqlConn.State <> ConnectionState.Open Then SqlConn.Open()
                RemoveHandler dep.OnChange, AddressOf dep_OnChange
                AddHandler dep.OnChange, AddressOf dep_OnChange
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Register" & _tableName)
        End Try
        Return False
    End Function

    Public Sub New(ByVal tableName As String)
        _tableName = tableName
    End Sub

    ''' <summary>
    ''' SqlDependency.Stop ends the listener for this connection string, so it affects every
    ''' dependency that uses the same string. The connection is closed but not disposed.
    ''' </summary>
    Public Sub StopDependency()
        '关闭SqlDependency 
        SqlDependency.Stop(_DbStr)
        If (SqlConn IsNot Nothing) Then
            SqlConn.Close()
        End If

    End Sub


    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _DbStr IsNot Nothing Then StopDependency()
                If SqlConn IsNot Nothing Then SqlConn.Dispose()
            End If
        End If
        ' The flag is set even when disposing is False.
        Me.disposedValue = True
    End Sub

    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。请将清理代码放入上面的 Dispose(ByVal disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


End Class
