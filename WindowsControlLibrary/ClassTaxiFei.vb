''' <summary>
''' Carries one row of the TaxiFei table, plus the vehicle number joined in from Vehicle, as plain
''' read/write properties with no validation. ClassTaxiFeiManager builds instances from reader rows
''' and turns them into INSERT and UPDATE text, and ClassTaxiFeiRecord extends the type with extra
''' columns.
''' </summary>
Public Class ClassTaxiFei

    Private ackCountValue As Integer
    Public Property ackCount() As Integer
        Get
            Return ackCountValue
        End Get
        Set(ByVal value As Integer)
            ackCountValue = value
        End Set
    End Property
    Private vnoValue As String
    Public Property vno() As String
        Get
            Return vnoValue
        End Get
        Set(ByVal value As String)
            vnoValue = value
        End Set
    End Property

    Private tidValue As String
    Public Property tid() As String
        Get
            Return tidValue
        End Get
        Set(ByVal value As String)
            tidValue = value
        End Set
    End Property
    Private companyIdValue As String
    Public Property companyId() As String
        Get
            Return companyIdValue
        End Get
        Set(ByVal value As String)
            companyIdValue = value
        End Set
    End Property
    Private yuEValue As Double
    Public Property yuE() As Double
        Get
            Return yuEValue
        End Get
        Set(ByVal value As Double)
            yuEValue = value
        End Set
    End Property
    Private operateUserValue As String
    Public Property operateUser() As String
        Get
            Return operateUserValue
        End Get
        Set(ByVal value As String)
            operateUserValue = value
        End Set
    End Property
    ''' <summary>
    ''' Set when the object is constructed, so a new instance holds its creation time rather than
    ''' Date.MinValue. The manager's Insert and Update write the current time instead of this value.
    ''' </summary>
    Private oprDateValue As Date = Now
    Public Property oprDate() As Date
        Get
            Return oprDateValue
        End Get
        Set(ByVal value As Date)
            oprDateValue = value
        End Set
    End Property
    Private oprIpValue As String
    Public Property oprIp() As String
        Get
            Return oprIpValue
        End Get
        Set(ByVal value As String)
            oprIpValue = value
        End Set
    End Property

    ''' <summary>
    ''' Fields are comma-joined in a fixed order and vno is left out. The &amp; operator renders yuE
    ''' and oprDate in the current culture, so their text depends on the machine's regional
    ''' settings.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return .companyId & "," & .yuE & "," & .operateUser & "," & .oprDate & "," & .oprIp & "," & .tid & "," & .ackCount
        End With


    End Function
End Class
