''' <summary>
''' Holds settings values as auto-implemented properties with no validation, so any property left
''' unset is Nothing for strings and zero for integers.
''' </summary>
Public Class CommCfgFuJian
    Public Property ClientPass As String
    Public Property ClientID As String
    Public Property TransmitServerIP As String
    Public Property TransMitserverTcp2 As Integer
    Public Property transmitServerTcp1 As Integer
    Public Property DBAddr As String
    Public Property DBUsername As String
    Public Property DBPort As Integer
    Public Property CommPort As Integer
    Public Property CommAddr As String
    Public Property DBPass As String
End Class
