''' <summary>
''' The user's social media choices; kept as custom preferences.
''' </summary>
Public Class SocialMediaPreferences
    Inherits PreferencesBase

    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
    End Sub

End Class
