''' <summary>
''' Preferences for a pad tile; the pad keeps its own settings with the pad file.
''' </summary>
Public Class PadTilePreferences
    Inherits TilePreferencesBase

    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
    End Sub
End Class
