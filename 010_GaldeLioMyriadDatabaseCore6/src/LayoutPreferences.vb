''' <summary>
''' The user's choices for the look of the program windows.
''' </summary>
Public Class LayoutPreferences
    Inherits PreferencesBase

    Private _ShowLargeFonts As Boolean = False
    Public Property ShowLargeFonts() As Boolean
        Get
            Return Me._ShowLargeFonts
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(Me._ShowLargeFonts, value) Then
                Me._ShowLargeFonts = value
                Me.NotifyPropertyChanged("ShowLargeFonts")
            End If
        End Set
    End Property

    Private _SelectTabOnDragOver As Boolean = True
    Public Property SelectTabOnDragOver() As Boolean
        Get
            Return Me._SelectTabOnDragOver
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(Me._SelectTabOnDragOver, value) Then
                Me._SelectTabOnDragOver = value
                Me.NotifyPropertyChanged("SelectTabOnDragOver")
            End If
        End Set
    End Property

    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        metrics.Add("ShowLargeFonts", CInt(Me.ShowLargeFonts))
        metrics.Add("SelectTabOnDragOver", CInt(Me.SelectTabOnDragOver))
    End Sub

End Class
