''' <summary>
''' Preferences for a quick play tile: the media id held by each of its buttons, in button order.
''' </summary>
Public Class QuickPlayTilePreferences
    Inherits TilePreferencesBase

    Public Property Assignments As New List(Of Integer)

    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        metrics.Add("assignmentsCount", Assignments.Count)
    End Sub
End Class
