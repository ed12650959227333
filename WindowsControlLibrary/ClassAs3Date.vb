' Carries one moment as separate local and UTC calendar fields, so it can be serialized through
' DataContract members. FromDate fills the local fields from the given DateTime and the UTC fields
' from its ToUniversalTime conversion. ToDate rebuilds a DateTime from the local
' year-through-second fields only, so milliseconds and every UTC field are ignored on the way
' back. dayUTC, day, timezoneOffset and time are never set by FromDate and stay 0 unless assigned
' from outside.
Imports System
Imports System.Runtime.Serialization
Imports Newtonsoft.Json


''' <summary>
''' Only the DataMember-marked properties are serialized; the private backing fields carry no
''' attributes, so the contract member names come from the properties.
''' </summary>
<DataContract> Public Class ClassAs3Date

    ' Fields
    Private dayUTCValue As Byte
    Private dayValue As Byte
    Private timezoneOffsetValue As Short
    ''' <summary>
    ''' Never filled by FromDate or read by ToDate; it holds whatever a caller or deserializer puts
    ''' in.
    ''' </summary>
    Private timeValue As Long
    Private dateValue As Byte
    Private monthValue As Byte
    ''' <summary>
    ''' Kept as Integer while fullYearUTCValue is Short; DateTime years stop at 9999, so both widths
    ''' hold every year FromDate can produce.
    ''' </summary>
    Private fullYearValue As Integer
    Private millisecondsUTCValue As Short
    Private secondsUTCValue As Byte
    Private minutesUTCValue As Byte
    Private hoursUTCValue As Byte
    Private dateUTCValue As Byte
    Private monthUTCValue As Byte
    Private fullYearUTCValue As Short
    Private millisecondsValue As Short
    Private secondsValue As Byte
    Private minutesValue As Byte
    Private hoursValue As Byte

    ' Properties
    <DataMember()> Public Property dayUTC() As Byte
        Get
            Return Me.dayUTCValue
        End Get
        Set(ByVal value As Byte)
            Me.dayUTCValue = value
        End Set
    End Property

    <DataMember()> Public Property day() As Byte
        Get
            Return Me.dayValue
        End Get
        Set(ByVal value As Byte)
            Me.dayValue = value
        End Set
    End Property

    ''' <summary>
    ''' FromDate does not compute an offset, so this stays 0 unless set explicitly.
    ''' </summary>
    <DataMember()> Public Property timezoneOffset() As Short
        Get
            Return Me.timezoneOffsetValue
        End Get
        Set(ByVal value As Short)
            Me.timezoneOffsetValue = value
        End Set
    End Property

    <DataMember()> Public Property time() As Long
        Get
            Return Me.timeValue
        End Get
        Set(ByVal value As Long)
            Me.timeValue = value
        End Set
    End Property

    <DataMember()> Public Property millisecondsUTC() As Short
        Get
            Return Me.millisecondsUTCValue
        End Get
        Set(ByVal value As Short)
            Me.millisecondsUTCValue = value
        End Set
    End Property

    <DataMember()> Public Property secondsUTC() As Byte
        Get
            Return Me.secondsUTCValue
        End Get
        Set(ByVal value As Byte)
            Me.secondsUTCValue = value
        End Set
    End Property

    <DataMember()> Public Property minutesUTC() As Byte
        Get
            Return Me.minutesUTCValue
        End Get
        Set(ByVal value As Byte)
            Me.minutesUTCValue = value
        End Set
    End Property

    <DataMember()> Public Property hoursUTC() As Byte
        Get
            Return Me.hoursUTCValue
        End Get
        Set(ByVal value As Byte)
            Me.hoursUTCValue = value
        End Set
    End Property

    <DataMember()> Public Property dateUTC() As Byte
        Get
            Return Me.dateUTCValue
        End Get
        Set(ByVal value As Byte)
            Me.dateUTCValue = value
        End Set
    End Property

    <DataMember()> Public Property monthUTC() As Byte
        Get
            Return Me.monthUTCValue
        End Get
        Set(ByVal value As Byte)
            Me.monthUTCValue = value
        End Set
    End Property

    <DataMember()> Public Property fullYearUTC() As Short
        Get
            Return Me.fullYearUTCValue
        End Get
        Set(ByVal value As Short)
            Me.fullYearUTCValue = value
        End Set
    End Property

    <DataMember()> Public Property milliseconds() As Short
        Get
            Return Me.millisecondsValue
        End Get
        Set(ByVal value As Short)
            Me.millisecondsValue = value
        End Set
    End Property

    <DataMember()> Public Property seconds() As Byte
        Get
            Return Me.secondsValue
        End Get
        Set(ByVal value As Byte)
            Me.secondsValue = value
        End Set
    End Property

    <DataMember()> Public Property minutes() As Byte
        Get
            Return Me.minutesValue
        End Get
        Set(ByVal value As Byte)
            Me.minutesValue = value
        End Set
    End Property

    <DataMember()> Public Property hours() As Byte
        Get
            Return Me.hoursValue
        End Get
        Set(ByVal value As Byte)
            Me.hoursValue = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized under the member name date, while the VB property carries an underscore because
    ''' Date is a VB keyword.
    ''' </summary>
    <DataMember(Name:="date")> Public Property _date() As Byte
        Get
            Return Me.dateValue
        End Get
        Set(ByVal value As Byte)
            Me.dateValue = value
        End Set
    End Property

    <DataMember()> Public Property month() As Byte
        Get
            Return Me.monthValue
        End Get
        Set(ByVal value As Byte)
            Me.monthValue = value
        End Set
    End Property

    <DataMember()> Public Property fullYear() As Integer
        Get
            Return Me.fullYearValue
        End Get
        Set(ByVal value As Integer)
            Me.fullYearValue = value
        End Set
    End Property

    ''' <summary>
    ''' The only constructor, so every instance built in code starts fully populated from d.
    ''' </summary>
    Public Sub New(ByVal d As DateTime)

        Me.FromDate(d)

    End Sub

    ''' <summary>
    ''' The narrowing conversions cannot overflow, since month, day, hour, minute and second fit in
    ''' a Byte and milliseconds (at most 999) fit in a Short.
    ''' </summary>
    Public Sub FromDate(ByVal d As DateTime)
        With Me
            .fullYear = d.Year
            .month = CByte(d.Month)
            ._date = CByte(d.Day)
            .hours = CByte(d.Hour)
            .minutes = CByte(d.Minute)
            .seconds = CByte(d.Second)
            .milliseconds = CShort(d.Millisecond)

            ' The UTC parts are taken from d converted to universal time.
            Dim u As DateTime = d.ToUniversalTime()
            ' ToUniversalTime treats a d of Unspecified kind as local time and leaves a Utc-kind d
            ' unchanged. For example, 02:30 local on day 1 at offset +08:00 yields hoursUTC 18
            ' with dateUTC on the previous day, which may also roll back monthUTC and fullYearUTC.
            .fullYearUTC = CShort(u.Year)
            .monthUTC = CByte(u.Month)
            .dateUTC = CByte(u.Day)
            .hoursUTC = CByte(u.Hour)
            .minutesUTC = CByte(u.Minute)
            .secondsUTC = CByte(u.Second)
            .millisecondsUTC = CShort(u.Millisecond)
        End With
    End Sub

    ''' <summary>
    ''' Throws ArgumentOutOfRangeException when the local fields do not form a valid date, such as
    ''' month 0 on an instance deserialized without that member. The result has Unspecified kind.
    ''' </summary>
    Public Function ToDate() As DateTime
        With Me
            ' milliseconds is not passed, so a stored value of 750 is lost and the result falls on
            ' the whole second.
            Return New DateTime(.fullYear, .month, ._date, .hours, .minutes, .seconds)
        End With
    End Function

End Class
