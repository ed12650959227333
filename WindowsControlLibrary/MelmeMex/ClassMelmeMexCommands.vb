' Holds one command record as plain properties: what was sent to which terminals and with what
' parameters, the result that came back, and who sent it from where.
' ClassMelmeMexCommandsDBManager fills instances from database rows and passes them to its insert
' procedure. Any property a caller leaves alone is written with the defaults set here.
Imports System
Imports System.Windows.Forms

Namespace MelmeMex
''' <summary>
''' One command record, read from MelmeMexCommands or its staging table. Property names match the
''' column names used by the database manager.
''' </summary>
Public Class ClassMelmeMexCommands
    Private successValue As Boolean
    Private snValue As Integer
    Private cmdValue As EnumMelmeMexDownloadMsgID
    Private tidListValue As String
    Private paraValue As String
    Private paraBytesValue As Byte()
    Private sendTimeValue As DateTime = Now
    Private resultValue As String
    Private resultBytesValue As Byte()
    Private resultTimeValue As DateTime = Now
    Private accessUserNameValue As String
    Private accessIPValue As String
    Private oprStateValue As EnumDatabaseOprState

    ''' <summary>
    ''' Every string starts as an empty string and both byte arrays start as zero-length arrays
    ''' (ReDim to upper bound -1). This way no field is Nothing when Insert adds them as parameters
    ''' or ToString joins them. Cmd and OprState get fixed default members.
    ''' </summary>
    Public Sub New()
        With Me
            .accessIP = ""
            .accessUserName = ""
            .Cmd = EnumMelmeMexDownloadMsgID.查询设备参数
            .OprState = EnumDatabaseOprState.更新
            .para = ""
            ReDim .paraBytes(-1)
            .result = ""
            ReDim .resultBytes(-1)
            .resultTime = Now
            .sendTime = Now
            .tidList = ""
        End With
    End Sub


    ''' <summary>
    ''' GetClassFromReader never sets this, so loaded records keep False.
    ''' </summary>
    Public Property success() As Boolean
        Get
            Return Me.successValue
        End Get
        Set(ByVal value As Boolean)
            Me.successValue = value
        End Set
    End Property

    ''' <summary>
    ''' Row key used by GetLastClassBySn and UpdateResult; GetClassFromReader fills it from the sn
    ''' column.
    ''' </summary>
    Public Property sn() As Integer
        Get
            Return Me.snValue
        End Get
        Set(ByVal value As Integer)
            Me.snValue = value
        End Set
    End Property

    Public Property Cmd() As EnumMelmeMexDownloadMsgID
        Get
            Return Me.cmdValue
        End Get
        Set(ByVal value As EnumMelmeMexDownloadMsgID)
            Me.cmdValue = value
        End Set
    End Property

    ''' <summary>
    ''' GetLastClassByCmdTid compares this text exactly with its tid argument.
    ''' </summary>
    Public Property tidList() As String
        Get
            Return Me.tidListValue
        End Get
        Set(ByVal value As String)
            Me.tidListValue = value
        End Set
    End Property

    Public Property para() As String
        Get
            Return Me.paraValue
        End Get
        Set(ByVal value As String)
            Me.paraValue = value
        End Set
    End Property

    Public Property paraBytes() As Byte()
        Get
            Return Me.paraBytesValue
        End Get
        Set(ByVal value As Byte())
            Me.paraBytesValue = value
        End Set
    End Property

    ''' <summary>
    ''' GetLastClassByCmdTid only finds records whose stored sendTime lies within the minute before
    ''' its call.
    ''' </summary>
    Public Property sendTime() As DateTime
        Get
            Return Me.sendTimeValue
        End Get
        Set(ByVal value As DateTime)
            Me.sendTimeValue = value
        End Set
    End Property

    Public Property result() As String
        Get
            Return Me.resultValue
        End Get
        Set(ByVal value As String)
            Me.resultValue = value
        End Set
    End Property

    Public Property resultBytes() As Byte()
        Get
            Return Me.resultBytesValue
        End Get
        Set(ByVal value As Byte())
            Me.resultBytesValue = value
        End Set
    End Property

    Public Property resultTime() As DateTime
        Get
            Return Me.resultTimeValue
        End Get
        Set(ByVal value As DateTime)
            Me.resultTimeValue = value
        End Set
    End Property

    Public Property accessUserName() As String
        Get
            Return Me.accessUserNameValue
        End Get
        Set(ByVal value As String)
            Me.accessUserNameValue = value
        End Set
    End Property

    Public Property accessIP() As String
        Get
            Return Me.accessIPValue
        End Get
        Set(ByVal value As String)
            Me.accessIPValue = value
        End Set
    End Property

    ''' <summary>
    ''' GetClassFromReader reads this only for staging-table rows, so records from MelmeMexCommands
    ''' keep the constructor's default.
    ''' </summary>
    Public Property OprState() As EnumDatabaseOprState
        Get
            Return Me.oprStateValue
        End Get
        Set(ByVal value As EnumDatabaseOprState)
            Me.oprStateValue = value
        End Set
    End Property

    ''' <summary>
    ''' Joins the fields with commas in a fixed order. Cmd and OprState appear as their numeric
    ''' values, and both byte arrays are left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return "" & .accessIP & "," & .accessUserName & "," & .Cmd & "," & .OprState & "," & .para & "," & .result & "," & .resultTime & "," & .sendTime & "," & .sn & "," & .success & "," & .tidList
        End With
    End Function

End Class


End Namespace
