Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Custom_message() As String
            Get
                Return CType(Me("Custom_message"), String)
            End Get
            Set(ByVal value As String)
                Me("Custom_message") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Network_card_selected() As String
            Get
                Return CType(Me("Network_card_selected"), String)
            End Get
            Set(ByVal value As String)
                Me("Network_card_selected") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.LCD_Monitor.My.MySettings
            Get
                Return Global.LCD_Monitor.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
