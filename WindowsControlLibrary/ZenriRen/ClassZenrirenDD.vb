' Holds one dispatcher row of the ZenrirenDD table in property-backed fields.
' ClassZenrirenDDManager fills it from a data reader and caches it by its trimmed login name.
Namespace ZenriRen
''' <summary>
''' One row of table ZenrirenDD. Lookups use the login name.
''' </summary>
Public Class ClassZenrirenDD
    ''' <summary>
    ''' A new item has sn -1, the current time as createDate and an empty login name.
    ''' GetClassFromReader rejects rows whose name trims to empty, so an empty name never becomes a
    ''' cache key.
    ''' </summary>
    Public Sub New()
        Me.createDateValue = New DateTime()
        Me.snValue = -1
        Me.createDateValue = Now
        Me.DISPATCHER_LONGIN_NAMEValue = ""
    End Sub

    Private DISPATCHER_TYPEValue As EnumZenriRenDispatcher_type
    ''' <summary>
    ''' 调度类型
    ''' </summary>
    Public Property DISPATCHER_TYPE() As EnumZenriRenDispatcher_type
        Set(ByVal value As EnumZenriRenDispatcher_type)
            Me.DISPATCHER_TYPEValue = value
        End Set
        Get
            Return Me.DISPATCHER_TYPEValue
        End Get
    End Property
    ''' <summary>
    ''' sn is the value that Update uses to find the row in its WHERE clause.
    ''' </summary>
    Private snValue As Integer
    ''' <summary>
    ''' 序列号
    ''' </summary>
    Public Property sn() As Integer
        Set(ByVal value As Integer)
            Me.snValue = value
        End Set
        Get
            Return Me.snValue
        End Get
    End Property
    Private createDateValue As Date
    ''' <summary>
    ''' 创建日期
    ''' </summary>
    Public Property createDate() As Date
        Set(ByVal value As Date)
            Me.createDateValue = value
        End Set
        Get
            Return Me.createDateValue
        End Get
    End Property
    Private DISPATCHER_LONGIN_NAMEValue as string
    ''' <summary>
    ''' 调度员姓名
    ''' </summary>
    Public Property DISPATCHER_LONGIN_NAME() As String
        Set(ByVal value As String)
            Me.DISPATCHER_LONGIN_NAMEValue = value
        End Set
        Get
            Return Me.DISPATCHER_LONGIN_NAMEValue
        End Get
    End Property

End Class
End Namespace
