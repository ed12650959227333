Imports System.Data.SqlClient

''' <summary>
''' One query-notification listener serves every staging table here. Each handler below follows the
''' same cycle: read the staging rows, raise the typed event with them, then delete the rows read;
''' rows written meanwhile stay for the next notification.
''' </summary>
Public Class ClassMonitorTableDbChange
    Implements IDisposable

    ''' <summary>
    ''' Set once the first Dispose call has run, so any later call to Dispose does nothing.
    ''' </summary>
    Private disposedValue As Boolean

    ''' <summary>
    ''' Backing store for DbStr. The constructor fills it before the listener is started, and
    ''' Dispose reads it again when stopping.
    ''' </summary>
    Private dbStrValue As String
    ''' <summary>
    ''' This value is also the key for SqlDependency.Start and Stop. Dispose stops the listener for
    ''' whatever value it holds at that moment.
    ''' </summary>
    Public Property DbStr() As String
        Get
            Return dbStrValue
        End Get
        Set(ByVal Value As String)
            dbStrValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Each sub-monitor watches one staging query and raises TableChangeEvent with a connection.
    ''' WithEvents lets the Handles clauses further down bind to it, and each is given a name
    ''' matching its field.
    ''' </summary>
    Private WithEvents oilOmTableChange As New ClassSubMonitorTableChange("oilOmTableChange")

    Private WithEvents ComOilTableChange As New ClassSubMonitorTableChange("ComOilTableChange")

    Private WithEvents vehicleTableChange As New ClassSubMonitorTableChange("vehicleTableChange")

    Private WithEvents webCommandsTableChange As New ClassSubMonitorTableChange("webCommandsTableChange")

    Private WithEvents accAlertSetTableChange As New ClassSubMonitorTableChange("accAlertSetTableChange")

    Private WithEvents distanceTipsTableChange As New ClassSubMonitorTableChange("distanceTipsTableChange")

    Private WithEvents distanceTipsLogTableChange As New ClassSubMonitorTableChange("distanceTipsLogTableChange")

    Private WithEvents mailSettingsTableChange As New ClassSubMonitorTableChange("mailSettingsTableChange")

    ''' <summary>
    ''' Like the fields above, this sub-monitor is only active once the constructor has called
    ''' Register on it.
    ''' </summary>
    Private WithEvents oprLogTableChange As New ClassSubMonitorTableChange("oprLogTableChange")

    ''' <summary>
    ''' When False, handlers skip the per-notification count entries. Exceptions are logged either
    ''' way.
    ''' </summary>
    Private isWriteLog As Boolean

    ''' <summary>
    ''' sqlConnection is handed to every sub-monitor. dbStr is the connection string that identifies
    ''' the notification listener.
    ''' </summary>
    Public Sub New(ByVal sqlConnection As SqlConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
        ' Any exception here is only logged. The tables after the failing Register stay unwatched,
        ' and the object is still constructed.
        Try

            ' Must be assigned before Stop and Start, because both read Me.DbStr rather than the
            ' parameter.
            Me.DbStr = dbStr
            ' Copied to the field that every handler checks before writing its count entry.
            Me.isWriteLog = isWriteLog

            ' Stop comes before Start so that any listener already open for this connection string
            ' is torn down and a fresh one is opened. Start has to run before every Register
            ' below, or the subscriptions have nowhere to deliver notifications.
            SqlDependency.Stop(Me.DbStr)
            SqlDependency.Start(Me.DbStr)

            ' Query notifications accept only explicit column lists and two-part table names, so
            ' keep the dbo. prefix and never turn these queries into SELECT *.
            Dim sqlStr As String = "SELECT vsn, oilOm, oprState, sensorType FROM  dbo.OilOmTmp"
            ' Each Register call receives the shared connection and the same connection string
            ' that Start was given. The query decides which table and columns the sub-monitor
            ' watches.
            oilOmTableChange.Register(sqlStr, sqlConnection, dbStr)

            sqlStr = "SELECT vsn, comType, fullOil, oilBoxHeight, oilSensorLen, remainLen, isRoll, isEnable, oprState FROM  dbo.ComOilTmp"
            ComOilTableChange.Register(sqlStr, sqlConnection, dbStr)

            ' The vehicle staging table is keyed by VehicleSN. Its handler deletes on VehicleSN
            ' and oprState.
            sqlStr = "SELECT VehicleSN, TerminalID, ProductModel, SimNO, VehicleNO, VehicleType, VehicleModel, Owner, OwnerAddress," & _
                    " OwnerMobileTelephone, OwnerPhone1,  OwnerPhone2, OwnerPhone3, RegisterTime, EndServerTime, ServerCharge, QueryPWD, EmptyCostOil," & _
                    " HalfCostOil, FullCostOil, VehicleEnableState, oprState " & _
                    " FROM  dbo.VehicleTmp"
            vehicleTableChange.Register(sqlStr, sqlConnection, dbStr)

            sqlStr = "SELECT centersn, oprTime, oprCmd, ipAddress, computerName, userName, batched, cmdSrc,cmdResult, oprState" & _
                    "  FROM  dbo.WebCommandsTmp"
            webCommandsTableChange.Register(sqlStr, sqlConnection, dbStr)

            sqlStr = "SELECT sn, vehiclesn, startDate, endDate, denyTime, isEnabled, createDate, centersn, accOnAlert, accOffAlert, oprState" & _
                    " FROM  dbo.AccAlertSetTmp"
            accAlertSetTableChange.Register(sqlStr, sqlConnection, dbStr)


            sqlStr = "SELECT terminalID, basicDistance, intervalDistance, batched, displayInfo, sn, batchTime, isPhoneTips," & _
                        " basicDate, intervalTime, batchType, oprState, distanceCorrect, basicTerminalDistance" & _
                        " FROM  dbo.DistanceTipsTmp"
            distanceTipsTableChange.Register(sqlStr, sqlConnection, dbStr)


            sqlStr = "SELECT terminalID, batchTime, displayInfo, basicDistance" & _
                      " FROM  dbo.distanceTipsLogTmp"
            distanceTipsLogTableChange.Register(sqlStr, sqlConnection, dbStr)


            ' Unlike the other queries, this one reads dbo.MailSetting rather than a Tmp staging
            ' table.
            sqlStr = "SELECT sn, sendTimer1, sendTimer2, smtpServer, smtpPort, smtpUsername, smtpUserPass, " & _
                           " mailFrom, mailToList, createDate " & _
                           " FROM  dbo.MailSetting"
            mailSettingsTableChange.Register(sqlStr, sqlConnection, dbStr)


            ' oprLogTmp rows are identified by centersn, oprDate and oprNum together. The
            ' handler's delete matches all three plus oprState.
            sqlStr = "SELECT     centersn, oprDate, oprlog, oprNum, oprState" & _
                     " FROM  dbo.oprLogTmp"
            oprLogTableChange.Register(sqlStr, sqlConnection, dbStr)


        Catch ex As Exception
            ' Logged at Critical under the tag ClassMonitorTableChange_New. The caller gets no
            ' signal that registration stopped partway through.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMonitorTableChange_New")
        End Try
    End Sub


    ''' <summary>
    ''' Reads the OilOmTmp staging rows for the handler below. One instance is kept for the object's
    ''' lifetime.
    ''' </summary>
    Private oilOmManager As New ClassOilOmManager
    ''' <summary>
    ''' Subscribers receive the original notification arguments and the list of rows read. That same
    ''' list supplies the keys for the delete that follows the event.
    ''' </summary>
    Public Event OilOmTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal oilOmTmpList As List(Of ClassOilOm))
    ''' <summary>
    ''' The connection comes from the sub-monitor and is used for both the read and the delete of
    ''' the staging table.
    ''' </summary>
    Private Sub oilOmTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles oilOmTableChange.TableChangeEvent
        Try
            ' The read uses the connection passed by the sub-monitor, not one held by this class.
            Dim oilOmTmpList As List(Of ClassOilOm) = oilOmManager.GetOilOmFromDBTmp(sqlConn)
            ' Holds the value returned by DeleteReadRows, and this is what the log entry reports.
            Dim i As Integer = 0
            ' A Nothing list and an empty list both skip the event and the delete. They differ
            ' only in the count that gets logged.
            If (oilOmTmpList IsNot Nothing) Then
                If (oilOmTmpList.Count > 0) Then
                    ' Subscribers run synchronously before the delete, so the staging rows are
                    ' cleared only after every handler returns. If a handler throws, the delete is
                    ' skipped and the rows stay for the next notification.
                    RaiseEvent OilOmTableChanged(sender, e, oilOmTmpList)
                    ' i stays 0 when the read returned no rows, so a logged count of 0 means
                    ' nothing was deleted.
                    i = DeleteReadRows(sqlConn, "delete from dbo.OilOmTmp where vsn=@p0 and oprState=@p1", oilOmTmpList.Select(Function(m) New Object() {m.Vsn, CInt(m.DBOprState)}))
                End If
            End If
            ' Runs whether or not rows were found, so with isWriteLog on, every notification
            ' leaves one entry.
            If (isWriteLog) Then
                ' Example: a Nothing list logs DeleteOilOmFromDBTmp:0,oilOmTmpList.Count:-1, while
                ' an empty list logs 0 and 0.
                My.Application.Log.WriteEntry(String.Format("DeleteOilOmFromDBTmp:{0},oilOmTmpList.Count:{1}", i, If(oilOmTmpList Is Nothing, -1, oilOmTmpList.Count)))
            End If

        Catch ex As Exception
            ' Any failure in the read, a subscriber or the delete ends here. Because the handler
            ' swallows it, the sub-monitor that raised TableChangeEvent never sees the exception.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "oilOmTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the ComOilTmp staging rows for the handler below.
    ''' </summary>
    Private comOilManager As New ClassComOilManager
    Public Event ComOilTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal comOilList As List(Of ClassComOil))
    ''' <summary>
    ''' Follows the same cycle as the oil handler. The difference is that the Nothing and
    ''' non-Nothing cases write their log entries in separate branches, with the same output as the
    ''' If(...) form used elsewhere.
    ''' </summary>
    Private Sub ComOilTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles ComOilTableChange.TableChangeEvent
        Try
            Dim comOilList As List(Of ClassComOil) = comOilManager.GetComOilTmpList(sqlConn)
            Dim i As Integer = 0
            If (comOilList IsNot Nothing) Then
                If (comOilList.Count > 0) Then
                    RaiseEvent ComOilTableChanged(sender, e, comOilList)
                    ' The delete matches on vsn and oprState together, so a ComOilTmp row for the
                    ' same vsn that now carries a different oprState is left alone. Example: a row
                    ' read as vsn 7 with oprState 2 yields the array {7, 2}, bound to @p0 and @p1
                    ' in that order.
                    i = DeleteReadRows(sqlConn, "delete from dbo.ComOilTmp where vsn=@p0 and oprState=@p1", comOilList.Select(Function(m) New Object() {m.Vsn, CInt(m.DbOprState)}))
                End If
                If (isWriteLog) Then
                    ' Also reached for an empty list, which logs 0 deleted and a count of 0.
                    My.Application.Log.WriteEntry(String.Format("DeleteComOilTmp:{0},comOilList.Count:{1}", i, comOilList.Count))
                End If
            Else
                If (isWriteLog) Then
                    ' -1 marks a read that returned no list at all, as distinct from an empty
                    ' list, which logs 0.
                    My.Application.Log.WriteEntry(String.Format("DeleteComOilTmp:{0},comOilList.Count:{1}", i, -1))
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ComOilTableChange_TableChanged")
        End Try
    End Sub
    Private mapxManager As New WindowsControlLibrary.Mapx.ClassMMLineManager
    Public Event tangCiTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs)

    Public Event userinfoTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs)

    ''' <summary>
    ''' Reads the WebCommandsTmp staging rows for the handler at the end of the class. The matching
    ''' event is declared on the next line rather than beside its handler.
    ''' </summary>
    Private webCommandsManager As New ClassWebCommandsManager
    Public Event webCommandsTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal webCmdList As List(Of ClassWebCommands))
    ''' <summary>
    ''' Used by the AccAlertSetTmp handler to read its staging rows.
    ''' </summary>
    Private accAlertManager As New ClassAccAlertManager
    ''' <summary>
    ''' Used by the VehicleTmp handler to read its staging rows.
    ''' </summary>
    Private viManager As New ClassVehicleInfoManager
    ''' <summary>
    ''' Shared by the DistanceTipsTmp and distanceTipsLogTmp handlers, which call separate read
    ''' methods on it.
    ''' </summary>
    Private distanceTipsManager As New DistanceTipsManager
    Private mailSettingsManager As New ClassMailSettingManager

    ''' <summary>
    ''' Reads the oprLogTmp staging rows for the handler below.
    ''' </summary>
    Private oprLogManager As New ClassOprEventLogManager
    Public Event oprLogTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal oprLog As List(Of ClassOprLog))
    ''' <summary>
    ''' Follows the same cycle as the other handlers, but here the delete needs four key values per
    ''' row.
    ''' </summary>
    Private Sub oprLogTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles oprLogTableChange.TableChangeEvent
        Try
            Dim oprLogList As List(Of ClassOprLog) = oprLogManager.GetOprLogTmp(sqlConn)
            Dim i As Integer = 0
            If (oprLogList IsNot Nothing) Then
                If (oprLogList.Count > 0) Then
                    ' As with the other tables, rows are deleted only after every subscriber has
                    ' returned, so a subscriber that throws leaves them in place.
                    RaiseEvent oprLogTableChanged(sender, e, oprLogList)
                    ' Each log row contributes {centersn, oprDate, oprNum, oprState} in the order
                    ' of @p0 to @p3. Example: two rows with the same centersn and oprDate but
                    ' oprNum 1 and 2 yield two separate arrays, and each matches only its own row.
                    i = DeleteReadRows(sqlConn, "delete from dbo.oprLogTmp where centersn=@p0 and oprDate=@p1 and oprNum=@p2 and oprState=@p3", oprLogList.Select(Function(m) New Object() {m.centersn, m.oprDate, m.oprNum, CInt(m.oprState)}))
                End If
            End If
            If (isWriteLog) Then
                ' Follows the same log format as the other handlers: -1 for a Nothing list,
                ' otherwise the list's count.
                My.Application.Log.WriteEntry(String.Format("Delete oprLog i:{0},logCount:{1}", i, If(oprLogList Is Nothing, -1, oprLogList.Count)))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "oprLogTableChange_TableChanged")
        End Try
    End Sub



    ''' <summary>
    ''' Carries the rows read from DistanceTipsTmp. The log table has its own event below.
    ''' </summary>
    Public Event DistanceTipsTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal DistanceTipsList As List(Of DistanceTips))

    Private Sub distanceTipsTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles distanceTipsTableChange.TableChangeEvent
        Try
            ' Uses the same manager instance that the log handler uses, through a different read
            ' method.
            Dim dtList As List(Of DistanceTips) = distanceTipsManager.GetDistanceTipsFromTmp(sqlConn)
            Dim i As Integer = 0
            If (dtList IsNot Nothing) Then
                If (dtList.Count > 0) Then
                    RaiseEvent DistanceTipsTableChanged(sender, e, dtList)
                    ' Rows are matched by sn and oprState. Example: rows with sn 10 and 11, both
                    ' in oprState 1, yield {10, 1} and {11, 1}.
                    i = DeleteReadRows(sqlConn, "delete from dbo.DistanceTipsTmp where sn=@p0 and oprState=@p1", dtList.Select(Function(m) New Object() {m.sn, CInt(m.oprState)}))
                End If
            End If
            If (isWriteLog) Then
                My.Application.Log.WriteEntry(String.Format("DeleteDistanceTipsTmp:{0},dtList.Count:{1}", i, If(dtList Is Nothing, -1, dtList.Count)))
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "distanceTipsTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' The parameter shares the name DistanceTipsList with the event above, but it carries
    ''' ClassDistanceTipsLog items.
    ''' </summary>
    Public Event DistanceTipsLogTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal DistanceTipsList As List(Of ClassDistanceTipsLog))
    Private Sub distanceTipsLogTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles distanceTipsLogTableChange.TableChangeEvent
        Try
            Dim dtLogList As List(Of ClassDistanceTipsLog) = distanceTipsManager.GetDistanceTipsLogFromTmp(sqlConn)
            Dim i As Integer = 0
            If (dtLogList IsNot Nothing) Then
                If (dtLogList.Count > 0) Then
                    RaiseEvent DistanceTipsLogTableChanged(sender, e, dtLogList)
                    ' The key here is terminalID, batchTime and oprState, so two log rows for one
                    ' terminal are told apart by batchTime.
                    i = DeleteReadRows(sqlConn, "delete from dbo.distanceTipsLogTmp where terminalID=@p0 and batchTime=@p1 and oprState=@p2", dtLogList.Select(Function(m) New Object() {m.terminalID, m.batchTime, CInt(m.oprState)}))
                End If
            End If
            If (isWriteLog) Then
                My.Application.Log.WriteEntry(String.Format("DeleteDistanceTipsLogTmp:{0},dtLogList.Count:{1}", i, If(dtLogList Is Nothing, -1, dtLogList.Count)))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "distanceTipsLogTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Carries the rows read from AccAlertSetTmp. They are deleted by Sn and OprState once every
    ''' subscriber returns.
    ''' </summary>
    Public Event AccAlertSetTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal accAlertSetList As List(Of ClassAccAlert))
    Private Sub accAlertSetTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles accAlertSetTableChange.TableChangeEvent
        Try
            Dim accAlertList As List(Of ClassAccAlert) = accAlertManager.GetAccAlertSetFromTmp(sqlConn)
            Dim i As Integer = 0
            If (accAlertList IsNot Nothing) Then
                If (accAlertList.Count > 0) Then
                    RaiseEvent AccAlertSetTableChanged(sender, e, accAlertList)
                    i = DeleteReadRows(sqlConn, "delete from dbo.AccAlertSetTmp where sn=@p0 and oprState=@p1", accAlertList.Select(Function(m) New Object() {m.Sn, CInt(m.OprState)}))
                End If
            End If
            If (isWriteLog) Then
                My.Application.Log.WriteEntry(String.Format("DeleteAccAlertSetTmp:{0},accAlertList.Count:{1}", i, If(accAlertList Is Nothing, -1, accAlertList.Count)))
            End If
        Catch ex As Exception
            ' The log tag begins with a capital A, unlike the handler's own name.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AccAlertSetTableChange_TableChanged")
        End Try
    End Sub
    Public Event vehicleTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal vehicleList As List(Of ClassVehicleInfo))
    Private Sub vehicleTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles vehicleTableChange.TableChangeEvent
        Try
            Dim vehicleList As List(Of ClassVehicleInfo) = viManager.GetVehicleInfoTmpListFromDB(sqlConn)
            Dim i As Integer = 0
            If (vehicleList IsNot Nothing) Then
                If (vehicleList.Count > 0) Then
                    RaiseEvent vehicleTableChanged(sender, e, vehicleList)
                    ' The Vsn property supplies the value for the VehicleSN column in @p0.
                    i = DeleteReadRows(sqlConn, "delete from dbo.VehicleTmp where VehicleSN=@p0 and oprState=@p1", vehicleList.Select(Function(m) New Object() {m.Vsn, CInt(m.OprState)}))
                End If
            End If
            If (isWriteLog) Then
                My.Application.Log.WriteEntry(String.Format("DeleteVehicleInfoTmp:{0},vehicleList.Count:{1}", i, If(vehicleList Is Nothing, -1, vehicleList.Count)))
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "vehicleTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Raises webCommandsTableChanged, declared among the manager fields above, and then deletes
    ''' the WebCommandsTmp rows by sn and oprState.
    ''' </summary>
    Private Sub webCommandsTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles webCommandsTableChange.TableChangeEvent
        Try
            Dim webCmdList As List(Of ClassWebCommands) = webCommandsManager.GetWebCommandsTmpList(sqlConn)
            Dim i As Integer = 0
            If (webCmdList IsNot Nothing) Then
                If (webCmdList.Count > 0) Then
                    RaiseEvent webCommandsTableChanged(sender, e, webCmdList)
                    i = DeleteReadRows(sqlConn, "delete from dbo.WebCommandsTmp where sn=@p0 and oprState=@p1", webCmdList.Select(Function(m) New Object() {m.sn, CInt(m.oprState)}))
                End If
            End If
            If (isWriteLog) Then
                My.Application.Log.WriteEntry(String.Format("DeleteWebCommandsTmp:{0},webCmdList.Count:{1}", i, If(webCmdList Is Nothing, -1, webCmdList.Count)))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "webCommandsTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' disposing is True only when the call comes through the public Dispose or a derived class
    ''' passes True.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call does any work. Dispose(False) does not stop the listener; only
        ' Dispose() does.
        If Not Me.disposedValue Then
            If disposing Then
                ' Stop must receive the same string that Start received in the constructor. If
                ' DbStr was changed after construction, the original listener keeps running.
                SqlDependency.Stop(DbStr)
            End If
            ' Marked as disposed even when disposing is False, so a later Dispose() call would not
            ' stop the listener.
            Me.disposedValue = True
        End If
    End Sub
#Region " IDisposable Support "
    ''' <summary>
    ''' Passes True so the listener is stopped. SuppressFinalize then tells the runtime this object
    ''' needs no finalization.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
