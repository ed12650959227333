' Watches dbo.TaxiDriverAckInfoTmp through a SQL Server query notification and, on each change,
' reads that temp table and hands the rows to subscribers through taxiDriverAckinfoChangeEvent.
' The constructor starts the SqlDependency listener for DbStr and registers a column query with a
' ClassSubMonitorTableChange, whose TableChangeEvent drives the handler below. Dispose stops the
' listener for the same DbStr, so DbStr should stay unchanged between construction and disposal.
Imports System.Data.SqlClient
Imports System.Data.Sql
''' <summary>
''' 防止驱动端接收到短信又回复消息时app没有及时处理所以加入临时表
''' </summary>
''' <remarks></remarks>
Public Class ClassMonitorDriverAckInfoTmpChange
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
    ''' disposing is True and pairs with the Start made in the constructor.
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

    Private WithEvents taxiDriverAckinfoTableChangeEvent As ClassSubMonitorTableChange
    Private isWriteLog As Boolean
    Private taxiDriverAckInfoManager As ClassTaxiDriverAckInfoManager
    Public Sub New(sqlConnection As SqlConnection, dbStr As String, isWriteLog As Boolean)
        taxiDriverAckinfoTableChangeEvent = New ClassSubMonitorTableChange("taxiDriverAckinfoTableChangeEvent")
        taxiDriverAckInfoManager = New ClassTaxiDriverAckInfoManager()
        ' Both helpers are created before the Try, so they exist even if start-up or registration
        ' throws. Such a failure is only logged, and the object is still built without a live
        ' notification.
        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            ' Stopping and then starting leaves a listener running for this connection string
            ' before the query is registered. Query notifications need that listener to deliver
            ' changes.
            SqlDependency.Stop(Me.DbStr)
            SqlDependency.Start(Me.DbStr)
            Dim strSql As String = ""
            ' The explicit column list and the two-part name dbo.TaxiDriverAckInfoTmp follow the
            ' query-notification rules, which do not accept SELECT * or one-part table names.
            strSql = "SELECT sn, ackTid, ackVno, ackDriverPhone, callId, companyID, createDate, oprState, callPhoneNum,callSrc ,ackLng ,ackLat FROM dbo.TaxiDriverAckInfoTmp"
            taxiDriverAckinfoTableChangeEvent.Register(strSql, sqlConnection, dbStr)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "taxiDriverAckinfoTableChangeEvent_New")
        End Try

    End Sub
    Public Event taxiDriverAckinfoChangeEvent(sender As Object, e As SqlNotificationEventArgs, taxiCallAckSmsList As List(Of ClassTaxiDriverAckInfo))
    Private Sub taxiDriverAckinfoTableChangeEvent_TableInsertEvent(sender As Object, e As SqlNotificationEventArgs, sqlConn As SqlConnection) Handles taxiDriverAckinfoTableChangeEvent.TableChangeEvent
        Try
            ' The rows are read on the connection that arrives with the notification. A Nothing or
            ' empty list raises no event.
            Dim taxiDriverAckinfoList As List(Of ClassTaxiDriverAckInfo) = taxiDriverAckInfoManager.GetListFromTmp(sqlConn)

            Dim deleteCount As Integer = 0
            If taxiDriverAckinfoList Is Nothing Then
            Else
                If taxiDriverAckinfoList.Count > 0 Then
                    RaiseEvent taxiDriverAckinfoChangeEvent(sender, e, taxiDriverAckinfoList)
                End If
            End If
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("Delete taxiDriverAckinfo Tmp:{0},tcaList.Count:{1}", deleteCount, taxiDriverAckinfoList.Count))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "taxiDriverAckinfoTableChangeEvent_TableInsertEvent")
        End Try
    End Sub

End Class
