''' <summary>
''' Holds client credentials, remote server, database and comm endpoint settings as plain
''' auto-properties without validation, so unset strings stay Nothing and unset ports stay 0.
''' </summary>
Public Class CommCfg
  Public Property ClientPass As String

  Public Property ClientID As String

  Public Property RemoteServerIP As String

  Public Property TransMitserverTcp2() As Integer

  Public Property RemoteServerPort() As Integer

  Public Property DBAddr As String

    Public Property DBUsername As String

    Public Property DBPort() As Integer

    Public Property CommPort() As Integer

    Public Property CommAddr() As String

    Public Property DBPass() As String

End Class
