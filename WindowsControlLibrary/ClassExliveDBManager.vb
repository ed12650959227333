''' <summary>
''' Keeps two in-memory caches filled from SQL Server: drivers joined to their vehicles, and
''' vehicles of one type. Init loads drivers and then vehicles while isInitOk is False, so no events
''' are raised. After that, every timer tick re-reads the vehicles and raises vehicleInfoAdd for new
''' terminals or vehicleInfoChange for altered ones. The constructor starts the timer at once, so a
''' reload can run before Init. Any such reload fills the cache silently. Cached entries are only
''' added or replaced, never removed.
''' </summary>
Public Class ClassExliveDBManager
    ''' <summary>
    ''' Keyed by the trimmed GPRS号码 column (TId). It also serves as the lock that InitVehicleInfo
    ''' holds while reloading.
    ''' </summary>
    Private vehicleList As New SortedDictionary(Of String, ClassVehicleInfo)
    ''' <summary>
    ''' Keyed by plate number, so each plate keeps one driver.
    ''' </summary>
    Private driverList As New SortedDictionary(Of String, ClassDriver)
    Private dataBaseConStr As String = String.Empty
    Public Function GetVehicleInfo(ByVal tid As String) As ClassVehicleInfo
        If vehicleList.ContainsKey(tid) Then
            Return vehicleList.Item(tid)
        Else
            Return Nothing
        End If
    End Function
    Public Function GetDriverInfo(ByVal vehicleNo As String) As ClassDriver
        If driverList.ContainsKey(vehicleNo) Then
            Return driverList.Item(vehicleNo)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns the dictionary instance itself, so the caller sees later reloads happen in place.
    ''' </summary>
    Public Function GetVehicleList() As SortedDictionary(Of String, ClassVehicleInfo)
        Return vehicleList
    End Function
    Public Function GetDriverList() As SortedDictionary(Of String, ClassDriver)
        Return driverList
    End Function
    ''' <summary>
    ''' 支持的车辆类型定义
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum EnumExliveCarColor
        其他 = 10
        黑色 = 11
        红色 = 12
        绿色 = 13
        黄色 = 14
        兰色 = 15
        银色 = 16
        白色 = 17
        灰色 = 18
        橙色 = 10000
    End Enum
    ''' <summary>
    ''' The member values match the VehicleTypeID column, and GetVehicleInfoFromReader maps a stored
    ''' number back to its member name.
    ''' </summary>
    Public Enum EnumExliveCarType
        无 = 0
        其他 = 1
        出租车 = 2
        小轿车 = 3
        大型客车 = 4
        中型客车 = 5
        小型客车 = 6
        运钞车 = 7
        大型货车 = 8
        中型货车 = 9
        小型货车 = 10
        货柜车 = 11
        冷藏车 = 12
        混凝土搅拌车 = 13
        工程机械 = 14
        混凝土搅拌车_小 = 15
        小轿车ACC = 16
        出租车计价器_拍照 = 17
        商砼车正反转_油耗 = 18
        货车ACC_油耗 = 19
        翻斗车 = 20
        货运装卸 = 21
        汽车ACC = 22
        省际客运班车 = 23
        市际客运班车 = 24
        县际客运班车 = 25
        旅游客运车辆 = 26
        危险货物运输车辆 = 27
        半挂牵引车 = 28
        重型载货汽车 = 29
        救援车 = 30
    End Enum
    Public Event vehicleInfoChange(ByVal sender As Object, ByVal vi As ClassVehicleInfo)
    Public Event vehicleInfoAdd(ByVal sender As Object, ByVal vi As ClassVehicleInfo)
    Private WithEvents checkTimer As New Timers.Timer
    ''' <summary>
    ''' Turns True only after Init has finished both loads. Until then, vehicle reloads raise no add
    ''' or change events.
    ''' </summary>
    Private isInitOk As Boolean = False
    ''' <summary>
    ''' checkTime is the reload period in milliseconds. For example, 60000 re-reads the vehicles
    ''' every minute.
    ''' </summary>
    Public Sub New(ByVal dbStr As String, ByVal checkTime As Integer)
        dataBaseConStr = dbStr
        With checkTimer
            .Interval = checkTime
            .Start()
        End With
    End Sub
    Public Sub Init()
        isInitOk = False
        InitDriver()
        InitVehicleInfo()
        isInitOk = True
    End Sub
    Public Sub InitDriver()
        Try
            Using con As New SqlClient.SqlConnection(dataBaseConStr)
                con.Open()
                Dim cmdText As String = "SELECT Driver.姓名, Driver.身份证, Driver.性别, Driver.座机号码, Driver.手机号码, Driver.ID as driverid, Driver.createtime, Driver.email, Vehicle.车牌号码, Vehicle.GPRS号码, Vehicle.ID AS vehicleid FROM  Driver INNER JOIN  Vehicle ON Driver.ID = Vehicle.DriverID"
                Using r As SqlClient.SqlDataReader = SqlGetReader(con, cmdText, "InitDriver")
                    While r.Read
                        Dim d As ClassDriver = GetDriverInfoFromReader(r)
                        If d IsNot Nothing Then
                            ' When the join returns several rows for one plate, the row read last
                            ' wins.
                            If driverList.ContainsKey(d.VehicleNo) = False Then
                                driverList.Add(d.VehicleNo, d)
                            Else
                                driverList.Item(d.VehicleNo) = d
                            End If
                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitDriver")
        End Try
    End Sub
    Public Function GetDriverFromDBByVehicleNo(ByVal vehicleNo As String) As ClassDriver
        Try
            Using con As New SqlClient.SqlConnection(dataBaseConStr)
                con.Open()
                Dim cmdText As String = "SELECT Driver.姓名, Driver.身份证, Driver.性别, Driver.座机号码, Driver.手机号码, Driver.ID as driverid, Driver.createtime, Driver.email, Vehicle.车牌号码, Vehicle.GPRS号码, Vehicle.ID AS vehicleid FROM  Driver INNER JOIN  Vehicle ON Driver.ID = Vehicle.DriverID " _
                + "where Vehicle.车牌号码=@vehicleNo"
                Using cmd As New SqlClient.SqlCommand(cmdText, con)
                    ' A Nothing plate is sent as an empty string, so the parameter always has a
                    ' value.
                    cmd.Parameters.AddWithValue("@vehicleNo", If(vehicleNo, String.Empty))
                    Using r As SqlClient.SqlDataReader = cmd.ExecuteReader()
                        ' Only the first matching row is turned into a driver. The function
                        ' returns Nothing when no row matches or the query fails.
                        While r.Read
                            Return GetDriverInfoFromReader(r)
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitDriver")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing if any column conversion throws. Both callers check for that case and skip
    ''' the row.
    ''' </summary>
    Public Function GetDriverInfoFromReader(ByVal r As SqlClient.SqlDataReader) As ClassDriver
        Try
            Dim tmpInfo As New ClassDriver
            With tmpInfo
                .VehicleNo = isStrDbNullReturnEmpty(r, "车牌号码")
                ' The two IDs are converted with CInt directly, so a null ID throws and the whole
                ' row yields Nothing. The text columns instead go through isStrDbNullReturnEmpty.
                .VehicleSN = CInt(r.Item("VehicleID"))
                .DriverAddress = ""
                .DriverCardId = isStrDbNullReturnEmpty(r, "身份证")
                .DriverICCard = ""
                .DriverID = CInt(r.Item("DriverID"))
                .DriverMobileTelephone = isStrDbNullReturnEmpty(r, "手机号码")
                .DriverName = isStrDbNullReturnEmpty(r, "姓名")
                .DriverPhone = isStrDbNullReturnEmpty(r, "座机号码")
                ' The gender column is stored in Other. Address and IC card have no column in the
                ' query and are set to empty strings.
                .Other = isStrDbNullReturnEmpty(r, "性别")

            End With
            Return tmpInfo
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverInfoFromReader")
        End Try
        Return Nothing
    End Function
    Public Sub InitVehicleInfo()
        Try
            ' The lock is held for the whole query and for any event handlers raised inside it.
            ' This keeps a timer reload and an explicit Init call from updating the cache at the
            ' same time.
            SyncLock vehicleList
            Using con As New SqlClient.SqlConnection(dataBaseConStr)
                con.Open()
                ' Only vehicles whose VehicleTypeID equals this member's value, 28, are loaded.
                Dim vehicleTypeID As Integer = EnumExliveCarType.半挂牵引车
                Dim cmdText As String = "select * from vehicle where VehicleTypeID=" & vehicleTypeID
                Using r As SqlClient.SqlDataReader = SqlGetReader(con, cmdText, "InitVehicleInfo")
                    While r.Read
                        Dim vi As ClassVehicleInfo = GetVehicleInfoFromReader(r)
                        If vi IsNot Nothing Then
                            If vehicleList.ContainsKey(vi.TId) = False Then
                                If isInitOk = False Then
                                    vehicleList.Add(vi.TId, vi)
                                Else
                                    vehicleList.Add(vi.TId, vi)
                                    RaiseEvent vehicleInfoAdd(vi, vi)
                                End If
                            Else
                                ' Before Init completes, an existing entry is overwritten without
                                ' comparison. After that, it is replaced only when Equal reports a
                                ' difference, and each replacement raises vehicleInfoChange and
                                ' writes a log entry.
                                Dim vi_old As ClassVehicleInfo = vehicleList.Item(vi.TId)
                                If isInitOk = False Then
                                    vehicleList.Item(vi.TId) = vi
                                Else
                                    If vi_old.Equal(vi) = False Then
                                        vehicleList.Item(vi.TId) = vi
                                        RaiseEvent vehicleInfoChange(vi, vi)
                                        My.Application.Log.WriteEntry(String.Format("发现资料改变：tid:{0},vno:{1},time:{2}", vi.TId, vi.VehicleNO, Now))
                                    End If
                                End If
                            End If
                        End If
                    End While
                End Using
            End Using
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitVehicleInfo")
        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing when any field is null or fails to convert, because CDate, CBool and CDec
    ''' throw on DBNull.
    ''' </summary>
    Public Function GetVehicleInfoFromReader(ByVal r As SqlClient.SqlDataReader) As ClassVehicleInfo
        Try
            Dim tmpInfo As New ClassVehicleInfo
            With tmpInfo
                .VehicleNO = Trim(CStr(r.Item("车牌号码")))
                .SimNo = Trim(CStr((r.Item("车机号码"))))
                .TId = Trim(CStr(r.Item("GPRS号码")))
                .RegisterTime = CDate(r.Item("createtime"))
                .VehicleEnableState = CBool(r.Item("isenable"))
                .endSerVerTime = CDate(r.Item("overduetime"))
                .fullCostOil = CDec(r.Item("oilbox"))
                ' Maps the stored number to the enum member's name. For example, ColorID 12 gives
                ' 红色 and VehicleTypeID 28 gives 半挂牵引车.
                .CarColor = System.Enum.GetName(GetType(EnumExliveCarColor), r.Item("ColorID"))
                .CarModel = System.Enum.GetName(GetType(EnumExliveCarType), r.Item("VehicleTypeID"))
                .Vsn = CInt(r.Item("ID"))

            End With
            Return tmpInfo
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Runs every checkTime milliseconds, repeating until the timer is stopped.
    ''' </summary>
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            InitVehicleInfo()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "checkTimer_Elapsed")
        End Try
    End Sub
End Class
