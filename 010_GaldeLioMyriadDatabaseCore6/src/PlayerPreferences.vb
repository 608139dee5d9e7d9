''' <summary>
''' The user's choices for the players.
''' </summary>
Public Class PlayerPreferences
    Inherits PreferencesBase

    Private _AutoStartPreviewedItems As Boolean = False
    Public Property AutoStartPreviewedItems() As Boolean
        Get
            Return Me._AutoStartPreviewedItems
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(Me._AutoStartPreviewedItems, value) Then
                Me._AutoStartPreviewedItems = value
                Me.NotifyPropertyChanged("AutoStartPreviewedItems")
            End If
        End Set
    End Property

    Private _PreventRunningMediaBeingClosed As Boolean = True
    Public Property PreventRunningMediaBeingClosed() As Boolean
        Get
            Return Me._PreventRunningMediaBeingClosed
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(Me._PreventRunningMediaBeingClosed, value) Then
                Me._PreventRunningMediaBeingClosed = value
                Me.NotifyPropertyChanged("PreventRunningMediaBeingClosed")
            End If
        End Set
    End Property

    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        metrics.Add("AutoStartPreviewedItems", CInt(Me.AutoStartPreviewedItems))
        metrics.Add("PreventRunningMediaBeingClosed", CInt(Me.PreventRunningMediaBeingClosed))
    End Sub

End Class
