' Navigation and search for the media grid. The visible page is anchored by a base media id. Each
' scroll routine works out a new base id or selected index and checks it with IsMediaIdValid. It
' then calls SetBaseMediaId before UpdateMediaDisplayAsync with PreserveIndex, so the refresh
' reads the new base. Search builds a fresh results view model while IsSearching gates the search
' command, and the jump dialog either jumps or restores the saved view.
#Region "Imports"

Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI.DragDropSupport
Imports GongSolutions.Wpf.DragDrop
Imports Prism.Commands
Imports Telerik.Windows.Controls

#End Region


Partial Public Class MediaGridView
	Inherits UserControl

#Region "ScrollItem"

	''' <summary>
	''' Move the selection one row to the right, ie toward the End, scrolling the view when needed
	''' </summary>
	Private Async Sub ScrollItemRightAsync()
		' Adding _NumberRows to both sides cancels out, so this stops once the selected id is at
		' or past MaxMediaId.
		If _AllViewModelItems.SelectedMediaId + _NumberRows >= MyriadDatabase.MaxMediaId + _NumberRows Then Exit Sub

		Dim selectedIndex As Integer = _AllViewModelItems.SelectedIndex
		' The id one column to the right, for example base 100, index 3, 5 rows gives 108.
		Dim newMediaId As Long = _BaseMediaId + selectedIndex + _NumberRows
		If MyriadDatabase.Media.IsMediaIdValid(CInt(newMediaId)) = False Then Exit Sub

		' If the target index is still inside the loaded items, only the selection moves and no
		' reload is needed.
		If selectedIndex < _AllViewModelItems.Count - _NumberRows Then
			_AllViewModelItems.SelectedIndex = selectedIndex + _NumberRows
			Exit Sub
		End If

		' Otherwise the whole grid shifts one column; PreserveIndex keeps the same index, which
		' now shows the next id.
		Dim newBaseMediaId As Long = _BaseMediaId + _NumberRows
		If MyriadDatabase.Media.IsMediaIdValid(CInt(newBaseMediaId)) = False Then Exit Sub

		SetBaseMediaId(newBaseMediaId, True)
		Await UpdateMediaDisplayAsync(MediaItemSelection.PreserveIndex, False)
	End Sub

#End Region

#Region "ScrollPage"

	''' <summary>
	''' Scroll one full page (_numberOfRows) to the left, ie toward the Start
	''' </summary>
	''' <param name="jumpBy"></param>
	''' <remarks></remarks>
	Private Async Sub ScrollPageLeft(jumpBy As Object)
		Await ScrollPageLeftAsync(jumpBy)
	End Sub

	Public Async Function ScrollPageLeftAsync(jumpBy As Object) As Task(Of Boolean)
		' Already at the start, so nothing scrolls and False is returned.
		If _BaseMediaId <= 1 Then Return False

		Dim newBaseMediaId As Long
		Dim jumpByInt As Integer = 0
		If jumpBy IsNot Nothing Then
			Try
				' A missing, non-numeric or non-positive jumpBy leaves zero, which falls back to a
				' full page of the loaded item count.
				Integer.TryParse(jumpBy.ToString, jumpByInt)
			Catch ex As Exception
			End Try
		End If
		If jumpByInt > 0 Then
			newBaseMediaId = _BaseMediaId - jumpByInt
		Else
			newBaseMediaId = _BaseMediaId - _AllViewModelItems.Count
		End If

		' Clamp to the first id, for example base 10 with 24 items gives -14, which becomes 1.
		If newBaseMediaId < 1 Then
			newBaseMediaId = 1
		End If

		SetBaseMediaId(newBaseMediaId, True)
		Return Await UpdateMediaDisplayAsync(MediaItemSelection.PreserveIndex, False)
	End Function

	''' <summary>
	''' Scroll one full page (_numberOfRows) to the right, ie toward the End
	''' </summary>
	Private Async Sub ScrollPageRight(jumpBy As Object)
		Await ScrollPageRightAsync(jumpBy)
	End Sub

	Public Async Function ScrollPageRightAsync(jumpBy As Object) As Task(Of Boolean)
		Dim newBaseMediaId As Long
		Dim jumpByInt As Integer = 0
		If jumpBy IsNot Nothing Then
			Try
				Integer.TryParse(jumpBy.ToString, jumpByInt)
			Catch ex As Exception
			End Try
		End If
		If jumpByInt > 0 Then
			newBaseMediaId = _BaseMediaId + CInt(jumpBy)
			' Keeps a full page before MaxMediaId, for example max 1000, 24 items, base 990, jump
			' 50 gives min(1040, 976) = 976.
			newBaseMediaId = Math.Min(newBaseMediaId, MyriadDatabase.MaxMediaId - _AllViewModelItems.Count)
		Else
			newBaseMediaId = _BaseMediaId + _AllViewModelItems.Count
		End If

		' A full-page move has no clamp, so an out-of-range base id cancels the scroll instead.
		If MyriadDatabase.Media.IsMediaIdValid(CInt(newBaseMediaId)) = False Then Return False

		SetBaseMediaId(newBaseMediaId, True)
		Return Await UpdateMediaDisplayAsync(MediaItemSelection.PreserveIndex, False)
	End Function

#End Region

#Region "SearchMedia"

	Private Async Sub SearchMediaAsync()
		Dim searchResults As IMedia.SearchMediaResults
		Using New WaitCursor()
			Me.IsSearching = True
			Me.SearchMediaCommand.RaiseCanExecuteChanged()
			Dim searchMediaText = _SearchMediaParams.BasicSearchText
			' Search text is added to the current user's recent searches only when a user is set.
			If _CurrentUser IsNot Nothing AndAlso searchMediaText > "" Then
				_CurrentUser.Preferences.MediaLibrary.AddRecentSearchText(searchMediaText)
				_SearchMediaParams.BasicSearchText = searchMediaText
			End If
			_SearchMediaParams.StationId = _StationId
			_SearchMediaParams.AttributesStationId = _AttributesStationId
			' Or adds the AccessedBy flag and keeps any flags already requested.
			_SearchMediaParams.AdditionalInfo = _SearchMediaParams.AdditionalInfo Or MediaItemAdditionalInfoEnum.AccessedBy
			searchResults = Await MyriadDatabase.Media.SearchMediaAsync(_SearchMediaParams)
			' When there are no results, the previous SearchResultsMediaItemsViewModel stays in
			' place.
			If searchResults?.Items IsNot Nothing Then
				Dim results As New MediaItemsViewModel
				For Each mediaItem In searchResults.Items
					Dim mivm As New MediaItemViewModel(mediaItem, False)
					DbCoreShared.SetMediaItemViewModelFromDatabase(mivm, MyriadDatabase, StationId, AttributesStationId)
					results.Add(mivm)
				Next
				Me.SearchResultsMediaItemsViewModel = results
			End If
		End Using
		' Clearing IsSearching and raising CanExecuteChanged lets the search command enable again.
		Me.IsSearching = False
		Me.SearchMediaCommand.RaiseCanExecuteChanged()
	End Sub

#End Region

#Region "ShowJumpToId"

	Public Async Sub ShowJumpToIdAsync()
		If _MyriadDatabase?.Media IsNot Nothing Then
			Using jt As New JumpToMediaWindow(0, _LastSelectedMediaId, _MyriadDatabase.Media)
				Dim j = jt
				If _TilePreferences IsNot Nothing AndAlso _TilePreferences.ShowPreviewOnJump Then
					' The preview callback is attached only when the tile preferences ask for a
					' preview while jumping.
					j.SelectionChangedCallback = New JumpToMediaWindow.SelectionChangedCallbackDelegate(AddressOf ShowPreviewDuringJumpCallback)
				End If
				With j
					' The digit count of MaxMediaId, for example 99999 gives 5.
					.MaxMediaIdLength = CShort(MyriadDatabase.MaxMediaId.ToString.Length)
				End With
				' The current base and index are saved so that cancelling can restore the view the
				' preview may have moved.
				Dim originalBaseMediaId As Long = _BaseMediaId
				Dim originalIndex As Integer = _AllViewModelItems.SelectedIndex
				HelperWpf.CenterOverElement(jt, Me)
				Dim jumpResult = j.ShowDialog()
				If jumpResult Then
					Dim newMediaid As Integer = j.MediaId
					JumpToMediaId(newMediaid)
				Else
					SetBaseMediaId(originalBaseMediaId, True)
					' The saved index is cast to MediaItemSelection so the refresh reselects the
					' original row.
					Await UpdateMediaDisplayAsync(CType(originalIndex, MediaItemSelection), False)
				End If
			End Using
		End If
	End Sub 'ShowJumpToId

#End Region
End Class 'MediaGridView
