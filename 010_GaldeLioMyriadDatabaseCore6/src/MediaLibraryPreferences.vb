''' <summary>
''' Keeps a most-recent-first list of search texts and the last browser window rectangle.
''' AddRecentSearchText updates the list in place: it matches existing entries case-insensitively,
''' puts the newest text at the top and caps the length. Replacing either property raises
''' PropertyChanged, while edits inside the collection surface only through the collection's own
''' change events.
''' </summary>
Public Class MediaLibraryPreferences
    Inherits PreferencesBase

    Private _RecentSearchText As New ObjectModel.ObservableCollection(Of String)()
    Private _LastMediaLibraryBrowserWindowPosition As Windows.Rect

    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))

    End Sub

    ''' <summary>
    ''' Returns False only for Nothing, empty or whitespace text. A case-insensitive match keeps its
    ''' stored spelling and is just moved to the front, with no trimming on that path.
    ''' </summary>
    Public Function AddRecentSearchText(text As String) As Boolean
        ' The collection is kept below 25 items. Once that size is reached, the oldest items are removed.
        If String.IsNullOrWhiteSpace(text) Then Return False
        Dim items = RecentSearchText
        For index = 0 To items.Count - 1
            If items(index).Equals(text, StringComparison.CurrentCultureIgnoreCase) Then
                items.Move(index, 0)    'Move the Existing item to the top. bypass the insert
                Return True
            End If
        Next

        items.Insert(0, text)    'place in the beginning
        ' Trimming stops at 24 items. With 24 stored, the insert makes 25 and one item is dropped
        ' from the end.
        While items.Count >= 25 'trim the old ones
            items.RemoveAt(items.Count - 1)
        End While
        Return True
    End Function

    Public Property RecentSearchText As ObjectModel.ObservableCollection(Of String)
        Get
            ' Restores an empty list through the setter, so a Nothing value raises PropertyChanged
            ' on the next read.
            If _RecentSearchText Is Nothing Then RecentSearchText = New ObjectModel.ObservableCollection(Of String)()
            Return _RecentSearchText
        End Get
        Set(value As ObjectModel.ObservableCollection(Of String))
            If _RecentSearchText Is Nothing OrElse Not _RecentSearchText.Equals(value) Then
                _RecentSearchText = value
                NotifyPropertyChanged("RecentSearchText")
            End If
        End Set
    End Property

    Public Property LastMediaLibraryBrowserWindowPosition As Windows.Rect
        Get
            Return _LastMediaLibraryBrowserWindowPosition
        End Get
        Set(value As Windows.Rect)
            ' Rect is a structure, so Equals compares position and size rather than identity.
            If Not _LastMediaLibraryBrowserWindowPosition.Equals(value) Then
                _LastMediaLibraryBrowserWindowPosition = value
                NotifyPropertyChanged("LastMediaLibraryBrowserWindowPosition")
            End If
        End Set
    End Property
End Class
