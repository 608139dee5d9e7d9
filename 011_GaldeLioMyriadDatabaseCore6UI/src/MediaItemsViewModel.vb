' Holds an observable list of media item view models and keeps one selection, which can be read or
' set as an item, an index or a media id. The selection exists only in each item's IsSelected
' flag. When a setter changes it, the setter clears the other flags, raises property-changed for
' all three selection properties and raises SelectedMediaItemChangedEvent. The class is also a
' GongSolutions drop target. DragOver chooses the effect and adorner, and Drop either reorders
' rows, moves media between per-station slots, or adds outside media. Preview events let listeners
' refuse outside media by setting Handled.
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports GongSolutions.Wpf.DragDrop
Imports GaldeLio.Common6.UI
Imports System.Runtime.Serialization
Imports Prism.Commands

Public Class MediaItemsViewModel
	Inherits ObservableCollection(Of MediaItemViewModel)
	Implements IDropTarget
	Implements IDisposable

	Public Event SelectedMediaItemChangedEvent(sender As MediaItemsViewModel, selectedItem As MediaItemViewModel)
	''' <summary>
	''' Bound to SelectItem, so a command with a Nothing parameter leaves the selection as it is.
	''' </summary>
	Public ReadOnly Property SelectItemCommand As New DelegateCommand(Of MediaItemViewModel)(AddressOf SelectItem)

	Public Sub SelectItem(item As MediaItemViewModel)
		' Nothing is ignored here, whereas setting SelectedItem to Nothing clears every flag.
		If item Is Nothing Then
		Else
			SelectedItem = item
		End If
	End Sub

	Public Property SelectedIndex As Integer
		Get
			' If several items are flagged, the one with the lowest index is reported, and -1
			' means none.
			Dim selected = Items.ToList.Where(Function(mv) mv.IsSelected).Select(Function(mv) mv)
			If selected Is Nothing OrElse Not selected.Any Then Return -1
			Return Me.IndexOf(selected.ToArray()(0))
		End Get
		Set(value As Integer)
			' A value past the last index changes nothing and raises nothing. For example, with
			' Count 5, a value of 5 is ignored, while -1 clears every flag and reports Nothing.
			If value <= Count - 1 Then
				' The item already at value keeps its flag, so it is not toggled off and on again.
				Dim itemsToUnselect = Items.ToList.Where(Function(mv) mv.IsSelected And Not IndexOf(mv) = value).Select(Function(mv) mv)
				For Each mv As MediaItemViewModel In itemsToUnselect
					mv.IsSelected = False
				Next
				If value >= 0 Then
					Items(value).IsSelected = True
				End If


				' All three names are raised because each is derived from the same flags.
				Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedIndex"))
				Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedMediaId"))
				Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedItem"))

				RaiseEvent SelectedMediaItemChangedEvent(Me, If(value < 0, Nothing, Items(value)))
			End If
		End Set
	End Property

	Public Property SelectedMediaId As Integer
		Get
			' Items without a MediaItem are skipped, and 0 is returned when nothing is selected,
			' so id 0 also reads as no selection.
			Dim selectedIds = Items.ToList.Where(Function(mv) mv.MediaItem IsNot Nothing AndAlso mv.IsSelected).Select(Function(mv) mv.MediaItem.MediaId)
			If selectedIds Is Nothing OrElse Not selectedIds.Any Then Return 0
			Return selectedIds.FirstOrDefault
		End Get
		Set(value As Integer)


			' Setting the id that is already selected does nothing and raises no events. For
			' example, with id 7 selected, setting 7 is a no-op.
			If Not SelectedMediaId.Equals(value) Then

				Dim itemsToUnselect = Items.ToList.Where(Function(mv) mv.MediaItem IsNot Nothing AndAlso mv.IsSelected AndAlso Not mv.MediaItem.MediaId.Equals(value)).Select(Function(mv) mv)
				For Each mv As MediaItemViewModel In itemsToUnselect
					mv.IsSelected = False
				Next
				If value >= 0 Then
					' Only the first item with the id is flagged, and when no item matches, no
					' notifications are raised.
					Dim matches = Items.ToList.Where(Function(mv) mv.MediaItem IsNot Nothing AndAlso mv.MediaItem.MediaId.Equals(value)).Select(Function(mv) mv)
					If matches IsNot Nothing AndAlso matches.Any Then
						matches.First.IsSelected = True

						Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedIndex"))
						Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedMediaId"))
						Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedItem"))

						RaiseEvent SelectedMediaItemChangedEvent(Me, matches.First)
					End If

				Else
					' A negative id only clears the flags and reports Nothing as the selected
					' item.
					Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedIndex"))
					Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedMediaId"))
					Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedItem"))

					RaiseEvent SelectedMediaItemChangedEvent(Me, Nothing)

				End If
			End If
		End Set
	End Property

	Public Property SelectedItem As MediaItemViewModel
		Get
			Return Items.ToList.Where(Function(mv) mv IsNot Nothing AndAlso mv.IsSelected).Select(Function(mv) mv).FirstOrDefault
		End Get
		Set(value As MediaItemViewModel)
			' Each flag is set to whether the item is the same reference as value. Nothing, or an
			' item not in the list, therefore clears all flags, yet value is still passed to the
			' event. This setter notifies even when nothing changed.
			Items.ToList.Select(Function(mv) mv).ToList.ForEach(Sub(i) i.IsSelected = i Is value)
			Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedIndex"))
			Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedMediaId"))
			Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedItem"))

			RaiseEvent SelectedMediaItemChangedEvent(Me, value)
		End Set
	End Property

	Function IndexOfMediaId(mediaId As Integer) As Integer
		' Matches on the view model's own MediaId rather than MediaItem.MediaId, and returns the
		' index of the first match or -1.
		Dim matches = Items.ToList.Where(Function(m) m.MediaId.Equals(mediaId)).Select(Function(mediaViewItem) mediaViewItem)
		If matches.Count = 0 Then Return -1
		Return Me.IndexOf(matches.First)
	End Function

	Function ContainsMediaId(mediaId As Integer) As Boolean
		Return Items.ToList.Where(Function(m) m.MediaId.Equals(mediaId)).Select(Function(mediaViewItem) mediaViewItem).Count > 0
	End Function

	''' <summary>
	''' The preview events let handlers refuse a drop by setting Handled, and
	''' DropDropItemChangedEvent reports a completed change.
	''' </summary>
	Public Event DragOverPreviewEvent(sender As MediaItemsViewModel, e As DragDropEventArgs)
	Public Event DragDropPreviewEvent(sender As MediaItemsViewModel, e As DragDropEventArgs)
	Public Event DropDropItemChangedEvent(sender As MediaItemsViewModel, e As DragDropEventArgs)

	''' <summary>
	''' When True, any drag aimed between rows, including a reorder, gets no effect. Per-station
	''' slots still accept drops.
	''' </summary>
	Public Property InhibitDragDropNewItems As Boolean = False

	Public Sub DragOver(dropInfo As IDropInfo) Implements IDropTarget.DragOver

		If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
			dropInfo.NotHandled = True
		ElseIf TypeOf dropInfo.Data Is PerStationMediaItemViewModel AndAlso Not DirectCast(dropInfo.Data, PerStationMediaItemViewModel).IsEnabled Then
			dropInfo.NotHandled = False
			dropInfo.Effects = DragDropEffects.None
		Else
			With dropInfo
				' Dropping onto a per-station slot replaces its media, so the slot is highlighted.
				' Other targets show an insertion line.
				If TypeOf .TargetItem Is PerStationMediaItemViewModel Then
					.DropTargetAdorner = GongSolutions.Wpf.DragDrop.DropTargetAdorners.Highlight
				Else
					If InhibitDragDropNewItems Then
						.Effects = DragDropEffects.None
						Exit Sub
					End If
					.DropTargetAdorner = GongSolutions.Wpf.DragDrop.DropTargetAdorners.Insert
				End If

				' Rows already in this list show a move and skip the preview event.
				If TypeOf .Data Is MediaItemViewModel AndAlso Items.Contains(CType(.Data, MediaItemViewModel)) Then
					.Effects = DragDropEffects.Move
					.NotHandled = True
					Exit Sub
				End If

				' Any other data must yield a MediaItem through DbCoreUIShared, or the drag is
				' refused.
				Dim mi As MediaItem = DbCoreUIShared.GetMediaItemFromObject(.Data)
				If mi Is Nothing Then
					.Effects = DragDropEffects.None
					Exit Sub
				End If
				Dim e As New DragDropEventArgs(mi)
				' If a listener sets Handled, the drop is refused; otherwise the media is copied
				' in.
				RaiseEvent DragOverPreviewEvent(Me, e)
				If e.Handled Then
					.Effects = DragDropEffects.None
				Else
					.Effects = DragDropEffects.Copy
				End If
			End With
		End If
	End Sub

	Public Sub Drop(dropInfo As IDropInfo) Implements IDropTarget.Drop

		Dim mi As MediaItem
		If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
			dropInfo.NotHandled = True
		ElseIf TypeOf dropInfo.Data Is PerStationMediaItemViewModel AndAlso Not DirectCast(dropInfo.Data, PerStationMediaItemViewModel).IsEnabled Then
			dropInfo.NotHandled = True
			dropInfo.Effects = DragDropEffects.None
		Else
			With dropInfo
				' Reordering is detected from DragInfo.Data, the source of the drag.
				If TypeOf .DragInfo?.Data Is MediaItemViewModel AndAlso Items.Contains(CType(.DragInfo.Data, MediaItemViewModel)) Then
					.NotHandled = False
					.Effects = DragDropEffects.Move
					If TypeOf dropInfo.DragInfo.Data Is PerStationMediaItemViewModel Then
						Dim p1 As PerStationMediaItemViewModel = TryCast(dropInfo.DragInfo.Data, PerStationMediaItemViewModel)
						Dim p2 As PerStationMediaItemViewModel = TryCast(dropInfo.TargetItem, PerStationMediaItemViewModel)
						' Slot-to-slot drops move the media into the target and empty the source.
						' Dropping a slot on itself, or on something that is not a slot, changes
						' nothing.
						If p1 IsNot Nothing AndAlso p2 IsNot Nothing AndAlso p1 IsNot p2 Then
							p2.MediaItem = p1.MediaItem
							p1.MediaItem = Nothing
							RaiseEvent DropDropItemChangedEvent(Me, New DragDropEventArgs(p2.MediaItem))
						End If
					Else
						Try
							' Any exception from IndexOf or Move, such as one caused by an
							' out-of-range index, is swallowed.
							Dim fromIndex = Items.IndexOf(CType(dropInfo.DragInfo.Data, MediaItemViewModel))
							If fromIndex < .InsertIndex Then
								' Move removes the item before reinserting it, so an index
								' past the source drops by one. For example, item 0 dropped
								' after item 2 gives InsertIndex 3 and Move(0, 2), which
								' leaves it just after that item.
								Move(fromIndex, .InsertIndex - 1)
							Else
								' Moving up uses InsertIndex unchanged. For example, item 3
								' dropped before item 1 gives Move(3, 1).
								Move(fromIndex, .InsertIndex)
							End If
						Catch ex As Exception

						End Try
					End If
				Else
					' Data from outside the list is converted to a MediaItem, and the conversion
					' must succeed before listeners are asked.
					mi = DbCoreUIShared.GetMediaItemFromObject(.Data)
					If mi Is Nothing Then
						.Effects = DragDropEffects.None
						Exit Sub
					End If
					Dim e As New DragDropEventArgs(mi)
					RaiseEvent DragDropPreviewEvent(Me, e)
					If e.Handled Then
						.Effects = DragDropEffects.None
					Else
						Try
							' A slot target receives the media in place, while other targets get a
							' new row at InsertIndex. If either step throws, the change event is
							' skipped.
							If TypeOf dropInfo.TargetItem Is PerStationMediaItemViewModel Then
								CType(dropInfo.TargetItem, PerStationMediaItemViewModel).MediaItem = mi
							Else
								Insert(.InsertIndex, New MediaItemViewModel(mi, True))
							End If
							RaiseEvent DropDropItemChangedEvent(Me, New DragDropEventArgs(mi))
						Catch ex As Exception

						End Try

					End If
				End If
			End With
		End If
	End Sub

	''' <summary>
	''' Carries the dragged MediaItem and the Handled flag that handlers set to refuse a drop. Its
	''' constructors are not public, so only this assembly creates instances.
	''' </summary>
	Public Class DragDropEventArgs
		Inherits EventArgs

		<DataMember(EmitDefaultValue:=False)> Public Property Handled As Boolean
		<DataMember(EmitDefaultValue:=False)> Public Property MediaItem As MediaItem

		Private Sub New()
		End Sub

		Friend Sub New(item As MediaItem)
			Me.MediaItem = item
		End Sub

	End Class

	Public Sub New()
	End Sub

	Public Sub New(list As IEnumerable(Of MediaItemViewModel))
		MyBase.New(list)
	End Sub

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				' Clears the inner Items list directly, so no CollectionChanged is raised. The
				' flag makes a second Dispose call do nothing.
				Me.Items.Clear()
			End If
		End If
		Me.disposedValue = True
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
	End Sub

	' To detect redundant calls
	Private disposedValue As Boolean = False        ' IDisposable
End Class
