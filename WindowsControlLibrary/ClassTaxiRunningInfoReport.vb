''' <summary>
''' One day's summary for one vehicle. The totals and pingJiaRate are stored values that nothing
''' here computes from triList, so whoever fills the report must keep them consistent. With no
''' trips, triList is an empty list rather than Nothing and every total is 0.
''' </summary>
Public Class ClassTaxiRunningInfoReport
    ''' <summary>
    ''' 某天的接单情况
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property triList As New List(Of ClassTaxiRunningInfo)

    ''' <summary>
    ''' 统计日期
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ackDate As String = ""
    ''' <summary>
    ''' 五星评价率
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property pingJiaRate As Decimal = 0
    ''' <summary>
    ''' 已完成的总费用
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property totalFei As Decimal = 0
    ''' <summary>
    ''' 已完成的总距离
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property totalDistance As Decimal = 0
    ''' <summary>
    ''' 已完成的总订单数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property totalAckOrderCount As Integer = 0
    ''' <summary>
    ''' 车牌号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property vehicleNo As String = ""
End Class
