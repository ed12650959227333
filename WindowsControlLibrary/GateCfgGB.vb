''' <summary>
''' 国标网关配置信息对象，由 UserControlGateGB 在确认修改时生成并随 ValueChanged 传出。
''' </summary>
Public Class GateCfgGB
    ''' <summary>
    ''' These are auto-implemented properties with no checks, so any value set is kept as given,
    ''' including empty strings and zero ports.
    ''' </summary>
    Property appCommAddr As String
    Property AppCommPort As Integer
    Property appDbAddr As String
    Property appLocalListenPort As Integer
    Property AppTransMitServerIP As String
    Property AppTransMitServerPort As Integer
    Property appDatabaseServerAddr As String
    Property appDatabaseServerPass As String
    Property appDatabaseServerPort As Integer
    Property appDatabaseServerUsername As String
End Class
