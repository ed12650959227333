Option Strict On
Option Explicit On

Namespace My

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            Return defaultInstance
        End Get
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
     Global.System.Configuration.DefaultSettingValueAttribute("http://service.example/ws/mainservice.asmx")> _
    Public ReadOnly Property VoiceRecordPlay_cn_drarerex_www_MainService() As String
        Get
            Return CType(Me("VoiceRecordPlay_cn_drarerex_www_MainService"), String)
        End Get
    End Property
End Class

    ''' <summary>
    ''' My.Settings 交出 MySettings.Default，设置值来自 app.config 的 applicationSettings 节
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.VoiceRecordPlay.My.MySettings
            Get
                Return Global.VoiceRecordPlay.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
