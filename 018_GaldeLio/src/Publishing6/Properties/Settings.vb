Namespace Publishing6.Properties
''' <summary>
''' The library's settings: the font size of its windows and the address of the Mixcloud API.
''' </summary>
Public NotInheritable Class Settings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings()), Settings)

    Public Shared ReadOnly Property [Default]() As Settings
        Get
            Return defaultInstance
        End Get
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(),
     Global.System.Configuration.DefaultSettingValueAttribute("12")>
    Public Property FontSize() As Double
        Get
            Return CType(Me("FontSize"), Double)
        End Get
        Set
            Me("FontSize") = Value
        End Set
    End Property

    <Global.System.Configuration.ApplicationScopedSettingAttribute(),
     Global.System.Configuration.DefaultSettingValueAttribute("https://api.mixcloud.com/")>
    Public Property MixcloudApiUrl() As String
        Get
            Return CType(Me("MixcloudApiUrl"), String)
        End Get
        Set
            Me("MixcloudApiUrl") = Value
        End Set
    End Property
End Class
End Namespace
