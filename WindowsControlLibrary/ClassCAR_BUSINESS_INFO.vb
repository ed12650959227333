''' <summary>
''' Holds one car-use business record as plain in-memory values: applicant and user details with
''' contact numbers, enterprise and flow identifiers, passenger count, vehicle type, departure and
''' expected return times, range, and a state taken from EnumCarBusinessInfoState. Each property is
''' a bare get/set over its own private backing field, with no validation, conversion or change
''' notification, so a value reads back exactly as it was set. Only CarApplyFlow holds an object,
''' and it is created along with the record. Nothing here reads from or writes to a database.
''' </summary>
Public Class ClassCAR_BUSINESS_INFO

    '业务序列号
    Private BIZ_IDValue As String
    '申请主题
    Private APPLY_SUBJECTValue As String
    '企业名称
    Private ENTERPRISES_NAMEValue As String
    '申请时间
    Private APPLY_TIMEValue As String
    '流程编号
    Private FLOW_IDValue As String
    '业务名称
    Private FLOW_NAMEValue As String
    '申请人
    Private APPLY_NAMEValue As String
    '申报人联系电话
    Private APPLY_CONTACTSValue As String
    '用车人
    Private USE_NAMEValue As String
    '用车人联系电话
    Private USE_CONTACTSValue As String
    '同行人数
    Private TXRSValue As Integer
    '车辆类型
    Private CLLXValue As String
    '出车时间
    Private CCSJValue As String
    '预计返回时间
    Private YJFHSJValue As String
    '出车范围
    Private CCFWValue As String
    '外付导航
    Private WFDDValue As String
    '异常事宜
    Private YCSYValue As String
    '状态
    Private STATEValue As EnumCarBusinessInfoState

    ''' <summary>
    ''' Created with each instance, so CarApplyFlow starts as an empty ClassCAR_APPLY_FLOW rather
    ''' than Nothing. The setter can still replace it with another instance or with Nothing.
    ''' </summary>
    Private carApplyFlowValue As New ClassCAR_APPLY_FLOW

    Public Property BIZ_ID() As String
        Get
            Return BIZ_IDValue
        End Get
        Set(ByVal value As String)
            BIZ_IDValue = value
        End Set
    End Property
    Public Property APPLY_SUBJECT() As String
        Get
            Return APPLY_SUBJECTValue
        End Get
        Set(ByVal value As String)
            APPLY_SUBJECTValue = value
        End Set
    End Property
    Public Property ENTERPRISES_NAME() As String
        Get
            Return ENTERPRISES_NAMEValue
        End Get
        Set(ByVal value As String)
            ENTERPRISES_NAMEValue = value
        End Set
    End Property
    Public Property APPLY_TIME() As String
        Get
            Return APPLY_TIMEValue
        End Get
        Set(ByVal value As String)
            APPLY_TIMEValue = value
        End Set
    End Property
    Public Property FLOW_ID() As String
        Get
            Return FLOW_IDValue
        End Get
        Set(ByVal value As String)
            FLOW_IDValue = value
        End Set
    End Property
    Public Property FLOW_NAME() As String
        Get
            Return FLOW_NAMEValue
        End Get
        Set(ByVal value As String)
            FLOW_NAMEValue = value
        End Set
    End Property
    Public Property APPLY_NAME() As String
        Get
            Return APPLY_NAMEValue
        End Get
        Set(ByVal value As String)
            APPLY_NAMEValue = value
        End Set
    End Property
    Public Property APPLY_CONTACTS() As String
        Get
            Return APPLY_CONTACTSValue
        End Get
        Set(ByVal value As String)
            APPLY_CONTACTSValue = value
        End Set
    End Property
    Public Property USE_NAME() As String
        Get
            Return USE_NAMEValue
        End Get
        Set(ByVal value As String)
            USE_NAMEValue = value
        End Set
    End Property
    Public Property USE_CONTACTS() As String
        Get
            Return USE_CONTACTSValue
        End Get
        Set(ByVal value As String)
            USE_CONTACTSValue = value
        End Set
    End Property
    ''' <summary>
    ''' Integer, so an unset passenger count reads as 0 and cannot be told apart from a count of
    ''' zero.
    ''' </summary>
    Public Property TXRS() As Integer
        Get
            Return TXRSValue
        End Get
        Set(ByVal value As Integer)
            TXRSValue = value
        End Set
    End Property
    Public Property CLLX() As String
        Get
            Return CLLXValue
        End Get
        Set(ByVal value As String)
            CLLXValue = value
        End Set
    End Property
    ''' <summary>
    ''' Departure and expected return times are kept as strings exactly as given. Nothing here
    ''' parses them or checks their format, so ordering or comparing times is left to whoever reads
    ''' them.
    ''' </summary>
    Public Property CCSJ() As String
        Get
            Return CCSJValue
        End Get
        Set(ByVal value As String)
            CCSJValue = value
        End Set
    End Property
    Public Property YJFHSJ() As String
        Get
            Return YJFHSJValue
        End Get
        Set(ByVal value As String)
            YJFHSJValue = value
        End Set
    End Property
    Public Property CCFW() As String
        Get
            Return CCFWValue
        End Get
        Set(ByVal value As String)
            CCFWValue = value
        End Set
    End Property
    Public Property WFDD() As String
        Get
            Return WFDDValue
        End Get
        Set(ByVal value As String)
            WFDDValue = value
        End Set
    End Property
    Public Property YCSY() As String
        Get
            Return YCSYValue
        End Get
        Set(ByVal value As String)
            YCSYValue = value
        End Set
    End Property
    ''' <summary>
    ''' Until it is set, this holds the enum's zero value, because that is the default for an enum
    ''' field.
    ''' </summary>
    Public Property STATE() As EnumCarBusinessInfoState
        Get
            Return STATEValue
        End Get
        Set(ByVal value As EnumCarBusinessInfoState)
            STATEValue = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the held reference itself, so changes made through it reach this record's
    ''' flow object directly.
    ''' </summary>
    Public Property CarApplyFlow As ClassCAR_APPLY_FLOW
        Get
            Return carApplyFlowValue
        End Get
        Set(value As ClassCAR_APPLY_FLOW)
            carApplyFlowValue = value
        End Set
    End Property
End Class
