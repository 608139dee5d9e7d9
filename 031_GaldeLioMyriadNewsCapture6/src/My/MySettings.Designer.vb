Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user's settings of News Capture: the profile and news database chosen last, whether the
    ''' tray balloon is still to be shown, and whether settings of an earlier version are still to be
    ''' upgraded.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property UpgradeRequired() As Boolean
            Get
                Return CType(Me("UpgradeRequired"), Boolean)
            End Get
            Set
                Me("UpgradeRequired") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LastProfile() As String
            Get
                Return CType(Me("LastProfile"), String)
            End Get
            Set
                Me("LastProfile") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LastDatabase() As String
            Get
                Return CType(Me("LastDatabase"), String)
            End Get
            Set
                Me("LastDatabase") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property ShowTrayPopup() As Boolean
            Get
                Return CType(Me("ShowTrayPopup"), Boolean)
            End Get
            Set
                Me("ShowTrayPopup") = Value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.GaldeLio.MyriadNewsCapture6.My.MySettings
            Get
                Return Global.GaldeLio.MyriadNewsCapture6.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
