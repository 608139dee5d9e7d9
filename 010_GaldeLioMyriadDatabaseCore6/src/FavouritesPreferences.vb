''' <summary>
''' Holds the favourites play settings: a play mode, an instant-play flag, and the selected
''' favourites set, by type and reference. Each setter returns early on an equal value; otherwise it
''' stores the value and raises PropertyChanged under the property's own name, so bound views
''' refresh once per real change. GetPreferenceMetrics copies three of these settings into the
''' caller's string dictionary as text.
''' </summary>
Public Class FavouritesPreferences
    Inherits PreferencesBase
    Public Enum PlayModeEnum As Integer
        StartNew
        RestartPlaying
        StartStop
        SingleItem          'Just play the selected item(s)
    End Enum
    Private _PlayMode As PlayModeEnum = PlayModeEnum.RestartPlaying
    Public Property PlayMode() As PlayModeEnum
        Get
            Return _PlayMode
        End Get
        Set(value As PlayModeEnum)
            If _PlayMode.Equals(value) Then Return
            _PlayMode = value
            NotifyPropertyChanged("PlayMode")
        End Set
    End Property
    Private _InstantPlay As Boolean = True
    Public Property InstantPlay() As Boolean
        Get
            Return _InstantPlay
        End Get
        Set(value As Boolean)
            If _InstantPlay.Equals(value) Then Return
            _InstantPlay = value
            NotifyPropertyChanged("InstantPlay")
        End Set
    End Property
    Private _SelectedSetType As DbCoreShared.FavouritesTypeEnum = [DbCoreShared].FavouritesTypeEnum.Personal


    Public Property SelectedSetType() As DbCoreShared.FavouritesTypeEnum
        Get
            Return _SelectedSetType
        End Get
        Set(value As DbCoreShared.FavouritesTypeEnum)
            If _SelectedSetType.Equals(value) Then Return
            _SelectedSetType = value
            NotifyPropertyChanged("SelectedSetType")
        End Set
    End Property


    Private _SelectedSetReference As String
    Public Property SelectedSetReference() As String
        Get
            Return _SelectedSetReference
        End Get
        Set(value As String)
            ' Unlike the other setters, a Nothing current value always counts as a change, so
            ' assigning Nothing over Nothing still raises PropertyChanged. String.Equals here is
            ' ordinal and case-sensitive.
            If _SelectedSetReference Is Nothing OrElse Not _SelectedSetReference.Equals(value) Then
                _SelectedSetReference = value
                NotifyPropertyChanged("SelectedSetReference")
            End If
        End Set
    End Property


    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        ' Add throws ArgumentException if props already holds a selectedSetType key, while the two
        ' indexer writes below overwrite any existing entry. Metrics is left untouched.
        props.Add("selectedSetType", Me.SelectedSetType.ToString)
        props("playMode") = Me.PlayMode.ToString
        props("InstantPlay") = Me.InstantPlay.ToString
    End Sub
End Class
