''' <summary>
''' 出租车行驶状态信息
''' </summary>
''' <remarks></remarks>
Public Class ClassTaxiRunningInfo
    '行驶完成后，更新此信息
    ''' <summary>
    ''' 乘客电话
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property passengerPhone As String = ""
    ''' <summary>
    ''' 乘客姓名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property passengerName As String = ""
    ''' <summary>
    ''' 司机名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property driverName As String = ""
    ''' <summary>
    ''' 本地索引
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property sn As Integer
    ''' <summary>
    ''' 出租司机终端编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property terminalID As String = ""
    ''' <summary>
    ''' 上车地点的经度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property startLng As Decimal
    ''' <summary>
    ''' 上车地点的纬度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property startLat As Decimal
    ''' <summary>
    ''' 下车地点的经度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property endLng As Decimal
    ''' <summary>
    ''' 下车地点的纬度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property endLat As Decimal
    ''' <summary>
    ''' 营运证ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property yingYunID As UInt32
    ''' <summary>
    ''' 评价ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property pingJiaID As UInt32
    ''' <summary>
    ''' 评价
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property pingJia As EnumPingJiaQi
    ''' <summary>
    ''' 电召ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property dianZhaoID As UInt32
    ''' <summary>
    ''' 车牌号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property vehicleNo As String = ""
    ''' <summary>
    ''' 营运证
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property yingYunZheng As String = ""
    ''' <summary>
    ''' 职业证
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property zhiGeZheng As String = ""
    ''' <summary>
    ''' 乘车开始时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property beginDate As Date = Now
    ''' <summary>
    ''' 乘车结束时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property endDate As Date = Now
    ''' <summary>
    ''' 计程里程，函数计算
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property countDistance As Decimal
    ''' <summary>
    ''' 上下车点间空驶的距离,从服务器发回时，已经更新到此信息
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property loadOffDistance As Decimal
    ''' <summary>
    ''' 额外费用
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property extendFei As Decimal
    ''' <summary>
    ''' 在运营时的等待时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property weiTimeSecond As Integer
    ''' <summary>
    ''' 交易费
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property tradeFei As Decimal
    ''' <summary>
    ''' 当前汽油单价
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property currentCarNumber As Decimal
    ''' <summary>
    ''' 交易方式
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property tradeType As EnumTaxiPayMode
    ''' <summary>
    ''' Like beginDate and endDate, this defaults to the moment the object is constructed. A record
    ''' whose times were never set therefore reports its construction time rather than
    ''' Date.MinValue, and its trip duration reads as zero.
    ''' </summary>
    Public Property createDate As Date = Now
    ''' <summary>
    ''' 上车地点
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property startAddr As String = ""
    ''' <summary>
    ''' 下车地点
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property endAddr As String = ""
    ''' <summary>
    ''' Overrides Object.ToString because Visual Basic names are case-insensitive, so any logging
    ''' that formats the object gets this text. passengerPhone, passengerName and driverName are
    ''' left out, so they never appear in this output.
    ''' </summary>
    Public Overrides Function toString() As String
        With Me
            ' Each label's placeholder index must match its argument's position: 25 values, {0} to
            ' {24}. A new field needs both a label and an argument at the same index. An index
            ' with no argument throws FormatException when this line runs. Dates and decimals
            ' follow the current culture, and an enum prints as its member name, or as a number if
            ' the value has no named member.
            Return String.Format("beginDate:{0},countDistance:{1},createDate:{2},currentCarNumber:{3},dianZhaoID:{4},endAddr:{5},endDate:{6},endLat:{7},endLng:{8},extendFei:{9},loadOffDistance:{10},startLat:{11},startLng:{12},pingJia:{13},pingJiaID:{14},sn:{15},startAddr:{16},terminalID:{17},tradeFei:{18},tradeType:{19},vehicleNo:{20},weiTimeSecond:{21},yingYunID:{22},yingYunZheng:{23},zhiGeZheng:{24}", _
                                 .beginDate, .countDistance, .createDate, .currentCarNumber, .dianZhaoID, .endAddr, .endDate, .endLat, .endLng, .extendFei, .loadOffDistance, .startLat, .startLng, .pingJia, .pingJiaID, .sn, .startAddr, .terminalID, .tradeFei, .tradeType, .vehicleNo, .weiTimeSecond, .yingYunID, .yingYunZheng, .zhiGeZheng)
        End With
    End Function
End Class
