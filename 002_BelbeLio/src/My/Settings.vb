Namespace My

    ''' <summary>
    ''' The project's settings, read by Logger. Both are application settings, so their values come
    ''' from the host's configuration file when it sets them, and from the defaults below otherwise.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits System.Configuration.ApplicationSettingsBase

        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        <System.Configuration.ApplicationScopedSetting(), System.Configuration.DefaultSettingValue("True")>
        Public ReadOnly Property TraceEnabled() As Boolean
            Get
                Return CType(Me("TraceEnabled"), Boolean)
            End Get
        End Property

        <System.Configuration.ApplicationScopedSetting(), System.Configuration.DefaultSettingValue("True")>
        Public ReadOnly Property DebugEnabled() As Boolean
            Get
                Return CType(Me("DebugEnabled"), Boolean)
            End Get
        End Property
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module

End Namespace
