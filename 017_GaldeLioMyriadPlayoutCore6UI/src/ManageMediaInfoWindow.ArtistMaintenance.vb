' Runs the artist maintenance actions of the media window: deleting unused artists, merging
' selected artists into one, title-casing selected names, and opening an artist history report.
' Each action starts from _SelectedArtists or _SelectedArtist, asks the user to confirm, records a
' metrics event and awaits the media database. Where the database changes, _AllArtists is
' refreshed before UpdateVisibleArtistsAsync so the visible list is built from current data. A
' count from the result is then reported.
Imports GaldeLio.Common6
Imports System.ComponentModel.DataAnnotations
Imports System.Threading
Imports System.Globalization
Imports System.Windows
Imports Microsoft.VisualBasic.FileIO
Imports System.Threading.Tasks.Task
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.SearchCriteria
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView

Partial Public Class ManageMediaInfoWindow
	Inherits Window

	Private Async Sub DeleteUnusedArtistsAsync()
		MetricsWatcher.TrackEvent("DeleteUnusedArtists")
		If MessageBox.Show(My.Resources.PlayoutStringResources.AreYouSureYouWantToRemoveAllArtistsNotInUseNotInArtistGroupQuestionText,
		                   GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub

		Dim idr = Await MyriadDatabase.Media.DeleteAllUnusedArtistsAsync
		' Any failure message stops here, so the local lists are neither reloaded nor rebuilt.
		If idr.FailOrExceptionMessage > "" Then
			MessageBox.Show($"{idr.ToString}", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
			Exit Sub
		End If

		Await UpdateAllArtistsAsync()
		Await UpdateVisibleArtistsAsync()

		' idr.Result fills the count placeholder of the message.
		MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.ValueUnusedArtistsHaveBeenDeletedText, idr.Result), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
	End Sub

	Private Async Sub MergeArtistsAsync()
		Dim mergeTo As String = Nothing
		Dim selArtIer As ArtistInfo = Nothing

		' A snapshot copy, so later selection changes during the awaits cannot alter the set being
		' merged.
		Dim selArts As List(Of ArtistInfo) = _SelectedArtists.ToList

		' ToList does not return Nothing, so an empty selection is the case that exits here.
		If selArts Is Nothing OrElse selArts.Count = 0 Then Exit Sub

		Dim pd = Metrics.GetPropertiesFromPairsArray("SelectedCount", selArts.Count)
		MetricsWatcher.TrackEvent("MergeArtists", pd, Nothing)

		' AllowFreeText False limits the choice to the passed artists, with the first selected one
		' preselected.
		mergeTo = SelectArtistWindow.Show(Me, selArts, New SelectArtistWindow.SelectArtistParams With {
			.DialogTitle = My.Resources.PlayoutStringResources.MergeArtistsText,
			.SelectedArtistName = selArts.FirstOrDefault.ArtistName,
			.AllowFreeText = False,
			.PromptText = My.Resources.PlayoutStringResources.SelectArtistToMergeAllOthersIntoText})

		If String.IsNullOrWhiteSpace(mergeTo) Then Exit Sub

		' The target is looked up by name, so with duplicate names the first match in _AllArtists
		' is used.
		selArtIer = _AllArtists.Where(Function(x) x.ArtistName = mergeTo).FirstOrDefault
		If selArtIer Is Nothing OrElse
			MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToMergeAllOtherSelectedArtistsIntoDisusedArtistsWillThenBeAutomaticallyRemovedQuestionText, selArtIer.ArtistName),
							GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub


		Dim idr As IntegerResult
		Using hw As New WaitCursor
			idr = Await MyriadDatabase.Media.MergeArtistsAsync(selArts, selArtIer)
		End Using
		' A Nothing result ends the action with no refresh and no message.
		If idr Is Nothing Then Exit Sub

		' Merged artists are dropped from the local list instead of reloading it; the target
		' artist stays. A failed merge may have merged some artists, so the list is read again.
		If idr.FailOrExceptionMessage > "" Then
			Await UpdateAllArtistsAsync()
		Else
			For Each aft As ArtistInfo In selArts
				' Example: with artists 1, 2 and 3 selected and target 2, artists 1 and 3 are
				' removed locally and 2 stays.
				If aft.ArtistId <> selArtIer.ArtistId Then _AllArtists.RemoveAll(Function(x) x.ArtistId = aft.ArtistId)
			Next
		End If
		Await UpdateVisibleArtistsAsync()
		' Keeps the previous selection when the target is not in the visible list, for example
		' when it is filtered out.
		SelectedArtist = If(VisibleArtists.FirstOrDefault(Function(x) x.ArtistId = selArtIer.ArtistId), SelectedArtist)
		If SelectedArtist IsNot Nothing Then
			Try
				ArtistsGridView.ScrollIntoView(SelectedArtist)

			Catch ex As Exception
				'silently ignore errors here
			End Try
		End If

		' The result message comes only after the lists and selection are updated.
		If idr.FailOrExceptionMessage > "" Then
			MessageBox.Show($"{idr.ToString}", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
		Else
			MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.ArtistsHaveBeenMergedMediaItemSWereUpdatedText, idr.Result), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
		End If

	End Sub


	Private Async Sub TitleCaseArtistsAsync()
		Dim selArts As List(Of ArtistInfo) = _SelectedArtists.ToList
		If selArts Is Nothing OrElse selArts.Count = 0 OrElse
			MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToUpdateTheseArtistsToTitleCaseWithExampleQuestionText, selArts.Count),
			                GetApplicationTitle(),
			                MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub

		Dim pd = Metrics.GetPropertiesFromPairsArray("SelectedCount", selArts.Count)
		MetricsWatcher.TrackEvent("TitleCaseArtists", pd, Nothing)

		' The current thread culture decides the casing rules.
		Dim tInfo As TextInfo = Thread.CurrentThread.CurrentCulture.TextInfo

		Dim newN As String
		Dim idr As BooleanResult
		Dim updated = 0
		Using hw As New WaitCursor
			For Each ar1 As ArtistInfo In selArts
				' ToTitleCase leaves all-uppercase words as they are, so names are lowered first:
				' "THE BEATLES" becomes "the beatles" and then "The Beatles".
				newN = tInfo.ToTitleCase(tInfo.ToLower(ar1.ArtistName))
				' A renamed copy goes to the database; the local artist keeps its old name unless
				' the rename succeeds.
				idr = Await MyriadDatabase.Media.RenameArtistAsync(New ArtistInfo(ar1) With {.ArtistName = newN})
				If CommonMethods.IsSuccess(idr) Then
					updated += 1
					ar1.ArtistName = newN
				Else
					' A failure with a message stops the remaining renames, while a failure
					' without one is skipped and the loop goes on.
					If idr?.FailOrExceptionMessage > "" Then
						hw.DisableCursorOverride = True
						MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.Artist0CouldNotBeUpdated1Text, ar1.ArtistName, idr.FailOrExceptionMessage), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
						Exit For
					End If
				End If
			Next
		End Using

		' updated counts only successful renames, including when the loop stopped early.
		MessageBox.Show(
		String.Format(My.Resources.PlayoutStringResources.ArtistsHaveBeenTitleCased0ArtistsWereUpdatedText, updated),
		GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
	End Sub

	Private Async Sub RunArtistHistoryReport()
		If String.IsNullOrWhiteSpace(_SelectedArtist?.ArtistName) Then Exit Sub

		Dim stnId = StationId
		Dim stns = _MyriadDatabase.GetEnabledStationsByType(StationInfo.StationTypeEnum.SilverStone, False)
		' With exactly one enabled station the current StationId is kept unless it is negative;
		' otherwise the user picks a station.
		If stns.Count = 1 Then
			If stnId < 0 Then stnId = stns.FirstOrDefault.StationId
		Else
			stnId = SelectStationWindow.Show(Me, _MyriadDatabase, StationInfo.StationTypeEnum.SilverStone, New SelectStationWindow.SelectStationParams With {
				.ShowChildStations = False,
				.ShowOnAirInformation = False})
		End If
		' A negative id means no station is available or chosen.
		If stnId < 0 Then Exit Sub

		' Information is loaded before the artist is selected, then the window is shown and
		' refreshed.
		Dim his As New MediaItemHistoryWindow(MyriadDatabase, stnId, AppCallback) With {.Owner = Me, .DisplayMode = MediaItemHistoryWindow.DisplayModeEnum.ArtistHistory}
		Await his.LoadInformationAsync(False)
		his.SelectArtistById(_SelectedArtist.ArtistId)
		his.Show()

		his.RefreshDisplayCommand.Execute()
	End Sub

End Class
