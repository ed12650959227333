' Watches dbo.taxiCallMsg itself through a query notification and passes each change straight on
' to subscribers, along with the notification arguments and the connection the monitor supplied.
' Unlike the other monitors, it reads and deletes nothing, so subscribers query the table
' themselves. The constructor starts the SqlDependency listener for DbStr before registering, and
' Dispose stops it.
Imports System.Data.SqlClient
Public Class ClassMonitorTaxiCallMsgChange
    Implements IDisposable

    ' To detect redundant calls
    Private disposedValue As Boolean

    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) below.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Cleanup runs at most once, because disposedValue is set on every call. Stop runs only when
    ''' disposing is True.
    ''' </summary>
    Protected Overridable Shadows Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                SqlDependency.Stop(DbStr)
            End If
        End If
        Me.disposedValue = True
    End Sub
    Private dbStrValue As String
    Public Property DbStr() As String
        Get
            Return dbStrValue
        End Get
        Set(ByVal value As String)
            dbStrValue = value
        End Set
    End Property
    Private WithEvents taxiCallMsgTableChange As ClassSubMonitorTableChange
    Private isWriteLog As Boolean


    Public Sub New(sqlConnection As SqlConnection, dbStr As String, isWriteLog As Boolean)
        taxiCallMsgTableChange = New ClassSubMonitorTableChange("taxiCallMsgTableChange")
        tcmmManager = New ClassTaxiCallMsgManager()
        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            ' Stop then Start leaves a running listener for DbStr before the query is registered.
            SqlDependency.Stop(Me.DbStr)
            SqlDependency.Start(Me.DbStr)
            Dim strSql As String = ""
            ' The explicit columns and the two-part name follow the query-notification rules.
            strSql = "SELECT sn, depAddr, depLng, depLat, destAddr, destLng, destLat, callPhone, callContent, callType, callDate, createDate, callSrc, callLng, callLat, xiaoFei, callID  FROM dbo.taxiCallMsg"
            taxiCallMsgTableChange.Register(strSql, sqlConnection, dbStr)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClasstaxiCallMsgTableChange_New")
        End Try

    End Sub
    Private tcmmManager As ClassTaxiCallMsgManager
    Public Event taxiCallMsgTableChanged(sender As Object, e As SqlNotificationEventArgs, sqlconn As SqlConnection)
    ''' <summary>
    ''' Forwards synchronously with no Try. An exception from a subscriber is not caught here and
    ''' returns to the monitor that raised TableChangeEvent.
    ''' </summary>
    Private Sub taxiCallMsgTableChange_TableChanged(sender As Object, e As SqlNotificationEventArgs, sqlConn As SqlConnection) Handles taxiCallMsgTableChange.TableChangeEvent
        RaiseEvent taxiCallMsgTableChanged(sender, e, sqlConn)
    End Sub
End Class
