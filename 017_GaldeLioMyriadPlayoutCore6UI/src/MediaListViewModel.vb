' Keeps an observable collection of MediaItemViewModel objects in step with a MediaList, and lets
' that list take drag-and-drop. Drops never change Items directly: they insert into or move within
' the MediaList's own Items. The list's ListChangedEvent then mirrors each change into Items by
' index and re-raises it as MediaListChangedEvent. Items is updated by position, so its order must
' match MediaList.Items. Assigning a different MediaList rebuilds Items from scratch.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports System.Windows
Imports GongSolutions.Wpf.DragDrop
Imports GaldeLio.Common6

Public Class MediaListViewModel
    Implements INotifyPropertyChanged, IDropTarget

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub DragOver(dropInfo As IDropInfo) Implements IDropTarget.DragOver
        If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            dropInfo.NotHandled = True
            Return
        End If

        With dropInfo
            .DropTargetAdorner = DropTargetAdorners.Insert

            If _MediaList Is Nothing Then
                .Effects = DragDropEffects.None
                Return
            End If

            ' A drag of several items arrives as a List of view models, and any non-empty list is
            ' offered as a copy.
            Dim itemvmCollection As List(Of MediaItemViewModel) = TryCast(.Data, List(Of MediaItemViewModel))

            If Not (itemvmCollection IsNot Nothing AndAlso itemvmCollection.Count > 0) Then
                ' A single view model already in this list is offered as a move and left to the
                ' library's default handling. One that yields no MediaItem is refused. All other
                ' data falls through to Copy, even if Drop later finds no MediaItem in it.
                If TypeOf .Data Is MediaItemViewModel Then
                    If Items.Contains(.Data) Then
                        .Effects = DragDropEffects.Move
                        .NotHandled = True
                        Return

                    ElseIf DbCoreUIShared.GetMediaItemFromObject(.Data) Is Nothing Then
                        .Effects = DragDropEffects.None
                        Return

                    End If
                End If
            End If

            .Effects = DragDropEffects.Copy
        End With
    End Sub

    Public Sub Drop(dropInfo As IDropInfo) Implements IDropTarget.Drop

        If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            dropInfo.NotHandled = True
            Return
        End If

        With dropInfo

            If _MediaList Is Nothing Then
                .Effects = DragDropEffects.None
                .NotHandled = True
                Return
            End If

            Dim objDropped As Object = .Data

            ' When the data arrives wrapped in a DataObject, this unwraps the library's own format
            ' so that an internal drag is still seen as a view model.
            If TypeOf .Data Is DataObject AndAlso .Data.GetDataPresent(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name) Then
                objDropped = .Data.GetData(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name)
            End If

            If TypeOf objDropped Is MediaItemViewModel Then
                If Items.Contains(DirectCast(objDropped, MediaItemViewModel)) Then
                    ' Only a key state of exactly ControlKey makes a copy; any other state moves
                    ' the item.
                    If .KeyStates = DragDropKeyStates.ControlKey Then
                        .NotHandled = False
                        .Effects = DragDropEffects.Copy

                        Dim intInsert As Integer = .InsertIndex
                        If .DragInfo.SourceIndex < intInsert Then intInsert -= 1

                        ' A DeepCopy of the item is inserted, not the same instance the source row
                        ' uses.
                        Dim mi As MediaItem = DirectCast(objDropped, MediaItemViewModel).MediaItem.DeepCopy()
                        Dim itemType As MediaListItem.ListItemTypeEnum = MediaListItem.ListItemTypeEnum.Single
                        ' The entry becomes a Hook only when the item's hook has length and the
                        ' list is in hook mode. Because this is And, not AndAlso, both sides are
                        ' always evaluated.
                        If mi.Hook.HasLength And _MediaList.HookMode Then
                            itemType = MediaListItem.ListItemTypeEnum.Hook
                        End If

                        _MediaList.Items.Insert(.InsertIndex, New MediaListItem(itemType, mi))
                        Return
                    Else
                        .NotHandled = False
                        .Effects = DragDropEffects.Move

                        Dim intInsert As Integer = .InsertIndex
                        ' Moving forward shifts the target down by one, because Move removes the
                        ' source first. For example, dragging index 1 to InsertIndex 4 lands the
                        ' item at index 3.
                        If .DragInfo.SourceIndex < intInsert Then intInsert -= 1
                        ' The source index comes from Items, which relies on Items matching
                        ' MediaList.Items position for position.
                        _MediaList.Items.Move(Items.IndexOf(DirectCast(objDropped, MediaItemViewModel)), intInsert)
                        Return

                    End If
                End If
            End If

            Dim itemvmCollection As List(Of MediaItemViewModel) = TryCast(objDropped, List(Of MediaItemViewModel))
            If itemvmCollection IsNot Nothing AndAlso itemvmCollection.Count > 0 Then
                ' The dragged list is reversed in place because every item is inserted at the same
                ' InsertIndex. For example, A,B,C dropped at 2 insert C, then B, then A, which
                ' leaves A,B,C in order.
                itemvmCollection.Reverse()
                For Each itemvm As MediaItemViewModel In itemvmCollection
                    Dim mi As MediaItem = DbCoreUIShared.GetMediaItemFromObject(itemvm)
                    ' Entries that yield no MediaItem are skipped without refusing the whole drop.
                    If Not mi Is Nothing Then
                        mi = mi.DeepCopy()
                        Dim itemType As MediaListItem.ListItemTypeEnum = MediaListItem.ListItemTypeEnum.Single
                        If mi.Hook.HasLength And _MediaList.HookMode Then
                            itemType = MediaListItem.ListItemTypeEnum.Hook
                        End If

                        _MediaList.Items.Insert(.InsertIndex, New MediaListItem(itemType, mi))
                    End If
                Next
            Else

                ' Any other single object must convert to a MediaItem; if it doesn't, the drop is
                ' refused and nothing is inserted.
                Dim mi As MediaItem = DbCoreUIShared.GetMediaItemFromObject(.Data)
                If mi Is Nothing Then
                    .Effects = DragDropEffects.None
                    Return
                End If
                mi = mi.DeepCopy()
                Dim itemType As MediaListItem.ListItemTypeEnum = MediaListItem.ListItemTypeEnum.Single
                If mi.Hook.HasLength And _MediaList.HookMode Then
                    itemType = MediaListItem.ListItemTypeEnum.Hook
                End If
                _MediaList.Items.Insert(.InsertIndex, New MediaListItem(itemType, mi))
            End If
        End With
    End Sub

    ''' <summary>
    ''' WithEvents makes the handler below follow whichever list is currently assigned.
    ''' </summary>
    Private WithEvents _MediaList As MediaList

    Public Property MediaList As MediaList
        Get
            Return _MediaList
        End Get
        Set(value As MediaList)
            ' Assigning the same list again raises no notification. Items is refilled from the
            ' new list whenever a different list is assigned.
            If Me._MediaList Is Nothing OrElse Not Me._MediaList.Equals(value) Then
                Me._MediaList = value
                Items.Clear()
                If value IsNot Nothing Then
                    For Each item As MediaListItem In value.Items
                        Items.Add(New MediaItemViewModel(item.MediaItem, True))
                    Next
                End If
                NotifyPropertyChanged("MediaList")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Raised after Items has been updated, and passes on the list's own change arguments.
    ''' </summary>
    Public Event MediaListChangedEvent(mediaList As MediaList, e As NotifyCollectionChangedEventArgs)

    Private Sub _MediaList_ListChangedEvent(sender As MediaList, e As NotifyCollectionChangedEventArgs) Handles _MediaList.ListChangedEvent
        ' Each case repeats the list change on Items at the same index. Replace swaps only the
        ' MediaItem on the existing view model, taken from the first new item. Remove drops the
        ' single view model at OldStartingIndex.
        Select Case e.Action
            Case NotifyCollectionChangedAction.Add
                For Each item As MediaListItem In e.NewItems()
                    Items.Insert(e.NewStartingIndex, New MediaItemViewModel(item.MediaItem, True))
                Next
            Case NotifyCollectionChangedAction.Move
                Items.Move(e.OldStartingIndex, e.NewStartingIndex)
            Case NotifyCollectionChangedAction.Remove
                Items.RemoveAt(e.OldStartingIndex)
            Case NotifyCollectionChangedAction.Replace
                Items(e.NewStartingIndex).MediaItem = DirectCast(e.NewItems()(0), MediaListItem).MediaItem
            Case NotifyCollectionChangedAction.Reset
                Items.Clear()
        End Select
        RaiseEvent MediaListChangedEvent(sender, e)
    End Sub

    Private ReadOnly _Items As New ObservableCollection(Of MediaItemViewModel)
    Public ReadOnly Property Items As ObservableCollection(Of MediaItemViewModel)
        Get
            Return _Items
        End Get
    End Property

    ''' <summary>
    ''' Private, so the class can't be built without a list.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' mediaList must not be Nothing, because the loop reads its Items. The field is set directly,
    ''' so no PropertyChanged is raised during construction.
    ''' </summary>
    Public Sub New(mediaList As MediaList)
        Me._MediaList = mediaList
        For Each item As MediaListItem In Me.MediaList.Items
            Items.Add(New MediaItemViewModel(item.MediaItem, True))
        Next
    End Sub

End Class
