' Holds the Pushover application API key, which starts as an empty string and is shown in full in
' the summary text.
Namespace Notifications
Public Class PushoverChannelSettings
    Inherits ChannelSettingsBase
    Public Sub New()
        MyBase.New()
        ApplicationAPIKey = ""
    End Sub


    Private _ApplicationAPIKey As String
    Public Property ApplicationAPIKey As String
        Get
            Return _ApplicationAPIKey
        End Get
        Set(value As String)
            _ApplicationAPIKey = value
        End Set
    End Property

    Public Overrides ReadOnly Property Summary As String
        Get
            Return "API Key:" & ApplicationAPIKey
        End Get
    End Property
End Class
End Namespace
