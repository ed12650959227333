''' <summary>
''' Serializable record of one organization: its code, name, contact person and phone, plus the
''' upper organization's code and centersn. The properties are plain get/set wrappers over the
''' private fields with the same stem, and hold no checks. ToString packs all six values into one
''' comma-separated line of text.
''' </summary>
<Serializable()>
Public Class ClassOrgInfo
    Private centersnValue As Integer
    Private upOrgCodeValue As Integer
    Private phoneValue As String
    Private contactManValue As String
    Private orgNameValue As String
    Private orgCodeValue As Integer
    ''' <summary>
    ''' 上级
    ''' </summary>
    ''' <remarks></remarks>
    Public Property centersn() As Integer
        Get
            Return centersnValue
        End Get
        Set(ByVal value As Integer)
            centersnValue = value
        End Set
    End Property
    ''' <summary>
    ''' 上组织机构编码
    ''' </summary>
    ''' <remarks></remarks>
    Public Property upOrgCode() As Integer
        Get
            Return upOrgCodeValue
        End Get
        Set(ByVal value As Integer)
            upOrgCodeValue = value
        End Set
    End Property
    Public Property phone() As String
        Get
            Return phoneValue
        End Get
        Set(ByVal value As String)
            phoneValue = value
        End Set
    End Property
    Public Property contactMan() As String
        Get
            Return contactManValue
        End Get
        Set(ByVal value As String)
            contactManValue = value
        End Set
    End Property
    Public Property orgName() As String
        Get
            Return orgNameValue
        End Get
        Set(ByVal value As String)
            orgNameValue = value
        End Set
    End Property
    Public Property orgCode() As Integer
        Get
            Return orgCodeValue
        End Get
        Set(ByVal value As Integer)
            orgCodeValue = value
        End Set
    End Property
    ''' <summary>
    ''' 用于节点的Text属性
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        With Me
            ' Values are joined in the order contactMan, orgCode, orgName, phone, upOrgCode,
            ' centersn, with no escaping. A string left as Nothing becomes empty under &, so if
            ' only orgCode is 7 the result is ",7,,,0,0". A comma inside a name or phone adds an
            ' extra separator.
            Return .contactMan & "," & .orgCode & "," & .orgName & "," & .phone & "," & .upOrgCode & "," & .centersn
        End With
    End Function
End Class
