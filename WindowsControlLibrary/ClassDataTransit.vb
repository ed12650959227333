' Holds one transit target's settings as plain properties: an enable flag, a tid list kept both as
' one string and as a list, a remote ip and port, a user name and an sn number. Each property only
' reads and writes its backing field, with no checks or conversion.
Imports System.Runtime.Serialization.Formatters.Binary
Imports Newtonsoft.Json

Public Class ClassDataTransit

    Private isEnableValue As Boolean
    Private tidListValue As String
    Private tidListArrValue As List(Of String) = New List(Of String)
    Private portValue As Integer
    Private ipValue As String
    Private userNameValue As String
    Private snValue As Integer

    ''' <summary>
    ''' Strings start as empty rather than Nothing, so callers can compare or concatenate them at
    ''' once; port and sn stay 0 and isEnable stays False.
    ''' </summary>
    Public Sub New()
        With Me
            .ip = ""
            .tidList = ""
            .userName = ""
        End With
    End Sub

    Public Property isEnable As Boolean
        Get
            Return isEnableValue
        End Get
        Set(value As Boolean)
            isEnableValue = value
        End Set
    End Property

    Public Property tidList As String
        Get
            Return tidListValue
        End Get
        Set(value As String)
            tidListValue = value
        End Set
    End Property

    ''' <summary>
    ''' Marked so serializers that honour IgnoreDataMember skip it; the list starts empty, but the
    ''' setter accepts Nothing.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()>
    Public Property tidListArr As List(Of String)
        Get
            Return tidListArrValue
        End Get
        Set(value As List(Of String))
            tidListArrValue = value
        End Set
    End Property

    Public Property port As Integer
        Get
            Return portValue
        End Get
        Set(value As Integer)
            portValue = value
        End Set
    End Property

    Public Property ip As String
        Get
            Return ipValue
        End Get
        Set(value As String)
            ipValue = value
        End Set
    End Property

    Public Property userName As String
        Get
            Return userNameValue
        End Get
        Set(value As String)
            userNameValue = value
        End Set
    End Property

    Public Property sn As Integer
        Get
            Return snValue
        End Get
        Set(value As Integer)
            snValue = value
        End Set
    End Property
End Class
