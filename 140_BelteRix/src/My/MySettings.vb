Namespace My

    ''' <summary>
    ''' The program's settings. IP is the controller's address until the command line or the form
    ''' names another; it points at this machine.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("127.0.0.1")>
        Public Property IP As String
            Get
                Return CStr(Me("IP"))
            End Get
            Set(value As String)
                Me("IP") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module

End Namespace
