''' <summary>
''' The user's social media choices; kept as custom preferences.
''' </summary>
Public Class SocialMediaPreferences
    Inherits PreferencesBase

    ' The last choices made in the social media post editor.
    Private _EditorPostToFacebook As Boolean?
    Public Property EditorPostToFacebook() As Boolean?
        Get
            Return Me._EditorPostToFacebook
        End Get
        Set(ByVal value As Boolean?)
            If Not Object.Equals(Me._EditorPostToFacebook, value) Then
                Me._EditorPostToFacebook = value
                Me.NotifyPropertyChanged("EditorPostToFacebook")
            End If
        End Set
    End Property

    Private _EditorPostToBluesky As Boolean?
    Public Property EditorPostToBluesky() As Boolean?
        Get
            Return Me._EditorPostToBluesky
        End Get
        Set(ByVal value As Boolean?)
            If Not Object.Equals(Me._EditorPostToBluesky, value) Then
                Me._EditorPostToBluesky = value
                Me.NotifyPropertyChanged("EditorPostToBluesky")
            End If
        End Set
    End Property

    Private _EditorPostToTwitter As Boolean?
    Public Property EditorPostToTwitter() As Boolean?
        Get
            Return Me._EditorPostToTwitter
        End Get
        Set(ByVal value As Boolean?)
            If Not Object.Equals(Me._EditorPostToTwitter, value) Then
                Me._EditorPostToTwitter = value
                Me.NotifyPropertyChanged("EditorPostToTwitter")
            End If
        End Set
    End Property

    Private _EditorInAppNotification As Boolean?
    Public Property EditorInAppNotification() As Boolean?
        Get
            Return Me._EditorInAppNotification
        End Get
        Set(ByVal value As Boolean?)
            If Not Object.Equals(Me._EditorInAppNotification, value) Then
                Me._EditorInAppNotification = value
                Me.NotifyPropertyChanged("EditorInAppNotification")
            End If
        End Set
    End Property

    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
    End Sub

End Class
