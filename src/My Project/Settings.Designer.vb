Namespace My

    ''' <summary>
    ''' The program's user settings, saved per user and upgraded once per version by MainForm.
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
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property SettingsVersion() As String
            Get
                Return CType(Me("SettingsVersion"), String)
            End Get
            Set(ByVal value As String)
                Me("SettingsVersion") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property DebugLog() As Boolean
            Get
                Return CType(Me("DebugLog"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DebugLog") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("5")> _
        Public Property DefaultGraphDuration() As Double
            Get
                Return CType(Me("DefaultGraphDuration"), Double)
            End Get
            Set(ByVal value As Double)
                Me("DefaultGraphDuration") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property AutoConnect() As Boolean
            Get
                Return CType(Me("AutoConnect"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("AutoConnect") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("AUTO")> _
        Public Property DefaultPortName() As String
            Get
                Return CType(Me("DefaultPortName"), String)
            End Get
            Set(ByVal value As String)
                Me("DefaultPortName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("DCS")> _
        Public Property DefaultProtocol() As String
            Get
                Return CType(Me("DefaultProtocol"), String)
            End Get
            Set(ByVal value As String)
                Me("DefaultProtocol") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("9600")> _
        Public Property DefaultBaudRate() As String
            Get
                Return CType(Me("DefaultBaudRate"), String)
            End Get
            Set(ByVal value As String)
                Me("DefaultBaudRate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property Overspeed() As Boolean
            Get
                Return CType(Me("Overspeed"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Overspeed") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.AlraZo.My.MySettings
            Get
                Return Global.AlraZo.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
