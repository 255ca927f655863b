Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The library's settings (Settings.settings). The calling program's .config may give other
    ''' values in the section CYVETO.Registration2002.My.MySettings.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' The registration web service.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8089/Registration.asmx")> _
        Public ReadOnly Property WebserviceURL() As String
            Get
                Return CType(Me("WebserviceURL"), String)
            End Get
        End Property

        ''' <summary>
        ''' The address whose reverse lookup tells the wizard that the Internet can be reached.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")> _
        Public ReadOnly Property ConnectionCheckAddress() As String
            Get
                Return CType(Me("ConnectionCheckAddress"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.CYVETO.Registration2002.My.MySettings
            Get
                Return Global.CYVETO.Registration2002.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
