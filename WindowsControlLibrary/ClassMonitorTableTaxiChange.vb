' Watches three tables through SQL Server query notifications: dbo.TaxiCallPhoneBlack,
' dbo.taxiCallMsgTmp and dbo.ZoneTmp. Each table has its own ClassSubMonitorTableChange, whose
' TableChangeEvent feeds one handler. On a notification, the handler reads the table through its
' manager object and re-raises the rows as typed events: the blacklist and the call messages as
' lists, and the zones one at a time as add, update or delete. The call-message and zone handlers
' then remove the rows they read from their temp tables. The constructor starts the SqlDependency
' listener for DbStr, and Dispose stops it.
Imports System.Data.SqlClient
Public Class ClassMonitorTableTaxiChange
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
    ''' disposing is True and matches the Start in the constructor.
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
    Private WithEvents taxiCallPhoneBlackTableChangeEvent As ClassSubMonitorTableChange
    Private WithEvents taxiCallMsgTableChange As ClassSubMonitorTableChange
    Private WithEvents zoneTableChange As ClassSubMonitorTableChange
    Private isWriteLog As Boolean
    Public Sub New(sqlConnection As SqlConnection, dbStr As String, isWriteLog As Boolean)
        taxiCallPhoneBlackTableChangeEvent = New ClassSubMonitorTableChange("taxiCallPhoneBlackTableChangeEvent")
        taxiCallMsgTableChange = New ClassSubMonitorTableChange("taxiCallMsgTableChangeTmp") 'taxiCallMsgTableChangeTmp
        zoneTableChange = New ClassSubMonitorTableChange("zoneTableChange")
        ' The managers are created before the Try, so the handlers can use them even if listener
        ' start-up throws and is only logged.
        taxiCallPhoneBlackManager = New ClassTaxiCallPhoneBlackManager()
        taxiCallMsgManager = New ClassTaxiCallMsgManager()
        mapxManager = New Mapx.ClassMMLineManager()
        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            ' Stop then Start leaves a running listener for DbStr before any of the three queries
            ' is registered.
            SqlDependency.Stop(Me.DbStr)
            SqlDependency.Start(Me.DbStr)
            Dim strSql As String = ""
            ' Each query lists its columns and uses a two-part dbo name, as query notifications
            ' require.
            strSql = "SELECT id,tel,createDate,oprUser,reason  FROM dbo.TaxiCallPhoneBlack"
            ' Register logs its own failure and returns False without throwing, so one that fails
            ' does not stop the ones after it.
            taxiCallPhoneBlackTableChangeEvent.Register(strSql, sqlConnection, dbStr)
            strSql = "SELECT sn, depAddr, depLng, depLat, destAddr, destLng, destLat, callPhone, callContent, callType, callDate, createDate, callSrc, callLng, callLat, xiaoFei, callID, oprState  FROM dbo.taxiCallMsgTmp"
            taxiCallMsgTableChange.Register(strSql, sqlConnection, dbStr)
            strSql = "SELECT ZoneName, ZoneSN, zonePts, csn, isVisible, lineColor, lineType, lineWidth, oprState FROM  dbo.ZoneTmp"
            zoneTableChange.Register(strSql, sqlConnection, dbStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMonitorTableTaxiVoiceChange_New")
        End Try
    End Sub
    ''' <summary>
    ''' Carries the whole blacklist that is read on each notification.
    ''' </summary>
    Public Event taxiVoiceCallPhoneBlackEvent(sender As Object, e As SqlNotificationEventArgs, taxiCallAckSmsList As List(Of ClassTaxiCallPhoneBlack))

    Private taxiCallPhoneBlackManager As ClassTaxiCallPhoneBlackManager
    Private Sub taxiVoiceCallPhoneBlackTableChange_TableInsertEvent(sender As Object, e As SqlNotificationEventArgs, sqlConn As SqlConnection) Handles taxiCallPhoneBlackTableChangeEvent.TableChangeEvent
        Try

            ' GetList reads dbo.TaxiCallPhoneBlack itself, not a temp table, and nothing is
            ' deleted afterwards. Every notification therefore passes the full list, and an empty
            ' list is still raised.
            Dim tcaList As List(Of ClassTaxiCallPhoneBlack) = taxiCallPhoneBlackManager.GetList(sqlConn)
            If Not tcaList Is Nothing Then
                RaiseEvent taxiVoiceCallPhoneBlackEvent(sender, e, tcaList)
                If isWriteLog Then
                    My.Application.Log.WriteEntry(String.Format("select taxiVoiceCallPhoneBlackEvent Tmp:{0},tcaList.Count:{1},tca:{2}", 0, tcaList.Count, ""))
                End If
            Else
                ' This entry is written whether or not isWriteLog is set.
                My.Application.Log.WriteEntry("tcaList is nothing")
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "taxiVoiceCallPhoneBlackTableChange_TableInsertEvent")
        End Try
    End Sub

    Private taxiCallMsgManager As ClassTaxiCallMsgManager
    ''' <summary>
    ''' Unlike the other events, this one carries no SqlNotificationEventArgs, only the sender and
    ''' the rows read.
    ''' </summary>
    Public Event taxiCallMsgTmpTableChange(ByVal sender As Object, ByVal tmpList As List(Of ClassTaxiCallMsg))
    Private Sub taxiCallMsgTableChange_TableChangeEvent(sender As Object, e As SqlNotificationEventArgs, sqlConn As SqlConnection) Handles taxiCallMsgTableChange.TableChangeEvent

        Try
            ' Nothing ends the handler with no event, delete or log. An empty list likewise raises
            ' and deletes nothing.
            Dim tmpList As List(Of ClassTaxiCallMsg) = taxiCallMsgManager.GetListFromTmp(sqlConn)
            If tmpList Is Nothing Then
                Exit Sub
            Else
                If tmpList.Count > 0 Then
                    ' RaiseEvent is synchronous, so the rows read are deleted only after every
                    ' handler returns. If a handler throws, the Catch skips the delete and the
                    ' rows are not cleared. Rows written meanwhile stay for the next notification.
                    RaiseEvent taxiCallMsgTmpTableChange(sender, tmpList)
                    ' A row is matched on both sn and oprState, with oprState cast to Integer.
                    ' Example: a row read as sn 7, oprState 1 is removed. If that row is rewritten
                    ' as sn 7, oprState 2 after the read, the delete misses it and it stays for a
                    ' later read.
                    DeleteReadRows(sqlConn, "delete from dbo.taxiCallMsgTmp where sn=@p0 and oprState=@p1", tmpList.Select(Function(t) New Object() {t.sn, CInt(t.oprState)}))
                    ' This entry is written regardless of isWriteLog.
                    My.Application.Log.WriteEntry(String.Format("删除TaxiCallMsgTableTmp,count:{0}", tmpList.Count))
                End If
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "taxiCallMsgTableChangeTmp_TableChangeEvent")
        End Try

    End Sub
    ''' <summary>
    ''' These events run synchronously inside the loop below. If any subscriber throws, the
    ''' remaining zones are skipped and so is the delete.
    ''' </summary>
    Public Event zoneTableAddEvent(sender As Object, e As SqlNotificationEventArgs, zone As Mapx.MMLine)
    Public Event zoneTableUpdateEvent(sender As Object, e As SqlNotificationEventArgs, zone As Mapx.MMLine)
    Public Event zoneTableDeleteEvent(sender As Object, e As SqlNotificationEventArgs, zone As Mapx.MMLine)
    Private mapxManager As Mapx.ClassMMLineManager
    Private Sub zoneTableChange_TableChangeEvent(sender As Object, e As SqlNotificationEventArgs, sqlConn As SqlConnection) Handles zoneTableChange.TableChangeEvent
        Try
            ' Each zone carries the DbOprState of its temp row, and that state picks which event
            ' is raised.
            Dim zoneList As List(Of Mapx.MMLine) = mapxManager.CmdGetZoneListOldFromZoneTmp(sqlConn)
            Dim i As Integer = 0
            If Not zoneList Is Nothing Then
                If zoneList.Count > 0 Then
                    For Each zone As Mapx.MMLine In zoneList
                        ' A state other than these three raises no event, but the zone is still
                        ' logged and its temp row is deleted.
                        Select Case zone.DbOprState
                            Case EnumDatabaseOprState.更新
                                RaiseEvent zoneTableUpdateEvent(sender, e, zone)
                            Case EnumDatabaseOprState.删除
                                RaiseEvent zoneTableDeleteEvent(sender, e, zone)
                            Case EnumDatabaseOprState.添加
                                RaiseEvent zoneTableAddEvent(sender, e, zone)
                        End Select
                        ' One entry per zone is written regardless of isWriteLog.
                        My.Application.Log.WriteEntry(String.Format("{0},{1}", zone.infoName, [Enum].GetName(GetType(EnumDatabaseOprState), zone.DbOprState)))
                    Next
                    ' Deletion comes after the loop, so every zone is raised before its temp rows
                    ' are removed. An empty or Nothing list deletes nothing. Only the rows read
                    ' are deleted; rows written meanwhile stay for the next notification.
                    i = DeleteReadRows(sqlConn, "delete from dbo.ZoneTmp where ZoneSN=@p0 and oprState=@p1", zoneList.Select(Function(zone) New Object() {zone.sn, CInt(zone.DbOprState)}))
                End If
            End If
            ' i stays 0 when no zone was read; otherwise it holds what DeleteReadRows returned.
            ' The If guards the count for a Nothing list.
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("TableInsertEvent CmdDeleteZoneListOldFromZoneTmp:{0},zoneList.Count:{1}", i, If(zoneList Is Nothing, 0, zoneList.Count)))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "zoneTableChange_TableInsertEvent")
        End Try
    End Sub

End Class
