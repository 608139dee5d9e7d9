' Drives a paged media list: a fixed set of row view models (NumberRows, at least 2) shows
' consecutive media items starting at the id held in _BaseId, and Prism commands move either the
' selection within the rows or the page itself. Rows are filled from an in-memory MediaItems
' collection when one is set, otherwise by range reads from the database's media store;
' BrowseToIdAsync and several command checks test _MediaItems first to pick the source. Every page
' move ends in BrowseToIdAsync, which refills the rows, selects the new top id and then re-queries
' all commands and raises SelectedMediaId. The constructors only wire up commands and the source,
' so a caller must call BrowseToId to show the first page.
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Prism.Commands
Imports System.ComponentModel

Public Class MediaBrowserViewModel
  Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged for the given name; the computed SelectedMediaId is announced only
    ''' through this call.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Set only by the database constructor; used as the data source only while _MediaItems is
    ''' Nothing.
    ''' </summary>
    Private _MyriadDatabaseBasic As MyriadDatabaseBase
    Public Property MyriadDatabaseBasic As MyriadDatabaseBase
        Get
            Return _MyriadDatabaseBasic
        End Get
        Private Set(value As MyriadDatabaseBase)
            ' When the field is still Nothing the value is stored and the event raised even if the
            ' new value is also Nothing.
            If _MyriadDatabaseBasic Is Nothing OrElse Not _MyriadDatabaseBasic.Equals(value) Then
                _MyriadDatabaseBasic = value
                NotifyPropertyChanged(NameOf(MyriadDatabaseBasic))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passed to the range read and to the per-row database fill; changing it does not reload the
    ''' rows currently shown.
    ''' </summary>
    Private _StationId As Integer
    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            If Not _StationId.Equals(value) Then
                _StationId = value
                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passed as the separate attribute station argument when each row is filled from the database;
    ''' stays 0 unless set.
    ''' </summary>
    Private _AttributesStationId As Integer
    Public Property AttributesStationId As Integer
        Get
            Return _AttributesStationId
        End Get
        Set(value As Integer)
            If Not _AttributesStationId.Equals(value) Then
                _AttributesStationId = value
                NotifyPropertyChanged(NameOf(AttributesStationId))
            End If
        End Set
    End Property

    ''' <summary>
    ''' When not Nothing it takes priority over the database in BrowseToIdAsync; setting it does not
    ''' refresh the rows until the next browse.
    ''' </summary>
    Private _MediaItems As MediaItems
    Public Property MediaItems As MediaItems
        Get
            Return _MediaItems
        End Get
        Set(value As MediaItems)
            If _MediaItems Is Nothing OrElse Not _MediaItems.Equals(value) Then
                _MediaItems = value
                NotifyPropertyChanged(NameOf(MediaItems))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents so that any instance stored here, including one assigned through the
    ''' setter, is hooked to the selection handler below.
    ''' </summary>
    Private WithEvents _AllViewModelItems As New MediaItemsViewModel
    Public Property AllViewModelItems As MediaItemsViewModel
        Get
            If _AllViewModelItems Is Nothing Then
                _AllViewModelItems = New MediaItemsViewModel
            End If
            Return _AllViewModelItems
        End Get
        Set(value As MediaItemsViewModel)
            If _AllViewModelItems Is Nothing OrElse Not _AllViewModelItems.Equals(value) Then
                _AllViewModelItems = value
                NotifyPropertyChanged(NameOf(AllViewModelItems))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every CanExecute check reads the selection, so a selection change must re-query all commands
    ''' and announce the derived SelectedMediaId.
    ''' </summary>
    Private Sub _AllViewModelItems_SelectedMediaItemChangedEvent(sender As MediaItemsViewModel, selectedItem As MediaItemViewModel) Handles _AllViewModelItems.SelectedMediaItemChangedEvent
        HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
        NotifyPropertyChanged(NameOf(SelectedMediaId))
    End Sub

    Private _NumberRows As Integer
    Public Property NumberRows As Integer
        Get
            Return _NumberRows
        End Get
        Set(value As Integer)
            ' Values below 2 are raised to 2; rows are then added as blank view models or removed
            ' from the end, e.g. 20 to 25 adds five empty rows that stay empty until the next
            ' browse.
            value = Max(value, 2)
            If Not _NumberRows.Equals(value) Then
                _NumberRows = value
                If _AllViewModelItems Is Nothing Then
                    _AllViewModelItems = New MediaItemsViewModel
                End If
                Do While _AllViewModelItems.Count < _NumberRows
                    _AllViewModelItems.Add(New MediaItemViewModel)
                Loop
                Do While _AllViewModelItems.Count > _NumberRows
                    _AllViewModelItems.RemoveAt(_AllViewModelItems.Count - 1)
                Loop
                NotifyPropertyChanged(NameOf(NumberRows))
            End If
        End Set
    End Property

    ''  Scroll Item Up Command

    Private _ScrollItemUpCommand As DelegateCommand
    Public ReadOnly Property ScrollItemUpCommand As DelegateCommand
        Get
            Return _ScrollItemUpCommand
        End Get
    End Property

    ''' <summary>
    ''' Enabled only while the selected row's media id is positive; it does not test whether an
    ''' earlier item exists.
    ''' </summary>
    Private Function CanExecuteScrollItemUp() As Boolean
        If _AllViewModelItems Is Nothing Then
            Return False
        Else
            Return _AllViewModelItems.SelectedMediaId > 0
        End If
    End Function

    ''' <summary>
    ''' Moves the selection up one row; on the top row it shifts the page back by one id instead,
    ''' and BrowseToIdAsync then selects that id, which sits on the new top row.
    ''' </summary>
    Private Sub ExecuteScrollItemUp()
        If _AllViewModelItems.SelectedIndex > 0 Then
            _AllViewModelItems.SelectedIndex -= 1
        Else
            ExecuteBrowseToId(_BaseId - 1)
        End If
    End Sub

    ''  Scroll Item Down Command

    Private _ScrollItemDownCommand As DelegateCommand
    Public ReadOnly Property ScrollItemDownCommand As DelegateCommand
        Get
            Return _ScrollItemDownCommand
        End Get
    End Property

    ''' <summary>
    ''' In list mode it is enabled while the list is non-empty and the selection is not the list's
    ''' last item; in database mode while the selected id is below MaxMediaId.
    ''' </summary>
    Private Function CanExecuteScrollItemDown() As Boolean
        If _AllViewModelItems Is Nothing Then
            Return False
        ElseIf _MediaItems IsNot Nothing Then
            Return _MediaItems.Count > 0 AndAlso _AllViewModelItems.SelectedMediaId <> _MediaItems.LastOrDefault.MediaId
        ElseIf _MyriadDatabaseBasic Is Nothing Then
            Return False
        Else
            Return _AllViewModelItems.SelectedMediaId < _MyriadDatabaseBasic.MaxMediaId
        End If
    End Function

    ''' <summary>
    ''' Runs as Async Sub, so the command returns before the read finishes. In list mode _BaseId + 1
    ''' must itself be an id in the list, otherwise BrowseToIdAsync returns False and the selection
    ''' stays.
    ''' </summary>
    Private Async Sub ExecuteScrollItemDown()
        If _AllViewModelItems.SelectedIndex < _AllViewModelItems.Count - 1 Then
            _AllViewModelItems.SelectedIndex += 1
        ElseIf Await BrowseToIdAsync(_BaseId + 1) Then
            ' The page has moved by one, so the next item is now on the last row.
            _AllViewModelItems.SelectedIndex = _AllViewModelItems.Count - 1
        End If
    End Sub

    ''  Scroll Page Up Command

    Private _ScrollPageUpCommand As DelegateCommand
    Public ReadOnly Property ScrollPageUpCommand As DelegateCommand
        Get
            Return _ScrollPageUpCommand
        End Get
    End Property

    ''' <summary>
    ''' Enabled when the page does not start at id 1 or the selection is below the top row.
    ''' </summary>
    Private Function CanExecuteScrollPageUp() As Boolean
        Return _BaseId > 1 Or _AllViewModelItems.SelectedIndex > 0
    End Function

    ''' <summary>
    ''' The first press only jumps to the top row; a press on the top row moves the page back
    ''' NumberRows ids. E.g. base 15 with 20 rows asks for -5, which the database path clamps to 1,
    ''' while in list mode an id missing from the list leaves the page as it is.
    ''' </summary>
    Private Sub ExecuteScrollPageUp()
        If _AllViewModelItems.SelectedIndex > 0 Then
            _AllViewModelItems.SelectedIndex = 0
        Else
            ExecuteBrowseToId(_BaseId - _NumberRows)
        End If
    End Sub

    ''  Scroll Page Down Command

    Private _ScrollPageDownCommand As DelegateCommand
    Public ReadOnly Property ScrollPageDownCommand As DelegateCommand
        Get
            Return _ScrollPageDownCommand
        End Get
    End Property


    ''' <summary>
    ''' In list mode it is enabled when the selection is not on the last row or the list holds the
    ''' id one page ahead. In database mode, with MaxMediaId 100 and 20 rows, paging stays enabled
    ''' up to base 80 (the last full page starts at 81).
    ''' </summary>
    Private Function CanExecuteScrollPageDown() As Boolean
        If _MediaItems IsNot Nothing Then
            Return _AllViewModelItems.SelectedIndex < _AllViewModelItems.Count - 1 Or _MediaItems.ItemById(_BaseId + _NumberRows) IsNot Nothing
        ElseIf _MyriadDatabaseBasic Is Nothing Then
            Return False
        Else
            Return _BaseId < _MyriadDatabaseBasic.MaxMediaId - _NumberRows + 1 Or _AllViewModelItems.SelectedIndex < _AllViewModelItems.Count - 1
        End If

    End Function

    ''' <summary>
    ''' The first press only selects the last row; a press on the last row first advances the page
    ''' by NumberRows ids, and because BrowseToIdAsync selects the new top row, the second step
    ''' moves the selection back to the last row.
    ''' </summary>
    Private Async Sub ExecuteScrollPageDownAsync()
        If _AllViewModelItems.SelectedIndex >= _AllViewModelItems.Count - 1 Then
            Await BrowseToIdAsync(_BaseId + _NumberRows)
        End If
        If _AllViewModelItems.SelectedIndex < _AllViewModelItems.Count - 1 Then
            _AllViewModelItems.SelectedIndex = _AllViewModelItems.Count - 1
        End If
    End Sub

    ''  Jump Page up Command

    Private _JumpPageUpCommand As DelegateCommand
    Public ReadOnly Property JumpPageUpCommand As DelegateCommand
        Get
            Return _JumpPageUpCommand
        End Get
    End Property

    ''' <summary>
    ''' In list mode IndexOf gives the base item's position, so it is disabled both at position 0
    ''' and when the base id is not in the list (negative result).
    ''' </summary>
    Private Function CanExecuteJumpPageUp() As Boolean
        If _MediaItems IsNot Nothing Then
            Return _MediaItems.IndexOf(_BaseId) > 0
        Else
            Return _BaseId > 1
        End If
    End Function

    ''' <summary>
    ''' Unlike ScrollPageUp this always moves the page, whatever row is selected. In list mode it
    ''' steps back by positions rather than ids, clamped to 0, e.g. position 5 with 20 rows goes to
    ''' the first item; in database mode it subtracts NumberRows from the id.
    ''' </summary>
    Private Sub ExecuteJumpPageUp()
        If _MediaItems IsNot Nothing Then
            Dim index As Integer
            index = _MediaItems.IndexOf(_BaseId)
            If index >= 0 Then
                ExecuteBrowseToId(_MediaItems(Math.Max(0, index - _NumberRows)).MediaId)
            End If
        Else
            ExecuteBrowseToId(_BaseId - _NumberRows)
        End If

    End Sub

    ''  Jump Page down Command

    Private _JumpPageDownCommand As DelegateCommand
    Public ReadOnly Property JumpPageDownCommand As DelegateCommand
        Get
            Return _JumpPageDownCommand
        End Get
    End Property

    ''' <summary>
    ''' In list mode it finds the last row holding an item and is disabled when there is none, when
    ''' that item is the very object at the end of the list, or when no item has the next id.
    ''' </summary>
    Private Function CanExecuteJumpPageDown() As Boolean
        If _MediaItems IsNot Nothing Then
            Dim lastItem As MediaItemViewModel
            lastItem = _AllViewModelItems.Where(Function(m) m.MediaItem IsNot Nothing).LastOrDefault
            If lastItem Is Nothing Then
                Return False
            ElseIf lastItem?.MediaItem Is _MediaItems.LastOrDefault Then
                Return False
            End If
            Dim id As Integer
            id = lastItem.MediaId + 1
            If _MediaItems.ItemById(id) Is Nothing Then
                Return False
            End If
            Return True
        Else
            If _MyriadDatabaseBasic Is Nothing Then
                Return False
            Else
                Return _BaseId < _MyriadDatabaseBasic.MaxMediaId - _NumberRows + 1
            End If
        End If
    End Function

    ''' <summary>
    ''' In list mode the new page starts at the id right after the last shown item, and nothing
    ''' happens if that id is not in the list; in database mode the base moves by NumberRows and
    ''' BrowseToIdAsync clamps it to MaxMediaId.
    ''' </summary>
    Private Async Sub ExecuteJumpPageDownAsync()
        If _MediaItems IsNot Nothing Then
            Dim lastItem As MediaItemViewModel
            lastItem = _AllViewModelItems.Where(Function(m) m.MediaItem IsNot Nothing).LastOrDefault
            If lastItem Is Nothing Then
                Exit Sub
            End If
            Dim id As Integer
            id = lastItem.MediaId + 1
            If _MediaItems.ItemById(id) Is Nothing Then
                Exit Sub
            End If
            Await BrowseToIdAsync(id)
        Else
            Await BrowseToIdAsync(_BaseId + _NumberRows)
        End If
    End Sub

    ''  Browse To Id Command

    Private _BrowseToIdCommand As DelegateCommand(Of Double?)
    ''' <summary>
    ''' Takes a nullable Double parameter, which ExecuteBrowseToId converts to an integer id.
    ''' </summary>
    Public ReadOnly Property BrowseToIdCommand As DelegateCommand(Of Double?)
        Get
            Return _BrowseToIdCommand
        End Get
    End Property

    Private Function CanExecuteBrowseToId(id As Double?) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' A missing value means id 1; CInt rounds to the nearest integer with ties to even, so 2.5
    ''' gives 2.
    ''' </summary>
    Private Sub ExecuteBrowseToId(id As Double?)
        If Not id.HasValue Then
            id = 1
        End If
        BrowseToId(CInt(id.Value))
    End Sub

    ''' <summary>
    ''' Id of the item on the top row; starts at 1 and changes only inside BrowseToIdAsync, after
    ''' the id is found in the list or clamped to the database range.
    ''' </summary>
    Private _BaseId As Integer = 1
    ''' <summary>
    ''' Maps 0 to 1 and starts BrowseToIdAsync without awaiting it, so this returns before the rows
    ''' are filled and the success flag is dropped.
    ''' </summary>
    Public Sub BrowseToId(id As Integer)
        If id = 0 Then
            id = 1
        End If
        BrowseToIdAsync(id)
    End Sub

    ''' <summary>
    ''' Computed from the row collection and 0 when there is none; being derived, it is announced
    ''' from the selection handler and from BrowseToIdAsync.
    ''' </summary>
    Public ReadOnly Property SelectedMediaId As Integer
        Get
            If _AllViewModelItems Is Nothing Then
                Return 0
            Else
                Return _AllViewModelItems.SelectedMediaId
            End If

        End Get
    End Property

    ''' <summary>
    ''' Setting NumberRows to 20 goes through its setter, which differs from the initial 0 and so
    ''' creates the 20 blank rows.
    ''' </summary>
    Public Sub New()
        _ScrollItemUpCommand = New DelegateCommand(AddressOf ExecuteScrollItemUp, AddressOf CanExecuteScrollItemUp)
        _ScrollItemDownCommand = New DelegateCommand(AddressOf ExecuteScrollItemDown, AddressOf CanExecuteScrollItemDown)
        _ScrollPageUpCommand = New DelegateCommand(AddressOf ExecuteScrollPageUp, AddressOf CanExecuteScrollPageUp)
        _ScrollPageDownCommand = New DelegateCommand(AddressOf ExecuteScrollPageDownAsync, AddressOf CanExecuteScrollPageDown)
        _JumpPageUpCommand = New DelegateCommand(AddressOf ExecuteJumpPageUp, AddressOf CanExecuteJumpPageUp)
        _JumpPageDownCommand = New DelegateCommand(AddressOf ExecuteJumpPageDownAsync, AddressOf CanExecuteJumpPageDown)
        _BrowseToIdCommand = New DelegateCommand(Of Double?)(AddressOf ExecuteBrowseToId, AddressOf CanExecuteBrowseToId)
        NumberRows = 20
    End Sub

    ''' <summary>
    ''' Database mode; _MediaItems stays Nothing, so every browse reads from the database.
    ''' </summary>
    Public Sub New(database As MyriadDatabaseBase, stationId As Integer)
        MyClass.New()
        MyriadDatabaseBasic = database
        Me.StationId = stationId
    End Sub

    ''' <summary>
    ''' List mode; the collection's presence makes every browse use it instead of a database.
    ''' </summary>
    Public Sub New(mediaItems As MediaItems, stationId As Integer)
        MyClass.New()
        Me.MediaItems = mediaItems
        Me.StationId = stationId
    End Sub

    ''' <summary>
    ''' Returns True only when the rows were refilled. An empty list clears every row and returns
    ''' False; an id not in the list, or a missing database, returns at once without re-querying the
    ''' commands.
    ''' </summary>
    Public Async Function BrowseToIdAsync(id As Integer) As Task(Of Boolean)
        Dim result As Boolean = False
        If _MediaItems IsNot Nothing Then
            If _MediaItems.Count = 0 Then
                For Each item In _AllViewModelItems
                    item.MediaItem = Nothing
                Next
            Else
                Dim index As Integer
                index = _MediaItems.IndexOf(id)
                If index < 0 Then
                    Return False
                End If
                _BaseId = id
                Dim i As Integer
                ' When the list runs out, Exit For leaves i at the number of rows filled. E.g. 25
                ' items with the id at position 15 and 20 rows fill rows 0 to 9, exit at i = 10,
                ' and the next loop clears rows 10 to 19.
                For i = 0 To NumberRows - 1
                    If index + i >= _MediaItems.Count Then
                        Exit For
                    End If
                    _AllViewModelItems(i).MediaItem = _MediaItems(index + i)
                Next
                For j As Integer = i To _AllViewModelItems.Count - 1
                    _AllViewModelItems(j).MediaItem = Nothing
                Next
                ' Selects the requested id, which is on the top row; if no row ends up selected
                ' (negative index), the top row is chosen.
                _AllViewModelItems.SelectedMediaId = id
                If _AllViewModelItems.SelectedIndex < 0 Then
                    _AllViewModelItems.SelectedIndex = 0
                End If
                result = True
            End If
        Else
            If _MyriadDatabaseBasic Is Nothing Then
                Return False
            End If
            Dim tmp As MyriadDatabaseBase
            tmp = _MyriadDatabaseBasic
            ' Constrains the id to 1 through MaxMediaId, so negative or overlarge requests from
            ' the paging commands still land on a valid start.
            id = ToRange(id, 1, CInt(tmp.MaxMediaId))
            Dim media As IMedia
            media = tmp.MediaBasic
            _BaseId = id
            Dim coll As MediaItems
            ' Reads the inclusive id range from the base to base + NumberRows - 1, e.g. 95 to 114
            ' for base 95 and 20 rows.
            coll = Await media.ReadItemsRangeAsync(_BaseId, _BaseId + _NumberRows - 1, StationId, True, MediaItemAdditionalInfoEnum.None, True)
            ' A Nothing result blanks every row and returns False, but _BaseId has already moved
            ' to the clamped id.
            If coll Is Nothing Then
                For Each item In _AllViewModelItems
                    item.MediaItem = Nothing
                Next
            Else
                For i As Integer = 0 To coll.Count - 1
                    _AllViewModelItems(i).MediaItem = coll(i)
                    ' After the item is assigned, each row is filled with further database details
                    ' using both station ids.
                    DbCoreShared.SetMediaItemViewModelFromDatabase(_AllViewModelItems(i), _MyriadDatabaseBasic, _StationId, AttributesStationId)
                Next
                ' Rows past the end of the read collection are cleared so that no item from an
                ' earlier page stays visible.
                For j As Integer = coll.Count To _AllViewModelItems.Count - 1
                    _AllViewModelItems(j).MediaItem = Nothing
                Next
                _AllViewModelItems.SelectedMediaId = id
                If _AllViewModelItems.SelectedIndex < 0 Then
                    _AllViewModelItems.SelectedIndex = 0
                End If
                result = True
            End If
        End If
        ' Reached on every path past the early exits, so the commands reflect the new page even
        ' when the result is False.
        HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
        NotifyPropertyChanged(NameOf(SelectedMediaId))
        Return result
    End Function

End Class
