Namespace ZenriRen
''' <summary>
''' 月报表: 合同(项目、机型、叶片型号、数量)加上当月四类部件(机舱turbin、叶轮rotor、发电机motor、叶片blade)的计划、发运、到货数量。
''' 对应表 ZenriRenMonthReport, 读出时与 ZenriRenContract 联合。
''' </summary>
Public Class ClassZenriRenMonthReport
    Inherits ClassZenriRenContract
    '主键
    Public Property MonthSn As Integer
    ''' <summary>
    ''' 月报表所属月份
    ''' </summary>
    Public Property monthReportDate As String = ""

    '到货计划
    Public Property turbinArrPlan As Integer
    ''' <summary>
    ''' Rotor, motor and blade arrival plans mirror turbinArrPlan; these Integer properties have no
    ''' initializer, so each stays 0 until set, unlike monthReportDate, which starts as an empty
    ''' string.
    ''' </summary>
    Public Property rotorArrPlan As Integer
    Public Property motorArrPlan As Integer
    Public Property bladeArrPlan As Integer
    '本月发运计划
    Public Property turbinPlanInCurMth As Integer
    ''' <summary>
    ''' Every group below repeats the same four components in this order: turbin, rotor, motor,
    ''' blade.
    ''' </summary>
    Public Property rotorPlanInCurMth As Integer
    Public Property motorPlanInCurMth As Integer
    Public Property bladePlanInCurMth As Integer
    '本月前已发运
    Public Property turbinBefCurMth As Integer
    ''' <summary>
    ''' Shipped-before-month counts for the other three components, matching turbinBefCurMth.
    ''' </summary>
    Public Property rotorBefCurMth As Integer
    Public Property motorBefCurMth As Integer
    Public Property bladeBefCurMth As Integer
    '本月前已到货
    Public Property turbinArrBefCurMth As Integer
    ''' <summary>
    ''' Arrived-before-month counts; nothing in this class ties them to the shipped counts above.
    ''' </summary>
    Public Property rotorArrBefCurMth As Integer
    Public Property motorArrBefCurMth As Integer
    Public Property bladeArrBefCurMth As Integer
    '本月发运
    Public Property turbinInCurMth As Integer
    ''' <summary>
    ''' Shipments within the month named by monthReportDate.
    ''' </summary>
    Public Property rotorInCurMth As Integer
    Public Property motorInCurMth As Integer
    Public Property bladeInCurMth As Integer
    '本月到货
    Public Property turbinArrCurMth As Integer
    ''' <summary>
    ''' Arrivals within that month complete each component's six figures.
    ''' </summary>
    Public Property rotorArrCurMth As Integer
    Public Property motorArrCurMth As Integer
    Public Property bladeArrCurMth As Integer
End Class
End Namespace
