Namespace My

    ''' <summary>
    ''' The user settings of Settings.settings. Save writes them to the user's own config file.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property FirstRun() As Boolean
            Get
                Return CType(Me("FirstRun"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("FirstRun") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property LastMessage() As String
            Get
                Return CType(Me("LastMessage"), String)
            End Get
            Set(ByVal value As String)
                Me("LastMessage") = value
            End Set
        End Property
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Ixretix.OnlineServices.MinoLia.My.MySettings
            Get
                Return Global.Ixretix.OnlineServices.MinoLia.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
