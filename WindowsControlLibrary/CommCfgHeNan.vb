''' <summary>
''' Plain container of connection settings with no logic of its own: client ID and password, remote
''' server address and port, a local port, database login fields, and a custom address and port.
''' </summary>
Public Class CommCfgHeNan
    Public Property ConnCode() As Integer
    Public Property ClientPass() As String
    Public Property ClientID() As String
    Public Property RemoteServerIP() As String '远程服务器的IP
    Public Property localServerPort() As Integer '本地服务器的端口
    Public Property RemoteServerPort() As Integer '远程服务器的端口
    Public Property DBAddr() As String
    Public Property DBUsername() As String
    Public Property DBPort() As Integer
    Public Property CommPort() As Integer  '自定义
    Public Property CommAddr() As String  '自定义
    Public Property DBPass() As String
End Class
