' Two WPF view models live here. MediaListViewModel mirrors a MediaList as an observable
' collection of MediaItemViewModel. Setting MediaList rebuilds that collection from scratch. After
' that, the ListChangedEvent handler keeps it in step and re-raises each change as
' MediaListChangedEvent. As a GongSolutions drop target, DragOver chooses the effect to show, and
' Drop edits only _MediaList.Items, never Items, so Items stays current only through that change
' handler. SelectableArtistGroup pairs an ArtistGroupInfo with a selection flag and splits its
' artists by whether ArtistId is zero.
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports GongSolutions.Wpf.DragDrop

Public Class MediaListViewModel
    Implements INotifyPropertyChanged, IDropTarget

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Always shows the insert adorner. The effect is None without a list and Copy for a non-empty
    ''' list of view models. An item already in Items gets Move with NotHandled set. Any other
    ''' payload gets Copy, except a lone view model that GetMediaItemFromObject cannot turn into a
    ''' MediaItem, which gets None.
    ''' </summary>
    Public Sub DragOver(dropInfo As IDropInfo) Implements IDropTarget.DragOver
        If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            dropInfo.NotHandled = True
            Return
        End If

        With dropInfo
            .DropTargetAdorner = DropTargetAdorners.Insert

            If _MediaList Is Nothing Then
                .Effects = Windows.DragDropEffects.None
            Else
                Dim draggedItems As List(Of MediaItemViewModel)
                draggedItems = TryCast(.Data, List(Of MediaItemViewModel))
                If draggedItems IsNot Nothing AndAlso draggedItems.Count > 0 Then
                    .Effects = Windows.DragDropEffects.Copy
                Else
                    If TypeOf (.Data) Is MediaItemViewModel Then
                        If Items.Contains(CType(.Data, MediaItemViewModel)) Then
                            .Effects = Windows.DragDropEffects.Move
                            .NotHandled = True
                        Else
                            ' A Nothing result marks the payload as unusable, so the cursor shows
                            ' no drop.
                            If DbCoreUIShared.GetMediaItemFromObject(.Data) Is Nothing Then
                                .Effects = Windows.DragDropEffects.None
                            Else
                                .Effects = Windows.DragDropEffects.Copy
                            End If
                        End If
                    Else
                        .Effects = Windows.DragDropEffects.Copy
                    End If
                End If
            End If
        End With
    End Sub

    Public Sub Drop(dropInfo As IDropInfo) Implements IDropTarget.Drop
        If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            dropInfo.NotHandled = True
            Return
        End If

        With dropInfo
            If _MediaList Is Nothing Then
                .Effects = Windows.DragDropEffects.None
                .NotHandled = True
                Return
            End If

            ' Starts as the raw payload, but a DataObject carrying the library's own format is
            ' unwrapped so the type checks below see the real item.
            Dim data As Object = .Data

            ' for cross app
            If TypeOf (.Data) Is Windows.DataObject AndAlso .Data.GetDataPresent(DragDrop.DataFormat.Name) Then
                data = .Data.GetData(DragDrop.DataFormat.Name)
            End If

            ' An item already in this list is reordered, or duplicated when the Control key is
            ' held.
            If TypeOf (data) Is MediaItemViewModel AndAlso Items.Contains(CType(data, MediaItemViewModel)) Then
                ' Compared with =, so this matches only when ControlKey is the sole flag set.
                If .KeyStates = Windows.DragDropKeyStates.ControlKey Then
                    .NotHandled = False
                    .Effects = Windows.DragDropEffects.Copy
                    Dim index As Integer = .InsertIndex
                    If .DragInfo.SourceIndex < index Then _
                        index -= 1
                    ' Copied deeply so the new entry does not share its MediaItem with the entry
                    ' it was dragged from.
                    Dim newItem As MediaItem = CType(data, MediaItemViewModel).MediaItem.DeepCopy
                    Dim lit As MediaListItem.ListItemTypeEnum = MediaListItem.ListItemTypeEnum.MediaItem
                    ' Becomes a hook entry only when the item has a hook and the list is in hook
                    ' mode.
                    If newItem.Hook.HasLength And _MediaList.HookMode Then
                        lit = MediaListItem.ListItemTypeEnum.HookItem
                    End If
                    _MediaList.Items.Insert(.InsertIndex, New MediaListItem(lit, newItem))
                Else
                    .NotHandled = False
                    .Effects = Windows.DragDropEffects.Move
                    ' InsertIndex counts slots before the dragged item is taken out. Dragging from
                    ' 1 to InsertIndex 4 lands at 3 once index 1 is removed.
                    Dim index As Integer = .InsertIndex
                    If .DragInfo.SourceIndex < index Then _
                        index -= 1
                    ' The source position comes from Items, which assumes Items holds the same
                    ' order as _MediaList.Items.
                    _MediaList.Items.Move(Items.IndexOf(CType(data, MediaItemViewModel)), index)
                End If
            ElseIf TypeOf (data) Is List(Of MediaItemViewModel) AndAlso CType(data, List(Of MediaItemViewModel)).Count > 0 Then
                ' Every item goes in at the same InsertIndex, pushing earlier ones down. Reversing
                ' first keeps the dragged order: A,B becomes B,A, then inserting B and then A at 2
                ' leaves A,B. The payload list itself is reversed in place.
                CType(data, List(Of MediaItemViewModel)).Reverse()

                For Each mediaItemVM As MediaItemViewModel In CType(data, List(Of MediaItemViewModel))
                    Dim newItem As MediaItem
                    newItem = DbCoreUIShared.GetMediaItemFromObject(mediaItemVM)
                    ' Items that cannot become a MediaItem are skipped without stopping the rest.
                    If newItem IsNot Nothing Then
                        newItem = newItem.DeepCopy
                        Dim lit As MediaListItem.ListItemTypeEnum = MediaListItem.ListItemTypeEnum.MediaItem
                        If newItem.Hook.HasLength And _MediaList.HookMode Then
                            lit = MediaListItem.ListItemTypeEnum.HookItem
                        End If
                        _MediaList.Items.Insert(.InsertIndex, New MediaListItem(lit, newItem))
                    End If
                Next
            Else
                Dim mi As MediaItem
                mi = DbCoreUIShared.GetMediaItemFromObject(.Data)
                ' A payload that cannot be converted inserts nothing and reports no effect.
                If mi Is Nothing Then
                    .Effects = Windows.DragDropEffects.None
                    Return
                End If
                mi = mi.DeepCopy
                Dim lit As MediaListItem.ListItemTypeEnum = MediaListItem.ListItemTypeEnum.MediaItem
                If mi.Hook.HasLength And _MediaList.HookMode Then
                    lit = MediaListItem.ListItemTypeEnum.HookItem
                End If
                _MediaList.Items.Insert(.InsertIndex, New MediaListItem(lit, mi))
            End If
        End With
    End Sub

    ''' <summary>
    ''' WithEvents moves the ListChangedEvent handler to whichever list is assigned here.
    ''' </summary>
    Private WithEvents _MediaList As MediaList
    Public Property MediaList As MediaList
        Get
            Return _MediaList
        End Get
        Set(value As MediaList)
            ' Assigning the same list does nothing. Any other value, including Nothing while
            ' already Nothing, clears and rebuilds Items and raises the change notice.
            If _MediaList Is Nothing OrElse Not _MediaList.Equals(value) Then
                _MediaList = value
                Items.Clear()
                If value IsNot Nothing Then
                    For Each listItem As MediaListItem In value.Items
                        Items.Add(New MediaItemViewModel(listItem.MediaItem, True))
                    Next
                End If
                NotifyPropertyChanged("MediaList")
            End If
        End Set
    End Property

    Public Event MediaListChangedEvent(mediaList As MediaList, e As NotifyCollectionChangedEventArgs)
    ''' <summary>
    ''' Applies each list change to Items by position, so Items must match the list's order for
    ''' these indexes to line up.
    ''' </summary>
    Private Sub _MediaList_ListChangedEvent(sender As MediaList, e As NotifyCollectionChangedEventArgs) Handles _MediaList.ListChangedEvent
        Select Case e.Action
            Case NotifyCollectionChangedAction.Add
                For Each listItem As MediaListItem In e.NewItems
                    Items.Insert(e.NewStartingIndex, New MediaItemViewModel(listItem.MediaItem, True))
                Next
            Case NotifyCollectionChangedAction.Move
                Items.Move(e.OldStartingIndex, e.NewStartingIndex)
            Case NotifyCollectionChangedAction.Remove
                Items.RemoveAt(e.OldStartingIndex)
            Case NotifyCollectionChangedAction.Replace
                ' Keeps the existing view model and swaps only its MediaItem, so bindings to that
                ' row survive.
                Items(e.NewStartingIndex).MediaItem = CType(e.NewItems(0), MediaListItem).MediaItem
            Case NotifyCollectionChangedAction.Reset
                Items.Clear()
        End Select

        ' Raised after Items is updated, so listeners see the synced collection.
        RaiseEvent MediaListChangedEvent(sender, e)
    End Sub

    ''' <summary>
    ''' The collection object is never replaced, only its contents, so bindings to Items stay
    ''' attached.
    ''' </summary>
    Private _Items As New ObservableCollection(Of MediaItemViewModel)
    Public ReadOnly Property Items As ObservableCollection(Of MediaItemViewModel)
        Get
            Return _Items
        End Get
    End Property

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Hidden so a view model is always built with a list.
    ''' </summary>
    Private Sub New()

    End Sub

    Public Sub New(mediaList As MediaList)
        ' Goes through the setter so Items is filled at once.
        Me.MediaList = mediaList
    End Sub
End Class

''' <summary>
''' Wraps an artist group with a selection flag for list display, plus derived lists of its artists.
''' </summary>
Public Class SelectableArtistGroup
    Implements INotifyPropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private _IsSelected As Boolean
    Public Property IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(value As Boolean)
            ' Notifies only on a real change.
            If Not _IsSelected.Equals(value) Then
                _IsSelected = value
                NotifyPropertyChanged("IsSelected")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigns through the properties, so their change checks and notifications run here too.
    ''' </summary>
    Public Sub New(ByVal info As ArtistGroupInfo, ByVal isSelected As Boolean)
        MyBase.New
        Me.ArtistGroup = info
        Me.IsSelected = isSelected
    End Sub

    Private _ArtistGroup As ArtistGroupInfo
    Public Property ArtistGroup As ArtistGroupInfo
        Get
            Return _ArtistGroup
        End Get
        Set(value As ArtistGroupInfo)
            ' The computed properties below all read _ArtistGroup, so each is announced along with
            ' it.
            If _ArtistGroup Is Nothing OrElse Not _ArtistGroup.Equals(value) Then
                _ArtistGroup = value
                NotifyPropertyChanged("ArtistGroup")
                NotifyPropertyChanged("IsNewArtistGroup")

                NotifyPropertyChanged("ExistingArtistsSummary")
                NotifyPropertyChanged("ExistingArtists")
                NotifyPropertyChanged("NewArtists")
                NotifyPropertyChanged("NewArtistsSummary")
            End If
        End Set
    End Property


    Public ReadOnly Property IsNewArtistGroup As Boolean
        Get
            ' A missing group or one whose ArtistGroupId is zero counts as new.
            Return _ArtistGroup Is Nothing OrElse _ArtistGroup.ArtistGroupId = 0
        End Get
    End Property

    Public ReadOnly Property ExistingArtists As List(Of ArtistInfo)
        Get
            ' Nothing when the group or its Artists is Nothing, otherwise the artists with a
            ' nonzero ArtistId.
            Return _ArtistGroup?.Artists?.Where(Function(info) info.ArtistId <> 0).ToList()
        End Get
    End Property

    Public ReadOnly Property ExistingArtistsSummary As String
        Get
            Dim artists As List(Of ArtistInfo) = ExistingArtists
            If artists Is Nothing Then
                Return Nothing
            End If
            ' Names "A" and "B" give "A, B". An empty list gives an empty string, not Nothing.
            Return String.Join(", ", artists.Select(Function(info) info.ArtistName))
        End Get
    End Property

    Public ReadOnly Property NewArtists As List(Of ArtistInfo)
        Get
            ' The complement of ExistingArtists: only artists whose ArtistId is zero.
            Return _ArtistGroup?.Artists?.Where(Function(info) info.ArtistId = 0).ToList()
        End Get
    End Property

    Public ReadOnly Property NewArtistsSummary As String
        Get
            Dim artists As List(Of ArtistInfo) = NewArtists
            If artists Is Nothing Then
                Return Nothing
            End If
            Return String.Join(", ", artists.Select(Function(info) info.ArtistName))
        End Get
    End Property
End Class
