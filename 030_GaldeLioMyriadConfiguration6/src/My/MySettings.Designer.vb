Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user's settings of the Configuration program: the profile chosen last.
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
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LastProfile() As String
            Get
                Return CType(Me("LastProfile"), String)
            End Get
            Set
                Me("LastProfile") = Value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.GaldeLio.MyriadConfiguration6.My.MySettings
            Get
                Return Global.GaldeLio.MyriadConfiguration6.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
