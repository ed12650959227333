''' <summary>
''' 配置信息对象。对应于配置文件中的内容。
''' </summary>
Public Class GateCfg
    Property appCommAddr As String
    Property AppCommPort As Integer
    Property AppDbValue As String
    Property AppTransMitServerIP As String
    Property AppTransMitServerPort As Integer
    ''' <summary>
    ''' Unlike the other port properties this one is a String, so callers must convert it before
    ''' using it as a number.
    ''' </summary>
    Property appLocalListenPort As String
    Property AppDatabaseAddr As String
    Property AppDatabaseUsername As String
    Property AppDatabasePwd As String
    Property AppDatabasePort As Integer
End Class
