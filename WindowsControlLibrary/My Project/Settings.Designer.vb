Option Explicit On

Namespace My

    ''' <summary>
    ''' 本库的用户设置（连接地址、端口、账号、手动输入点），Save 写回用户配置文件
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")> _
        Public Property appDbAddr() As String
            Get
                Return CType(Me("appDbAddr"), String)
            End Get
            Set(ByVal value As String)
                Me("appDbAddr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1433")> _
        Public Property appDbPort() As Integer
            Get
                Return CType(Me("appDbPort"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("appDbPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("sa")> _
        Public Property appDbUsername() As String
            Get
                Return CType(Me("appDbUsername"), String)
            End Get
            Set(ByVal value As String)
                Me("appDbUsername") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property appDbPass() As String
            Get
                Return CType(Me("appDbPass"), String)
            End Get
            Set(ByVal value As String)
                Me("appDbPass") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")> _
        Public Property appDatabaseServerAddr() As String
            Get
                Return CType(Me("appDatabaseServerAddr"), String)
            End Get
            Set(ByVal value As String)
                Me("appDatabaseServerAddr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1433")> _
        Public Property appDatabaseServerPort() As Integer
            Get
                Return CType(Me("appDatabaseServerPort"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("appDatabaseServerPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("sa")> _
        Public Property appDatabaseServerUsername() As String
            Get
                Return CType(Me("appDatabaseServerUsername"), String)
            End Get
            Set(ByVal value As String)
                Me("appDatabaseServerUsername") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property appDatabaseServerPass() As String
            Get
                Return CType(Me("appDatabaseServerPass"), String)
            End Get
            Set(ByVal value As String)
                Me("appDatabaseServerPass") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")> _
        Public Property appCommAddr() As String
            Get
                Return CType(Me("appCommAddr"), String)
            End Get
            Set(ByVal value As String)
                Me("appCommAddr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property appCommPort() As Integer
            Get
                Return CType(Me("appCommPort"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("appCommPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property appPtName() As String
            Get
                Return CType(Me("appPtName"), String)
            End Get
            Set(ByVal value As String)
                Me("appPtName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property appLng() As Double
            Get
                Return CType(Me("appLng"), Double)
            End Get
            Set(ByVal value As Double)
                Me("appLng") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property appLat() As Double
            Get
                Return CType(Me("appLat"), Double)
            End Get
            Set(ByVal value As Double)
                Me("appLat") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")> _
        Public Property appTransMitServerIP() As String
            Get
                Return CType(Me("appTransMitServerIP"), String)
            End Get
            Set(ByVal value As String)
                Me("appTransMitServerIP") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property appTransMitServerPort() As Integer
            Get
                Return CType(Me("appTransMitServerPort"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("appTransMitServerPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property appTransMitServerPort2() As Integer
            Get
                Return CType(Me("appTransMitServerPort2"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("appTransMitServerPort2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property appLocalListenPort() As Integer
            Get
                Return CType(Me("appLocalListenPort"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("appLocalListenPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property appLocalServerPort() As Integer
            Get
                Return CType(Me("appLocalServerPort"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("appLocalServerPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property appLocalUserId() As String
            Get
                Return CType(Me("appLocalUserId"), String)
            End Get
            Set(ByVal value As String)
                Me("appLocalUserId") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property appLocalUserPwd() As String
            Get
                Return CType(Me("appLocalUserPwd"), String)
            End Get
            Set(ByVal value As String)
                Me("appLocalUserPwd") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")> _
        Public Property appRemoteServerIP() As String
            Get
                Return CType(Me("appRemoteServerIP"), String)
            End Get
            Set(ByVal value As String)
                Me("appRemoteServerIP") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property appRemoteServerPort() As Integer
            Get
                Return CType(Me("appRemoteServerPort"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("appRemoteServerPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property appConnectCode() As Integer
            Get
                Return CType(Me("appConnectCode"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("appConnectCode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property appClientID() As String
            Get
                Return CType(Me("appClientID"), String)
            End Get
            Set(ByVal value As String)
                Me("appClientID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property appClientPass() As String
            Get
                Return CType(Me("appClientPass"), String)
            End Get
            Set(ByVal value As String)
                Me("appClientPass") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("weather_user")> _
        Public Property appWeatherUser() As String
            Get
                Return CType(Me("appWeatherUser"), String)
            End Get
            Set(ByVal value As String)
                Me("appWeatherUser") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("PASSWORD_PLACEHOLDER")> _
        Public Property appWeatherPass() As String
            Get
                Return CType(Me("appWeatherPass"), String)
            End Get
            Set(ByVal value As String)
                Me("appWeatherPass") = value
            End Set
        End Property

    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.WindowsControlLibrary.My.MySettings
            Get
                Return Global.WindowsControlLibrary.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
