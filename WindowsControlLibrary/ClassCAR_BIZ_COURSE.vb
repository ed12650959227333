' Holds one step of a flow-driven business item: which flow node it sits at, who handles it and in
' which organization, when it was received and finished, its time limit, remaining days, state and
' level. FromExchange fills the node and handler fields from a ClassCAR_FLOW_EXCHANGE. ID, BIZ_ID,
' the times, SURPLUS_DAYS and STATE must be set separately by the caller. Every property is a
' plain field-backed get/set with no validation, so any value, including Nothing, is stored as
' given.
Imports System.Xml.Serialization
Imports Newtonsoft.Json

Public Class ClassCAR_BIZ_COURSE

    ''' <summary>
    ''' 获取办理信息
    ''' </summary>
    Public Sub FromExchange(e As ClassCAR_FLOW_EXCHANGE)
        With Me
            .FLOW_ID = e.FLOW_ID
            .FLOW_NODE_ID = e.FLOW_NODE_ID
            .FLOW_NODE_NAME = e.FLOW_NODE_NAME
            .FLOW_NODE_DESC = e.FLOW_NODE_DESC
            .USER_CODE = e.USER_CODE
            .USER_NAME = e.USER_NAME
            .ORG_CODE = e.ORG_CODE
            .ORG_NAME = e.ORG_NAME
            ' Only the limit is copied here; SURPLUS_DAYS is not derived from it by this class, so
            ' the two can disagree until a caller updates SURPLUS_DAYS.
            .LIMIT_TIME = e.LIMIT_TIME
            .NODE_LEVEL = e.NODE_LEVEL
        End With
    End Sub

    ''' <summary>
    ''' Starts as a new ClassCAR_BIZ_DONE, so reading done right after construction returns an
    ''' object rather than Nothing. The setter can still replace it with Nothing.
    ''' </summary>
    Private doneValue As New ClassCAR_BIZ_DONE
    Public Property done() As ClassCAR_BIZ_DONE
        Get
            Return doneValue
        End Get
        Set(ByVal value As ClassCAR_BIZ_DONE)
            doneValue = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer that is 0 until assigned; FromExchange does not set it.
    ''' </summary>
    Private IDValue As Integer
    Public Property ID() As Integer
        Get
            Return IDValue
        End Get
        Set(ByVal value As Integer)
            IDValue = value
        End Set
    End Property

    Private BIZ_IDValue As String
    Public Property BIZ_ID() As String
        Get
            Return BIZ_IDValue
        End Get
        Set(ByVal value As String)
            BIZ_IDValue = value
        End Set
    End Property

    Private FLOW_IDValue As String
    Public Property FLOW_ID() As String
        Get
            Return FLOW_IDValue
        End Get
        Set(ByVal value As String)
            FLOW_IDValue = value
        End Set
    End Property

    Private FLOW_NODE_IDValue As String
    Public Property FLOW_NODE_ID() As String
        Get
            Return FLOW_NODE_IDValue
        End Get
        Set(ByVal value As String)
            FLOW_NODE_IDValue = value
        End Set
    End Property

    Private FLOW_NODE_NAMEValue As String
    Public Property FLOW_NODE_NAME() As String
        Get
            Return FLOW_NODE_NAMEValue
        End Get
        Set(ByVal value As String)
            FLOW_NODE_NAMEValue = value
        End Set
    End Property

    Private FLOW_NODE_DESCValue As String
    Public Property FLOW_NODE_DESC() As String
        Get
            Return FLOW_NODE_DESCValue
        End Get
        Set(ByVal value As String)
            FLOW_NODE_DESCValue = value
        End Set
    End Property

    Private USER_CODEValue As String
    Public Property USER_CODE() As String
        Get
            Return USER_CODEValue
        End Get
        Set(ByVal value As String)
            USER_CODEValue = value
        End Set
    End Property

    Private USER_NAMEValue As String
    Public Property USER_NAME() As String
        Get
            Return USER_NAMEValue
        End Get
        Set(ByVal value As String)
            USER_NAMEValue = value
        End Set
    End Property

    Private ORG_CODEValue As String
    Public Property ORG_CODE() As String
        Get
            Return ORG_CODEValue
        End Get
        Set(ByVal value As String)
            ORG_CODEValue = value
        End Set
    End Property

    Private ORG_NAMEValue As String
    Public Property ORG_NAME() As String
        Get
            Return ORG_NAMEValue
        End Get
        Set(ByVal value As String)
            ORG_NAMEValue = value
        End Set
    End Property

    ''' <summary>
    ''' Receive and finish times are stored as text, so no date format or ordering between them is
    ''' checked here.
    ''' </summary>
    Private RECEIVE_TIMEValue As String
    Public Property RECEIVE_TIME() As String
        Get
            Return RECEIVE_TIMEValue
        End Get
        Set(ByVal value As String)
            RECEIVE_TIMEValue = value
        End Set
    End Property

    Private FINISH_TIMEValue As String
    Public Property FINISH_TIME() As String
        Get
            Return FINISH_TIMEValue
        End Get
        Set(ByVal value As String)
            FINISH_TIMEValue = value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from LIMIT_TIME; nothing in this class computes or updates it.
    ''' </summary>
    Private SURPLUS_DAYSValue As Integer
    Public Property SURPLUS_DAYS() As Integer
        Get
            Return SURPLUS_DAYSValue
        End Get
        Set(ByVal value As Integer)
            SURPLUS_DAYSValue = value
        End Set
    End Property

    Private LIMIT_TIMEValue As Integer
    Public Property LIMIT_TIME() As Integer
        Get
            Return LIMIT_TIMEValue
        End Get
        Set(ByVal value As Integer)
            LIMIT_TIMEValue = value
        End Set
    End Property

    ''' <summary>
    ''' Until assigned, this holds the enum member whose value is 0, because FromExchange never sets
    ''' it.
    ''' </summary>
    Private STATEValue As EnumCarBizCourseState
    Public Property STATE() As EnumCarBizCourseState
        Get
            Return STATEValue
        End Get
        Set(ByVal value As EnumCarBizCourseState)
            STATEValue = value
        End Set
    End Property

    ''' <summary>
    ''' Copied from the exchange object by FromExchange; otherwise 0 until assigned.
    ''' </summary>
    Private NODE_LEVELValue As Integer
    Public Property NODE_LEVEL() As Integer
        Get
            Return NODE_LEVELValue
        End Get
        Set(ByVal value As Integer)
            NODE_LEVELValue = value
        End Set
    End Property

End Class
