' Holds one transit-account record in memory as plain properties over private backing fields. The
' phones value is kept as one comma-separated string, and PhoneList is rebuilt from it whenever
' phones is assigned. The constructor fills all five string properties with empty strings, the
' type with 项目中转库 and the date with the current time. A fresh instance therefore reaches the
' manager's Trim-based parameter code without null strings.
Imports System.Data.SqlClient

Namespace ZenriRen

''' <summary>
''' One row of the ZenrirenTransitAccount table. The phones string is the stored form, and PhoneList
''' is derived from it each time phones is set.
''' </summary>
Public Class ClassZenrirenTransitAccount

#Region "  Field Defines  "
    Private snValue As Integer
    Private tagValue As String
    Private carrierNameValue As String
    Private projectNameValue, accountValue, phonesValue As String
    ''' <summary>
    ''' Owned by the instance and handed out directly by PhoneList, so a caller that changes the
    ''' returned list changes this one. Only the phones setter resets it.
    ''' </summary>
    Private phoneListValue As New List(Of String)
    Private accountTypeValue As Mapx.EnumMapxZoneType
    Private createDateValue As DateTime


#End Region

#Region "  Property Defines  "

    ''' <summary>
    ''' Omits tag and carrierName, and shows phones as the raw stored string.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return String.Format("account:{0}, accountType:{1}, createDate:{2}, phones:{3}, projectName:{4}, sn:{5}",
        .account, .accountType, .createDate, .phones, .projectName, .sn)
        End With
    End Function

    Public Sub New()
        Me.account = ""
        Me.accountType = Mapx.EnumMapxZoneType.项目中转库
        Me.createDate = Now
        Me.phones = ""
        Me.projectName = ""
        Me.carrierName = ""
        Me.tag = ""
    End Sub

    Public Property sn As Integer
        Get
            Return snValue
        End Get
        Set(value As Integer)
            snValue = value
        End Set
    End Property

    Public Property tag As String
        Get
            Return tagValue
        End Get
        Set(value As String)
            tagValue = value
        End Set
    End Property

    Public Property carrierName As String
        Get
            Return carrierNameValue
        End Get
        Set(value As String)
            carrierNameValue = value
        End Set
    End Property

    Public Property projectName As String
        Get
            Return projectNameValue
        End Get
        Set(value As String)
            projectNameValue = value
        End Set
    End Property

    Public Property account As String
        Get
            Return accountValue
        End Get
        Set(value As String)
            accountValue = value
        End Set
    End Property
    Public Property phones As String
        Get
            Return phonesValue
        End Get
        Set(value As String)
            ' The raw value is stored untrimmed; only the parsed list uses the trimmed copy.
            ' Assigning Nothing stores Nothing but leaves the previous list in place.
            phonesValue = value
            If value IsNot Nothing Then
                phoneListValue.Clear()
                value = Trim(value)
                ' Splits on commas only, without trimming each piece, and drops empty pieces: "
                ' 11,,22 " gives "11" and "22", while "11, 22" gives "11" and " 22".
                Dim ps() = value.Split(",")
                For Each onePhone In ps
                    If onePhone.Length > 0 Then
                        phoneListValue.Add(onePhone)
                    End If
                Next
            End If
        End Set
    End Property

    Public ReadOnly Property PhoneList As List(Of String)
        Get
            Return phoneListValue
        End Get
    End Property

    Public Property accountType As Mapx.EnumMapxZoneType
        Get
            Return accountTypeValue
        End Get
        Set(value As Mapx.EnumMapxZoneType)
            accountTypeValue = value
        End Set
    End Property
    Public Property createDate As DateTime
        Get
            Return createDateValue
        End Get
        Set(value As DateTime)
            createDateValue = value
        End Set
    End Property

#End Region

End Class

End Namespace
