''' <summary>
''' Preferences for a media grid tile.
''' </summary>
Public Class MediaGridTilePreferences
    Inherits TilePreferencesBase

    Private _ShowImages As Boolean = True
    Property ShowImages As Boolean
        Get
            Return _ShowImages
        End Get
        Set(value As Boolean)
            If Not _ShowImages.Equals(value) Then
                _ShowImages = value
                NotifyPropertyChanged("ShowImages")
            End If
        End Set
    End Property

    Private _ShowAlbumInformation As Boolean
    Property ShowAlbumInformation As Boolean
        Get
            Return _ShowAlbumInformation
        End Get
        Set(value As Boolean)
            If Not _ShowAlbumInformation.Equals(value) Then
                _ShowAlbumInformation = value
                NotifyPropertyChanged("ShowAlbumInformation")
            End If
        End Set
    End Property

    Private _ShowPreviewOnJump As Boolean
    Property ShowPreviewOnJump As Boolean
        Get
            Return _ShowPreviewOnJump
        End Get
        Set(value As Boolean)
            If Not _ShowPreviewOnJump.Equals(value) Then
                _ShowPreviewOnJump = value
                NotifyPropertyChanged("ShowPreviewOnJump")
            End If
        End Set
    End Property

    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        metrics.Add("showImages", CInt(ShowImages))
        metrics.Add("showAlbumInformation", CInt(ShowAlbumInformation))
        metrics.Add("showPreviewOnJump", CInt(ShowPreviewOnJump))
    End Sub
End Class
