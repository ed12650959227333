''' <summary>
''' 程序入口：启动时显示 My.Windows.MainWindow，其 Loaded 事件先弹出登录窗口。
''' 用 My.Windows 的默认实例，登录窗口写入的 My.Windows.MainWindow.Userinfo 即落在这个主窗口上。
''' </summary>
Class Application

    Private Sub Application_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
        My.Windows.MainWindow.Show()
    End Sub

End Class
