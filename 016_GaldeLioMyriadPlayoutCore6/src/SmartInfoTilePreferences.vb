''' <summary>
''' Preferences for a smart info tile.
''' </summary>
Public Class SmartInfoTilePreferences
    Inherits TilePreferencesBase

    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
    End Sub
End Class
