''' <summary>
''' Plain holder for one CAR_APPLY_FLOW row with no validation. The manager maps every column to one
''' property.
''' </summary>
Public Class ClassCAR_APPLY_FLOW

    Private FLOW_IDValue As String
    Private FLOW_NAMEValue As String
    Private LEADER_ORG_CODEValue As String
    Private LEADER_ORG_NAMEValue As String
    ''' <summary>
    ''' An unset limit stays 0, and Insert writes that 0 as the limit.
    ''' </summary>
    Private LIMIT_DAYSValue As Int32
    ''' <summary>
    ''' Kept as text in the form read back from the database. Insert ignores it and writes the current
    ''' time; Update keeps a stored time and writes the current time only where none is stored.
    ''' </summary>
    Private CREATE_TIMEValue As String
    Private DESCRIPTIONValue As String


    ''' <summary>
    '''-- Table:CAR_APPLY_FLOW
    '''-- [FLOW_ID]
    ''' </summary>
    Public Property FLOW_ID() As String
        Get
            Return Me.FLOW_IDValue
        End Get
        Set(ByVal Value As String)
            Me.FLOW_IDValue = Value
        End Set
    End Property

    ''' <summary>
    '''-- Table:CAR_APPLY_FLOW
    '''-- [FLOW_NAME]
    ''' </summary>
    Public Property FLOW_NAME() As String
        Get
            Return Me.FLOW_NAMEValue
        End Get
        Set(ByVal Value As String)
            Me.FLOW_NAMEValue = Value
        End Set
    End Property

    ''' <summary>
    '''-- Table:CAR_APPLY_FLOW
    '''-- [LEADER_ORG_CODE]
    ''' </summary>
    Public Property LEADER_ORG_CODE() As String
        Get
            Return Me.LEADER_ORG_CODEValue
        End Get
        Set(ByVal Value As String)
            Me.LEADER_ORG_CODEValue = Value
        End Set
    End Property

    ''' <summary>
    '''-- Table:CAR_APPLY_FLOW
    '''-- [LEADER_ORG_NAME]
    ''' </summary>
    Public Property LEADER_ORG_NAME() As String
        Get
            Return Me.LEADER_ORG_NAMEValue
        End Get
        Set(ByVal Value As String)
            Me.LEADER_ORG_NAMEValue = Value
        End Set
    End Property

    ''' <summary>
    '''-- Table:CAR_APPLY_FLOW
    '''-- [LIMIT_DAYS]
    ''' </summary>
    Public Property LIMIT_DAYS() As Int32
        Get
            Return Me.LIMIT_DAYSValue
        End Get
        Set(ByVal Value As Int32)
            Me.LIMIT_DAYSValue = Value
        End Set
    End Property

    ''' <summary>
    '''-- Table:CAR_APPLY_FLOW
    '''-- [CREATE_TIME]
    ''' </summary>
    Public Property CREATE_TIME() As String
        Get
            Return Me.CREATE_TIMEValue
        End Get
        Set(ByVal Value As String)
            Me.CREATE_TIMEValue = Value
        End Set
    End Property

    ''' <summary>
    '''-- Table:CAR_APPLY_FLOW
    '''-- [DESCRIPTION]
    ''' </summary>
    Public Property DESCRIPTION() As String
        Get
            Return Me.DESCRIPTIONValue
        End Get
        Set(ByVal Value As String)
            Me.DESCRIPTIONValue = Value
        End Set
    End Property

End Class
