' Holds one ZenriRenProject row as plain properties and converts it to and from a ClassGroup. The
' manager's GetProjectFromReader fills every property from a reader, and ProjectStatus turns the
' status text into EnumZenriRenProjectStatus. ToGroup and FromGroup copy four fields each way,
' mapping region to GroupAddress and project_no to GroupPhone.
Namespace ZenriRen
Public Class ClassZenriRenProject

    Private snValue As Int32
    Public Property sn() As Int32
        Get
            Return snValue
        End Get
        Set(ByVal value As Int32)
            snValue = value
        End Set
    End Property

    Private project_noValue As String
    Public Property project_no() As String
        Get
            Return project_noValue
        End Get
        Set(ByVal value As String)
            project_noValue = value
        End Set
    End Property

    Private project_nameValue As String
    Public Property project_name() As String
        Get
            Return project_nameValue
        End Get
        Set(ByVal value As String)
            project_nameValue = value
        End Set
    End Property

    Private regionValue As String
    Public Property region() As String
        Get
            Return regionValue
        End Get
        Set(ByVal value As String)
            regionValue = value
        End Set
    End Property

    Private statusValue As String
    Public Property status() As String
        Get
            Return statusValue
        End Get
        Set(ByVal value As String)
            statusValue = value
        End Set
    End Property

    ''' <summary>
    ''' The empty status a new project starts with gives 最新项目. Otherwise Enum.Parse is
    ''' case-sensitive and throws for any text that is not a member name or a number.
    ''' </summary>
    Public Function ProjectStatus() As EnumZenriRenProjectStatus
        If Me.status = "" Then Return EnumZenriRenProjectStatus.最新项目
        Return System.Enum.Parse(GetType(EnumZenriRenProjectStatus), Me.status)
    End Function

    Private person_cn_charge_accountValue As String
    Public Property person_cn_charge_account() As String
        Get
            Return person_cn_charge_accountValue
        End Get
        Set(ByVal value As String)
            person_cn_charge_accountValue = value
        End Set
    End Property

    Private person_cn_charge_nameValue As String
    Public Property person_cn_charge_name() As String
        Get
            Return person_cn_charge_nameValue
        End Get
        Set(ByVal value As String)
            person_cn_charge_nameValue = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at the current time, and the constructor sets it to Now again, so a new project's
    ''' createTime is its construction time until a reader or caller overwrites it.
    ''' </summary>
    Private createTimeValue As DateTime = Now()

    Public Property createTime() As DateTime
        Get
            Return createTimeValue
        End Get
        Set(ByVal value As DateTime)
            createTimeValue = value
        End Set
    End Property

    ''' <summary>
    ''' Text properties start as empty strings rather than Nothing, so a new project's ProjectStatus
    ''' gives 最新项目 and ToGroup copies empty strings; sn stays 0.
    ''' </summary>
    Public Sub New()
        createTime = Now
        person_cn_charge_account = ""
        person_cn_charge_name = ""
        project_name = ""
        project_no = ""
        region = ""
        status = ""

    End Sub

    ''' <summary>
    ''' 将项目转换为群组
    ''' </summary>
    Public Function ToGroup(ByVal belongTo As Int32, ByVal isShare As Boolean) As ClassGroup
        ' belongto and IsShare come from the arguments; status, sn, createTime and
        ' person_cn_charge_name are not carried into the group.
        Dim groupinfo As New ClassGroup  'groupInfo
        With groupinfo
            .belongto = belongTo
            .GroupAddress = Me.region
            .GroupManager = Me.person_cn_charge_account
            .GroupName = Me.project_name
            .GroupPhone = Me.project_no
            .IsShare = isShare
        End With

        Return groupinfo
    End Function

    ''' <summary>
    ''' Reverses ToGroup for the four mapped fields only, leaving sn, status, createTime and
    ''' person_cn_charge_name unchanged. It ignores the group's belongto and IsShare and returns
    ''' True on every call.
    ''' </summary>
    Function FromGroup(ByVal gi As ClassGroup) As Boolean
        With Me
            .region = gi.GroupAddress
            .person_cn_charge_account = gi.GroupManager
            .project_name = gi.GroupName
            .project_no = gi.GroupPhone

        End With
        Return True
    End Function
End Class
End Namespace
