Namespace My

    ''' <summary>
    ''' The settings of My Project/Settings.settings. RemoteConnectionName is the user's and is
    ''' saved; UDPBroadcastAddress is where RemoteConnection broadcasts, set in the program's
    ''' .config file under applicationSettings/CalnoLin.My.MySettings.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property RemoteConnectionName() As String
            Get
                Return CType(Me("RemoteConnectionName"), String)
            End Get
            Set(ByVal value As String)
                Me("RemoteConnectionName") = value
            End Set
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("255.255.255.255")>
        Public ReadOnly Property UDPBroadcastAddress() As String
            Get
                Return CType(Me("UDPBroadcastAddress"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.CalnoLin.My.MySettings
            Get
                Return Global.CalnoLin.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
