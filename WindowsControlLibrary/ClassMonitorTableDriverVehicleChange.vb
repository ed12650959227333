''' <summary>
''' Watches dbo.DriverVehicleTmp through SqlDependency, raises driverVehicleTableChanged with the
''' rows it finds, then deletes those rows from the table.
''' </summary>
Public Class ClassMonitorTableDriverVehicleChange
    Implements IDisposable
    ''' <summary>
    ''' Set once the dependency listener has been stopped, so a repeated Dispose call does not call
    ''' SqlDependency.Stop again.
    ''' </summary>
    Private disposedValue As Boolean
    Private dbStrValue As String
    Public Property DbStr() As String
        Get
            Return dbStrValue
        End Get
        Set(ByVal value As String)
            dbStrValue = value
        End Set
    End Property


    ''' <summary>
    ''' Stop runs only when disposing is True; with False nothing is stopped, but the flag is still
    ''' set, so a later Dispose(True) will not stop the listener either.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                SqlClient.SqlDependency.Stop(DbStr)
            End If
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Handles on driverVehicleTableChange_TableChanged routes this object's TableChangeEvent
    ''' there; the field initializer runs before the constructor body, so Register below has an
    ''' instance to call.
    ''' </summary>
    Private WithEvents driverVehicleTableChange As New ClassSubMonitorTableChange("driverVehicleTableChange")
    Private isWriteLog As Boolean
    Public Sub New(ByVal sqlConnection As SqlClient.SqlConnection, _
                   ByVal dbStr As String, _
                   ByVal isWriteLog As Boolean)
        MyBase.New()
        ' Created before the Try, so the change handler still has a manager even when registration
        ' fails.
        driverManager = New ClassDriverManager
        Try

            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            ' Stop then Start resets the SqlDependency listener for this connection string; Start
            ' has to come before Register, or no notifications are delivered.
            SqlClient.SqlDependency.Stop(DbStr)
            SqlClient.SqlDependency.Start(DbStr)
            Dim sqlStr As String = ""


            ' Query notifications need explicit column names and a two-part table name, so this
            ' cannot be SELECT *.
            sqlStr = "SELECT     DriverID, VehicleSN, oprState FROM dbo.DriverVehicleTmp"
            driverVehicleTableChange.Register(sqlStr, sqlConnection, dbStr)

        Catch ex As Exception
            ' A failure is only logged; the object is still constructed, but
            ' driverVehicleTableChanged will not be raised unless registration succeeded.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMonitorTableChange_New")
        End Try
    End Sub
    Public Event driverVehicleTableChanged(ByVal sender As Object, ByVal e As SqlClient.SqlNotificationEventArgs, ByVal driverVehicleList As List(Of ClassDriverVehicle))
    Private driverManager As ClassDriverManager

    Private Sub driverVehicleTableChange_TableChanged(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlConn As System.Data.SqlClient.SqlConnection) Handles driverVehicleTableChange.TableChangeEvent
        Try
            Dim tmpDvList As List(Of ClassDriverVehicle) = driverManager.GetDriverVehicleListFromTmp(sqlConn)
            Dim truncCount As Integer = 0
            ' The event is raised before the delete. If a handler throws, the delete is
            ' skipped and the rows stay for the next notification. Only the rows read are
            ' deleted, so rows written meanwhile stay for the next notification too.
            If tmpDvList IsNot Nothing AndAlso tmpDvList.Count > 0 Then
                RaiseEvent driverVehicleTableChanged(sender, e, tmpDvList)
                truncCount = DeleteReadRows(sqlConn, "delete from dbo.DriverVehicleTmp where DriverID=@p0 and VehicleSN=@p1 and oprState=@p2", tmpDvList.Select(Function(dv) New Object() {dv.DriverID, dv.vehiclesn, CInt(dv.OprState)}))
            End If
            If isWriteLog Then
                ' The row count is logged even when nothing was read, giving 0 when the list is
                ' Nothing.
                My.Application.Log.WriteEntry(String.Format("Delete driverVehicleTmp :{0},tmpDvList.Count:{1}", truncCount, If(tmpDvList Is Nothing, 0, tmpDvList.Count)))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "driverVehicleTableChange_TableChanged")
        End Try
    End Sub
End Class
