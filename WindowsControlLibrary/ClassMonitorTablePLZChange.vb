' Restarts the SqlDependency listener for the connection string, then gives each of nine
' ClassSubMonitorTableChange objects a SELECT on its staging table together with the caller's
' SqlConnection. When a sub-monitor raises TableChangeEvent, the handler bound to it with Handles
' receives a connection, reads the pending rows through one of four manager fields, raises the
' public events and then passes the keys of those rows to DeleteReadRows. Every handler raises its
' events before it deletes, inside a Try that only logs. Any exception therefore leaves the read
' rows in staging, and the next notification picks them up again. Dispose stops the listener
' started in the constructor.
Imports System.Data.SqlClient
''' <summary>
''' Turns change notifications on the staging tables into client events. Each sub-monitor below
''' fires TableChangeEvent, and the matching handler reads that staging table. It raises one event
''' per row, picked from the row's oprState; vehicles are raised as one list instead. Each row is
''' logged, and the staging rows read are deleted after the events; rows written meanwhile stay
''' for the next notification.
''' </summary>
Public Class ClassMonitorTablePLZChange
    Implements IDisposable
    ''' <summary>
    ''' Guards Dispose so that SqlDependency.Stop runs at most once, however many times Dispose is
    ''' called.
    ''' </summary>
    Private disposedValue As Boolean = False        ' 检测冗余的调用
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Stop runs only on the Dispose() path, where disposing is True. That call balances the
        ' SqlDependency.Start made in the constructor for the same DbStr.
        If Not Me.disposedValue Then
            If disposing Then
                SqlDependency.Stop(DbStr)
            End If
        End If
        ' Set on both paths, so any later Dispose call does nothing, including one where disposing
        ' is False.
        Me.disposedValue = True
    End Sub

    '     Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。请将清理代码放入上面的 Dispose(ByVal disposing As Boolean) 中。
        Dispose(True)
        ' Cleanup has already run, so the garbage collector is told not to call a finalizer for
        ' this instance.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Backing field for DbStr. It is written once in the constructor before SqlDependency.Start.
    ''' </summary>
    Dim dbStrValue As String
    ''' <summary>
    ''' The connection string used for SqlDependency.Start and Stop. Assigning a different value
    ''' after construction changes which string Dispose stops, not the one that was started.
    ''' </summary>
    Public Property DbStr() As String
        Get
            Return dbStrValue
        End Get
        Set(ByVal value As String)
            dbStrValue = value
        End Set
    End Property

    ''' <summary>
    ''' WithEvents is required for the Handles clauses below. Each sub-monitor is created by its
    ''' field initializer, which runs before the constructor body calls Register on it.
    ''' </summary>
    Private WithEvents PointsTableChange As ClassSubMonitorTableChange = New ClassSubMonitorTableChange("PointsTable")
    Private WithEvents PointsAlertSetTableChange As ClassSubMonitorTableChange = New ClassSubMonitorTableChange("PointsAlertSetTable")
    Private WithEvents roadTableChange As New ClassSubMonitorTableChange("roadTable")
    Private WithEvents roadAlertSetTableChange As New ClassSubMonitorTableChange("roadAlertSetTableChange")

    Private WithEvents tangCiSetTableChange As New ClassSubMonitorTableChange("tangCiSetTableChange")
    Private WithEvents roadOrdersTableChange As New ClassSubMonitorTableChange("roadOrdersTableChange")

    Private WithEvents vehicleTableChange As New ClassSubMonitorTableChange("vehicleTableChange")
    Private WithEvents zoneTableChange As New ClassSubMonitorTableChange("zoneTableChange")
    Private WithEvents zoneAlertSetTableChange As New ClassSubMonitorTableChange("zoneAlertSetTableChange")

    ''' <summary>
    ''' Gates only the one summary line each handler writes after its delete. The per-row log
    ''' entries are written whether this is True or False.
    ''' </summary>
    Dim isWriteLog As Boolean

    ''' <summary>
    ''' sqlConnection is handed unchanged to every Register call. dbStr becomes DbStr and is also
    ''' passed to each Register.
    ''' </summary>
    Public Sub New(ByVal sqlConnection As SqlConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
        ' One Try covers the listener start and all nine registrations. If one registration
        ' throws, the exception is logged, the registrations after it are skipped, and the object
        ' is still returned to the caller.
        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            ' Stop and then Start the listener for this connection string before any Register
            ' call. A SqlDependency only receives notifications once a listener has been started
            ' for its connection string.
            SqlDependency.Stop(Me.DbStr)
            SqlDependency.Start(Me.DbStr)

            ' One string is reused for each registration's query, and each query is passed to
            ' Register straight after it is assigned.
            Dim cmd As String = ""


            ' Each query lists its columns and names its table with the dbo schema, as SQL Server
            ' query notifications require; a SELECT * would not register. oprState is selected in
            ' every query, and the handlers branch on it.
            cmd = "SELECT lng, lat, ptName, csn, ptsn, isVisible, lineColor, lineType, lineWidth, oprState FROM  dbo.pointsTmp"
            PointsTableChange.Register(cmd, sqlConnection, dbStr)

            cmd = "SELECT vsn, ptsn, alertDistance, alertTime, overSpeed, TimeOutAlert, alertSn, stayTime, alertToPhone, zoneIn, zoneOut, zoneSort, shiGuQu, isBusStation, oprState FROM  dbo.pointsAlertSetTmp"
            PointsAlertSetTableChange.Register(cmd, sqlConnection, dbStr)


            cmd = "SELECT RoadName, RoadSn, RoadPoints, CSN, isVisible, lineColor, lineType, lineWidth, oprState FROM dbo.ROADTmp"
            roadTableChange.Register(cmd, sqlConnection, dbStr)

            cmd = "SELECT Vsn, RoadSn, alertTime, alertDistance, overSpeed, TimeOutAlert, alertSn, stayTime, alertToPhone, oprState FROM dbo.RoadAlertSetTmp"
            roadAlertSetTableChange.Register(cmd, sqlConnection, dbStr)

            cmd = "SELECT tcSN, vsn, orderSn, createDate, centersn, oprState, tcName, tcState, isAlwaysEnable FROM  dbo.TangCiSetTmp"
            tangCiSetTableChange.Register(cmd, sqlConnection, dbStr)

            cmd = "SELECT orderSn, centersn, createDate, orderName, zoneList, oprState, avoidZoneList  FROM  dbo.roadOrdersTmp"
            roadOrdersTableChange.Register(cmd, sqlConnection, dbStr)

            ' The three pieces are joined with a separating space, or with a comma before the line
            ' break, so no two column names run together in the final SQL.
            cmd = "SELECT VehicleSN, TerminalID, ProductModel, SimNO, VehicleNO, VehicleType, VehicleModel, Owner, OwnerAddress, OwnerMobileTelephone, OwnerPhone1, " & _
                   " OwnerPhone2, OwnerPhone3, RegisterTime, EndServerTime, ServerCharge, QueryPWD, EmptyCostOil, HalfCostOil, FullCostOil, VehicleEnableState, " & _
                   "oprState  FROM  dbo.VehicleTmp"
            vehicleTableChange.Register(cmd, sqlConnection, dbStr)

            cmd = "SELECT ZoneName, ZoneSN, zonePts, csn, isVisible, lineColor, lineType, lineWidth, oprState FROM  dbo.ZoneTmp"
            zoneTableChange.Register(cmd, sqlConnection, dbStr)

            cmd = "SELECT VSN, ZoneSn, AlertTime, ZoneIn, ZoneOut, zoneTimeOutAlert, overSpeed, zoneSort, alertSn, shiGuQu, stayTime, isBusStation, alertToPhone, oprState FROM  dbo.ZoneAlertSetTmp"
            zoneAlertSetTableChange.Register(cmd, sqlConnection, dbStr)

        Catch ex As Exception
            ' The exception is logged as Critical and not rethrown, so a caller cannot tell from
            ' the constructor alone that registration failed.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMonitorTableChange_New")
        End Try
    End Sub

    ''' <summary>
    ''' The four managers are created once per instance and shared by the handlers. mapxManager
    ''' serves six of them: points, point alert sets, roads, road alert sets, zones and zone alert
    ''' sets.
    ''' </summary>
    Dim mapxManager As New Mapx.ClassMMLineManager
    Dim viManager As New ClassVehicleInfoManager
    Dim tangCiSetManager As New ClassTangCiSetManager
    Dim roadOrdersManager As New ClassRoadOrdersManager
    ''' <summary>
    ''' infoPoints发生修改时触发
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub infoPointsTableChange_TableChanged(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlConn As System.Data.SqlClient.SqlConnection) Handles PointsTableChange.TableChangeEvent
        ' Handles PointsTableChange. It reads the pending rows of dbo.pointsTmp as MMLine objects,
        ' raises one Add, Update or Delete event per row, and then deletes exactly the rows it
        ' read.
        Try
            ' The read uses the connection passed with the notification, not a field of this
            ' class.
            Dim mmlList As List(Of Mapx.MMLine) = mapxManager.CmdGetPtListOldFromPointTmp(sqlConn)

            Dim deleteCount As Integer = 0
            ' A null or empty list raises no events and skips the delete. deleteCount then stays
            ' 0, and the summary line logs 0 for both counts.
            If mmlList IsNot Nothing Then
                If mmlList.Count > 0 Then

                    For Each mml As Mapx.MMLine In mmlList
                        ' The 更新, 删除 and 添加 cases raise the Update, Delete and Add events. A row
                        ' with any other oprState raises nothing, but it is still logged and
                        ' included in the delete.
                        Select Case mml.DbOprState
                            Case EnumDatabaseOprState.更新
                                ' RaiseEvent runs the subscribers one after another before the
                                ' loop continues. If a subscriber throws, the loop stops, the
                                ' delete below never runs, and every row read here stays in
                                ' pointsTmp.
                                RaiseEvent PointsTableUpdateEvent(sender, e, mml)
                            Case EnumDatabaseOprState.删除
                                RaiseEvent PointsTableDeleteEvent(sender, e, mml)
                            Case EnumDatabaseOprState.添加
                                RaiseEvent PointsTableAddEvent(sender, e, mml)
                        End Select
                        ' One log entry per row, whatever isWriteLog says.
                        My.Application.Log.WriteEntry(String.Format("{0},{1}", mml.infoName, System.Enum.GetName(GetType(EnumDatabaseOprState), mml.DbOprState)))
                    Next
                    ' Each row becomes an array {sn, oprState as Integer} that fills @p0 and @p1.
                    ' For rows read as (ptsn 7, 添加) and (ptsn 9, 删除), two arrays are passed. A row
                    ' added meanwhile for ptsn 7 with another oprState does not match and stays
                    ' for the next notification. The enum is cast with CInt because the column is
                    ' compared as an integer.
                    deleteCount = DeleteReadRows(sqlConn, "delete from dbo.pointsTmp where ptsn=@p0 and oprState=@p1", mmlList.Select(Function(m) New Object() {m.sn, CInt(m.DbOprState)}))

                End If
            End If
            If isWriteLog Then
                ' The null check keeps the count expression from failing when the manager returned
                ' Nothing.
                My.Application.Log.WriteEntry(String.Format("infoPointsTableChange_TableChanged CmdDelete PtListOldFromPointTmp:{0},mmlList.Count:{1}", deleteCount, If(mmlList Is Nothing, 0, mmlList.Count)))
            End If
        Catch ex As Exception
            ' This also catches exceptions thrown by subscribers of the events above and by
            ' DeleteReadRows. Both are logged and not rethrown.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "infoPointsTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' 界址点报警设置表有新增时触发 客户端根据新增的字段调整报警数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub infoPointsAlertSetTableChange_TableInsertEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlConn As System.Data.SqlClient.SqlConnection) Handles PointsAlertSetTableChange.TableChangeEvent
        ' Handles PointsAlertSetTableChange. It reads dbo.pointsAlertSetTmp as ClassZoneAlertSet
        ' rows and dispatches them by OprState in the same raise-then-delete order as the points
        ' handler.
        Try

            Dim mmlAlertSetList As List(Of ClassZoneAlertSet) = Me.mapxManager.CmdGetPointAlertSetTmpOld(sqlConn)
            Dim deleteCount As Integer = 0


            If mmlAlertSetList IsNot Nothing Then
                If mmlAlertSetList.Count > 0 Then

                    For Each mmlAlertSet As ClassZoneAlertSet In mmlAlertSetList

                        ' Only the three known OprState values raise an event. Other values are
                        ' logged and deleted without one.
                        Select Case mmlAlertSet.OprState
                            Case EnumDatabaseOprState.更新
                                RaiseEvent PointsAlertSetTableUpdateEvent(sender, e, mmlAlertSet)
                            Case EnumDatabaseOprState.删除
                                RaiseEvent PointsAlertSetTableDeleteEvent(sender, e, mmlAlertSet)
                            Case EnumDatabaseOprState.添加
                                RaiseEvent PointsAlertSetTableAddEvent(sender, e, mmlAlertSet)
                        End Select

                        My.Application.Log.WriteEntry(String.Format("{0},{1}", mmlAlertSet.Name, System.Enum.GetName(GetType(EnumDatabaseOprState), mmlAlertSet.OprState)))
                    Next
                    ' An alert-set row is identified by four values, so the key array is {Vsn,
                    ' PtSn, AlertSN, OprState} for @p0 to @p3. Two rows that differ only in
                    ' alertSn are deleted separately.
                    deleteCount = DeleteReadRows(sqlConn, "delete from dbo.pointsAlertSetTmp where vsn=@p0 and ptsn=@p1 and alertSn=@p2 and oprState=@p3", mmlAlertSetList.Select(Function(m) New Object() {m.Vsn, m.PtSn, m.AlertSN, CInt(m.OprState)}))


                End If
            End If
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format(" TableInsertEvent Delete PointAlertSetTmp:{0},mmlAlertSetList.Count:{1}", deleteCount, If(mmlAlertSetList Is Nothing, 0, mmlAlertSetList.Count)))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "infoPointsAlertSetTableChange_TableInsertEvent")
        End Try
    End Sub
    ''' <summary>
    ''' Handles roadTableChange. It reads dbo.ROADTmp as MMLine objects, where sn carries RoadSn,
    ''' raises the road events per row, then deletes by RoadSn and oprState.
    ''' </summary>
    Private Sub roadTableChange_TableInsertEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlConn As System.Data.SqlClient.SqlConnection) Handles roadTableChange.TableChangeEvent
        Try
            Dim roadList As List(Of Mapx.MMLine) = Me.mapxManager.CmdGetLnListOldFromRoadTmp(sqlConn)
            Dim deleteCount As Integer = 0

            If roadList IsNot Nothing Then
                If roadList.Count > 0 Then
                    For Each road As Mapx.MMLine In roadList
                        Select Case road.DbOprState
                            Case EnumDatabaseOprState.更新
                                RaiseEvent roadTableUpdateEvent(sender, e, road)
                            Case EnumDatabaseOprState.删除
                                RaiseEvent roadTableDeleteEvent(sender, e, road)
                            Case EnumDatabaseOprState.添加
                                RaiseEvent roadTableAddEvent(sender, e, road)
                        End Select

                        My.Application.Log.WriteEntry(String.Format("{0},{1}", road.infoName, System.Enum.GetName(GetType(EnumDatabaseOprState), road.DbOprState)))
                    Next
                    ' m.sn fills @p0, which is compared with RoadSn. The key is the same shape as
                    ' for points and zones because all three are read into MMLine.
                    deleteCount = DeleteReadRows(sqlConn, "delete from dbo.ROADTmp where RoadSn=@p0 and oprState=@p1", roadList.Select(Function(m) New Object() {m.sn, CInt(m.DbOprState)}))
                End If
            End If
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("TableInsertEvent Delete RoadAlertSetTmp:{0},roadList.Count:{1}", deleteCount, If(roadList Is Nothing, 0, roadList.Count)))
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "roadTableChange_TableInsertEvent")
        End Try
    End Sub
    ''' <summary>
    ''' Handles roadAlertSetTableChange. It reads dbo.RoadAlertSetTmp into the same
    ''' ClassZoneAlertSet type used for point and zone alert sets.
    ''' </summary>
    Private Sub roadAlertSetTableChange_TableInsertEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlConn As System.Data.SqlClient.SqlConnection) Handles roadAlertSetTableChange.TableChangeEvent
        ' Declared outside the Try but only used inside it, where it is set to 0 before the list
        ' is checked.
        Dim deleteCount As Integer
        Try
            Dim roadAlertSetList As List(Of ClassZoneAlertSet) = Me.mapxManager.GetRoadAlertSetTmpListOld(sqlConn)

            deleteCount = 0
            If roadAlertSetList IsNot Nothing Then
                If roadAlertSetList.Count > 0 Then
                    For Each road As ClassZoneAlertSet In roadAlertSetList
                        ' The same three-way dispatch as the other handlers: 更新, 删除 and 添加 map to
                        ' Update, Delete and Add.
                        Select Case road.OprState
                            Case EnumDatabaseOprState.更新
                                RaiseEvent roadAlertSetTableUpdateEvent(sender, e, road)
                            Case EnumDatabaseOprState.删除
                                RaiseEvent roadAlertSetTableDeleteEvent(sender, e, road)
                            Case EnumDatabaseOprState.添加
                                RaiseEvent roadAlertSetTableAddEvent(sender, e, road)
                        End Select

                        My.Application.Log.WriteEntry(String.Format("{0},{1}", road.Name, System.Enum.GetName(GetType(EnumDatabaseOprState), road.OprState)))
                    Next
                    ' The RoadSn parameter is filled from PtSn, the same ClassZoneAlertSet
                    ' property that carries ptsn for point alert sets. The read therefore has to
                    ' place the road serial there for the delete to match.
                    deleteCount = DeleteReadRows(sqlConn, "delete from dbo.RoadAlertSetTmp where Vsn=@p0 and RoadSn=@p1 and alertSn=@p2 and oprState=@p3", roadAlertSetList.Select(Function(m) New Object() {m.Vsn, m.PtSn, m.AlertSN, CInt(m.OprState)}))
                End If
            End If
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("TableInsertEvent Delete RoadAlertSetTmp:{0},roadAlertSetList.Count:{1}", deleteCount, If(roadAlertSetList Is Nothing, 0, roadAlertSetList.Count)))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "roadAlertSetTableChange_TableInsertEvent")
        End Try
    End Sub
    ''' <summary>
    ''' Handles vehicleTableChange. Unlike the other handlers, it raises a single event carrying the
    ''' whole list and writes no per-row log entries.
    ''' </summary>
    Private Sub vehicleTableChange_TableChanged(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlConn As System.Data.SqlClient.SqlConnection) Handles vehicleTableChange.TableChangeEvent
        Try
            ' Reads dbo.VehicleTmp through viManager with the notification's connection.
            Dim vehicleList As List(Of ClassVehicleInfo) = Me.viManager.GetVehicleInfoTmpListFromDB(sqlConn)
            Dim deleteCount As Integer = 0
            If vehicleList IsNot Nothing Then
                If vehicleList.Count > 0 Then
                    ' Subscribers receive every pending vehicle row at once and must read each
                    ' item's OprState themselves. An exception from a subscriber skips the delete,
                    ' so the whole batch is read again on the next notification.
                    RaiseEvent vehicleTableChanged(sender, e, vehicleList)
                    ' The key array {Vsn, OprState} fills @p0, compared with VehicleSN, and @p1.
                    deleteCount = DeleteReadRows(sqlConn, "delete from dbo.VehicleTmp where VehicleSN=@p0 and oprState=@p1", vehicleList.Select(Function(m) New Object() {m.Vsn, CInt(m.OprState)}))
                End If
            End If
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("DeleteVehicleInfoTmp:{0},vehicleList.Count:{1}", deleteCount, If(vehicleList Is Nothing, 0, vehicleList.Count)))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "vehicleTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Handles tangCiSetTableChange. It reads dbo.TangCiSetTmp and dispatches each row by its
    ''' oprState.
    ''' </summary>
    Private Sub tangCiSetTableChange_TableChanged(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlConn As System.Data.SqlClient.SqlConnection) Handles tangCiSetTableChange.TableChangeEvent
        Dim count As Integer = 0
        Try
            Dim tangCiSetList As List(Of ClassTangCiSet) = Me.tangCiSetManager.GetListFromTmp(sqlConn)
            count = 0
            If tangCiSetList IsNot Nothing Then
                If tangCiSetList.Count > 0 Then
                    For Each tangCiSet As ClassTangCiSet In tangCiSetList
                        ' Here 更新 raises tangCiSetTableModifyEvent. This is the one set whose
                        ' update event is not named Update.
                        Select Case tangCiSet.oprState
                            Case EnumDatabaseOprState.更新
                                RaiseEvent tangCiSetTableModifyEvent(sender, e, tangCiSet)
                            Case EnumDatabaseOprState.删除
                                RaiseEvent tangCiSetTableDeleteEvent(sender, e, tangCiSet)
                            Case EnumDatabaseOprState.添加
                                RaiseEvent tangCiSetTableAddEvent(sender, e, tangCiSet)
                        End Select
                        ' The row is logged through its ToString rather than a name property.
                        My.Application.Log.WriteEntry(String.Format("tangCiSetChange,{0},{1}", tangCiSet.ToString, System.Enum.GetName(GetType(EnumDatabaseOprState), tangCiSet.oprState)))
                    Next
                    ' The delete key is {tcSN, oprState}, matching the tcSN and oprState columns
                    ' of the registered query.
                    count = DeleteReadRows(sqlConn, "delete from dbo.TangCiSetTmp where tcSN=@p0 and oprState=@p1", tangCiSetList.Select(Function(m) New Object() {m.tcSN, CInt(m.oprState)}))
                End If
            End If
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format(" tangCiSetTableChange_TableChanged Delete ZoneAlertSetTmp:{0},tangCiSetList.Count:{1}", count, If(tangCiSetList Is Nothing, 0, tangCiSetList.Count)))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "tangCiSetTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Handles zoneAlertSetTableChange. It reads dbo.ZoneAlertSetTmp as ClassZoneAlertSet rows and
    ''' follows the same raise, log and delete sequence as the other alert-set handlers.
    ''' </summary>
    Private Sub zoneAlertSetTableChange_TableInsertEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlConn As System.Data.SqlClient.SqlConnection) Handles zoneAlertSetTableChange.TableChangeEvent
        Try
            Dim mmlZoneAlertSetList As List(Of ClassZoneAlertSet) = Me.mapxManager.GetZoneAlertSetListTmpOld(sqlConn)


            Dim deleteCount As Integer = 0
            If mmlZoneAlertSetList IsNot Nothing Then
                If mmlZoneAlertSetList.Count > 0 Then
                    For Each mmlZoneAlertSet As ClassZoneAlertSet In mmlZoneAlertSetList
                        Select Case mmlZoneAlertSet.OprState
                            Case EnumDatabaseOprState.更新
                                RaiseEvent zoneAlertSetTableUpdateEvent(sender, e, mmlZoneAlertSet)
                            Case EnumDatabaseOprState.删除
                                RaiseEvent zoneAlertSetTableDeleteEvent(sender, e, mmlZoneAlertSet)
                            Case EnumDatabaseOprState.添加
                                RaiseEvent zoneAlertSetTableAddEvent(sender, e, mmlZoneAlertSet)
                        End Select
                        My.Application.Log.WriteEntry(String.Format("{0},{1}", mmlZoneAlertSet.Name, System.Enum.GetName(GetType(EnumDatabaseOprState), mmlZoneAlertSet.OprState)))
                    Next
                    ' ZoneSn (@p1) is filled from PtSn, the same property that carries the road
                    ' serial for road alert sets, so one class holds the serial for all three
                    ' alert-set kinds.
                    deleteCount = DeleteReadRows(sqlConn, "delete from dbo.ZoneAlertSetTmp where VSN=@p0 and ZoneSn=@p1 and alertSn=@p2 and oprState=@p3", mmlZoneAlertSetList.Select(Function(m) New Object() {m.Vsn, m.PtSn, m.AlertSN, CInt(m.OprState)}))
                End If
            End If
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format(" zoneAlertSetTableChange_TableInsertEvent Delete ZoneAlertSetTmp:{0},zoneAlertSetList.Count:{1}", deleteCount, If(mmlZoneAlertSetList Is Nothing, 0, mmlZoneAlertSetList.Count)))
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "zoneAlertSetTableChange_TableInsertEvent")
        End Try
    End Sub

    ''' <summary>
    ''' Handles zoneTableChange. It reads dbo.ZoneTmp as MMLine objects, raises the zone events per
    ''' row, and deletes by ZoneSN and oprState.
    ''' </summary>
    Private Sub zoneTableChange_TableInsertEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlConn As System.Data.SqlClient.SqlConnection) Handles zoneTableChange.TableChangeEvent
        Try
            ' Declared inside the Try, so the count is only available to the summary line below.
            Dim count As Integer = 0
            Dim zoneList As List(Of Mapx.MMLine) = Me.mapxManager.CmdGetZoneListOldFromZoneTmp(sqlConn)
            If zoneList IsNot Nothing Then
                If zoneList.Count > 0 Then
                    For Each zone As Mapx.MMLine In zoneList

                        Select Case zone.DbOprState
                            Case EnumDatabaseOprState.更新
                                RaiseEvent zoneTableUpdateEvent(sender, e, zone)
                            Case EnumDatabaseOprState.删除
                                RaiseEvent zoneTableDeleteEvent(sender, e, zone)
                            Case EnumDatabaseOprState.添加
                                RaiseEvent zoneTableAddEvent(sender, e, zone)
                        End Select
                        My.Application.Log.WriteEntry(String.Format("{0},{1}", zone.infoName, System.Enum.GetName(GetType(EnumDatabaseOprState), zone.DbOprState)))
                    Next
                    ' The key is {sn, oprState}, compared with ZoneSN and oprState.
                    count = DeleteReadRows(sqlConn, "delete from dbo.ZoneTmp where ZoneSN=@p0 and oprState=@p1", zoneList.Select(Function(m) New Object() {m.sn, CInt(m.DbOprState)}))
                End If
            End If
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("TableInsertEvent CmdDeleteZoneListOldFromZoneTmp:{0},zoneList.Count:{1}", count, If(zoneList Is Nothing, 0, zoneList.Count)))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "zoneTableChange_TableInsertEvent")
        End Try
    End Sub
    ''' <summary>
    ''' Handles roadOrdersTableChange. It reads dbo.roadOrdersTmp through roadOrdersManager, raises
    ''' one event per row, and then deletes the rows it read.
    ''' </summary>
    Private Sub roadOrdersTableChange_TableChangeEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles roadOrdersTableChange.TableChangeEvent
        Dim count As Integer
        Try
            Dim croList As List(Of ClassRoadOrders) = Me.roadOrdersManager.GetListFromTmp(sqlConn)

            count = 0
            If croList IsNot Nothing Then
                If croList.Count > 0 Then
                    For Each cro As ClassRoadOrders In croList
                        Select Case cro.oprState
                            Case EnumDatabaseOprState.更新
                                RaiseEvent roadOrdersTableUpdateEvent(sender, e, cro)
                            Case EnumDatabaseOprState.删除
                                RaiseEvent roadOrdersTableDeleteEvent(sender, e, cro)
                            Case EnumDatabaseOprState.添加
                                ' Add rows raise roadOrdersTablAddEvent; subscribers must attach
                                ' to that exact name.
                                RaiseEvent roadOrdersTablAddEvent(sender, e, cro)
                        End Select
                        My.Application.Log.WriteEntry(String.Format("{0},{1}", cro.orderName, System.Enum.GetName(GetType(EnumDatabaseOprState), cro.oprState)))
                    Next

                    ' Only rows matching the {orderSn, oprState} pairs read above are removed, so
                    ' rows written after the read remain in roadOrdersTmp.
                    count = DeleteReadRows(sqlConn, "delete from dbo.roadOrdersTmp where orderSn=@p0 and oprState=@p1", croList.Select(Function(m) New Object() {m.orderSn, CInt(m.oprState)}))
                End If
            End If
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("roadOrdersTableChange_TableChangeEvent TruncateTmp:{0},croList.Count:{1}", count, If(croList Is Nothing, 0, croList.Count)))
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "roadOrdersTableChange_TableChangeEvent")
        End Try
    End Sub

    Public Event userinfoTableChanged(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs)
    ''' <summary>
    ''' The one event carrying a list: each vehicle row read in a notification arrives together in a
    ''' single call.
    ''' </summary>
    Public Event vehicleTableChanged(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal vehicleList As List(Of ClassVehicleInfo))

    ''' <summary>
    ''' sender and e are forwarded unchanged from the sub-monitor's TableChangeEvent, so subscribers
    ''' can inspect the SqlNotificationEventArgs of the notification that caused the read.
    ''' </summary>
    Public Event PointsTableAddEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal mml As Mapx.MMLine)
    Public Event PointsTableUpdateEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal mml As Mapx.MMLine)
    Public Event PointsTableDeleteEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal mml As Mapx.MMLine)

    ''' <summary>
    ''' Point, road and zone alert-set events all carry ClassZoneAlertSet. Which group raised the
    ''' event is the only indication of which kind of alert set it holds.
    ''' </summary>
    Public Event PointsAlertSetTableAddEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal mmlAlertSet As ClassZoneAlertSet)
    Public Event PointsAlertSetTableUpdateEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal mmlAlertSet As ClassZoneAlertSet)
    Public Event PointsAlertSetTableDeleteEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal mmlAlertSet As ClassZoneAlertSet)

    ''' <summary>
    ''' Road events carry MMLine, the same type as the point and zone events.
    ''' </summary>
    Public Event roadTableAddEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal road As Mapx.MMLine)
    Public Event roadTableUpdateEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal road As Mapx.MMLine)
    Public Event roadTableDeleteEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal road As Mapx.MMLine)

    Public Event roadAlertSetTableAddEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal roadAlertSet As ClassZoneAlertSet)
    Public Event roadAlertSetTableUpdateEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal roadAlertSet As ClassZoneAlertSet)
    Public Event roadAlertSetTableDeleteEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal roadAlertSet As ClassZoneAlertSet)

    ''' <summary>
    ''' Raised from tangCiSetTableChange_TableChanged. Update rows arrive through
    ''' tangCiSetTableModifyEvent.
    ''' </summary>
    Public Event tangCiSetTableAddEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal tcs As ClassTangCiSet)
    Public Event tangCiSetTableDeleteEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal tcs As ClassTangCiSet)
    Public Event tangCiSetTableModifyEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal tcs As ClassTangCiSet)

    ''' <summary>
    ''' Zone events carry MMLine, read from dbo.ZoneTmp.
    ''' </summary>
    Public Event zoneTableAddEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal zone As Mapx.MMLine)
    Public Event zoneTableUpdateEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal zone As Mapx.MMLine)
    Public Event zoneTableDeleteEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal zone As Mapx.MMLine)

    ''' <summary>
    ''' Raised per row from dbo.ZoneAlertSetTmp, in the order the manager returned the rows.
    ''' </summary>
    Public Event zoneAlertSetTableAddEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal zoneAlertSet As ClassZoneAlertSet)
    Public Event zoneAlertSetTableUpdateEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal zoneAlertSet As ClassZoneAlertSet)
    Public Event zoneAlertSetTableDeleteEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal zoneAlertSet As ClassZoneAlertSet)

    ''' <summary>
    ''' Raised from roadOrdersTableChange_TableChangeEvent, one event per roadOrdersTmp row.
    ''' </summary>
    Public Event roadOrdersTablAddEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal ros As ClassRoadOrders)
    Public Event roadOrdersTableDeleteEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal ros As ClassRoadOrders)
    Public Event roadOrdersTableUpdateEvent(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal ros As ClassRoadOrders)


End Class
