''' <summary>
''' Stores the last-used list path, load and save filter indexes, media ids and export folder as
''' preference values on top of PreferencesBase. Each hand-written setter stores the new value and
''' calls NotifyPropertyChanged with the property's name only when the value actually changes, so
''' listeners hear only real edits. The export folder is an auto-property and raises no
''' notification.
''' </summary>
Public Class PadPreferences : Inherits PreferencesBase

    Private _LastListPath As String = ""
    Public Property LastListPath As String
        Get
            Return _LastListPath
        End Get
        Set(value As String)
            ' The Nothing guard keeps Equals from being called on a null field; after LastListPath
            ' is set to Nothing, every later assignment stores and notifies, even Nothing again.
            If _LastListPath Is Nothing OrElse Not _LastListPath.Equals(value) Then
                _LastListPath = value
                NotifyPropertyChanged("LastListPath")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at -1, so it differs from any non-negative index until first assigned.
    ''' </summary>
    Private _LastLoadListFilterIndex As Integer = -1
    Public Property LastLoadListFilterIndex As Integer
        Get
            Return _LastLoadListFilterIndex
        End Get
        Set(value As Integer)
            ' Assigning the current value, such as 2 over 2, skips both the store and the
            ' notification.
            If Not _LastLoadListFilterIndex.Equals(value) Then
                _LastLoadListFilterIndex = value
                NotifyPropertyChanged("LastLoadListFilterIndex")
            End If
        End Set
    End Property

    Private _LastSaveListFilterIndex As Integer = -1
    Public Property LastSaveListFilterIndex As Integer
        Get
            Return _LastSaveListFilterIndex
        End Get
        Set(value As Integer)
            If Not _LastSaveListFilterIndex.Equals(value) Then
                _LastSaveListFilterIndex = value
                NotifyPropertyChanged("LastSaveListFilterIndex")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0, so assigning 0 before any other value raises no notification.
    ''' </summary>
    Private _AutoPlayerMediaBrowserLastMediaId As Integer
    Public Property AutoPlayerMediaBrowserLastMediaId As Integer
        Get
            Return _AutoPlayerMediaBrowserLastMediaId
        End Get
        Set(value As Integer)
            If Not _AutoPlayerMediaBrowserLastMediaId.Equals(value) Then
                _AutoPlayerMediaBrowserLastMediaId = value
                NotifyPropertyChanged("AutoPlayerMediaBrowserLastMediaId")
            End If
        End Set
    End Property

    Private _AutoPlayerPlaylistMediaBrowserLastMediaId As Integer
    Public Property AutoPlayerPlaylistMediaBrowserLastMediaId As Integer
        Get
            Return _AutoPlayerPlaylistMediaBrowserLastMediaId
        End Get
        Set(value As Integer)
            If Not _AutoPlayerPlaylistMediaBrowserLastMediaId.Equals(value) Then
                _AutoPlayerPlaylistMediaBrowserLastMediaId = value
                NotifyPropertyChanged("AutoPlayerPlaylistMediaBrowserLastMediaId")
            End If
        End Set
    End Property

    Public Property LastExportToTransportFilesFolder As String = ""

    ''' <summary>
    ''' Adds no entries to props or metrics.
    ''' </summary>
    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
    End Sub

End Class
