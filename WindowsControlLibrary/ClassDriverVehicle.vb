''' <summary>
''' 车辆-司机,一个车辆对应多个司机
''' </summary>
Public Class ClassDriverVehicle
    ''' <summary>
    ''' 操作状态
    ''' </summary>
    Public Property OprState As EnumDatabaseOprState
    ''' <summary>
    ''' 车辆编号
    ''' </summary>
    Public Property vehiclesn As Integer
    ''' <summary>
    ''' 司机编号
    ''' </summary>
    Public Property DriverID As Integer
End Class
