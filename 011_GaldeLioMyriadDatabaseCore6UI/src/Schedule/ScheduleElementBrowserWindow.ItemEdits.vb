' Creates, renames and re-dates schedule elements for the browser window, choosing behaviour from
' ScheduleElementType and acting on SelectedItem and AllItems. New items are prepared here and
' handed to separate editor windows, while rename and date changes update the selected item in
' memory, write it with ScheduleStorage.WriteClockAssignmentSetAsync and call RefreshItemsAsync on
' success. Each handler is an Async Sub, so the caller cannot await it or observe its exceptions.
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule.Rules
Namespace Schedule
Partial Public Class ScheduleElementBrowserWindow
	Inherits Window

	''' <summary>
	''' Clock assignment sets get a validated name and open in a non-modal ClockAssignmentSetWindow
	''' owned by this window's owner; station rules open with freshly generated rules; both clock
	''' types go through a modal settings dialog and then an editor.
	''' </summary>
	Private Async Sub NewItem()
		Select Case ScheduleElementType
			Case MyriadDatabaseCore6.Schedule.Storage.ScheduleElementTypeEnum.ClockAssignmentSet
				Dim NewSetName As String = DatabaseResources.NewClockAssignmentSetText
				If GoodInputbox.Show(Me, DatabaseResources.EnterNameForThisNewSetColonText, NewSetName, NewSetName, DatabaseResources.NewClockAssignmentSetText,
								  New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.TextAllowed, 255)) Then
					If String.IsNullOrWhiteSpace(NewSetName) Then
						MessageBox.Show(DatabaseResources.YouMustEnterNewNameForThisClockAssignmentSetText,
									 GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
						Exit Select
					End If
					' The name is compared only against the items currently loaded in AllItems.
					If AllItems.Where(Function(s) s.ElementName = NewSetName).Any Then
						MessageBox.Show(String.Format(DatabaseResources.ThereIsAlreadyValueCalledValueText, EnumDescription(ScheduleElementType), NewSetName),
									GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
						Exit Select
					End If

					Dim New_ClockAssignmentSet_Window As New ClockAssignmentSetWindow(_MyriadDatabase,
																					  _StationInfo,
																					  CurrentUser,
																					  _DirectoryDatabase,
																					  _AppCallback,
																					  -1) With {.Owner = Owner}
					' The station id and name are filled in after construction but before Show, so
					' the window opens with them already set.
					With New_ClockAssignmentSet_Window.AssignmentViewModel.ClockAssignmentSet
						.StationId = StationInfo.StationId
						.SetName = NewSetName
					End With
					New_ClockAssignmentSet_Window.Show()
				End If
			Case MyriadDatabaseCore6.Schedule.Storage.ScheduleElementTypeEnum.StationRules
				' If the settings or their Scheduling part are missing, the null-conditional chain
				' gives Nothing and the window receives an empty nullable.
				Dim EnableVirtualCategories As Boolean? = _MyriadDatabase.GetStationSettings(_StationInfo.StationId, True)?.Scheduling?.EnableVirtualCategories
				Dim StationRulesWindow As New StationRulesWindow(_MyriadDatabase, _StationInfo, CurrentUser, SchedulePlusFeaturesEnabled, EnableVirtualCategories) With {
					.StationRules = _MyriadDatabase.ScheduleStorage.GetNewStationRules(_StationInfo.StationId, SchedulePlusFeaturesEnabled, True),
					.Owner = Owner
				}
				StationRulesWindow.Show()

			Case MyriadDatabaseCore6.Schedule.Storage.ScheduleElementTypeEnum.Clock, MyriadDatabaseCore6.Schedule.Storage.ScheduleElementTypeEnum.Clock_SchedulePlus
				' The clock is created before the dialog, so cancelling simply abandons it.
				Dim NewClock As Clock = _MyriadDatabase.ScheduleStorage.GetNewClock(StationInfo.FamilyStationId)

				Dim AddNewClockWindow As New AddNewClockWindow(MyriadDatabase, StationInfo, CurrentUser) With {
					.Owner = Me
				}
				' ShowDialog returns a nullable Boolean; comparing with True treats both False and
				' Nothing as cancel.
				If AddNewClockWindow.ShowDialog <> True Then Exit Select
				Dim NewClockSettings As NewClockSettings = AddNewClockWindow.NewClockSettings
				' The clock must be populated from the chosen settings before the editor is built
				' from it.
				Await MyriadDatabase.ScheduleStorage.PopulateClockWithSettingsAsync(NewClock, NewClockSettings)

				Using _WaitCursor As New WaitCursor
					Dim EnableClockSettings As EditClockWindow.EnableClockSettingsFlags = EditClockWindow.EnableClockSettingsFlags.All
					' StoreClockInDatabase is set so the editor itself persists the clock; the
					' wait cursor ends once the non-modal Show returns.
					Dim NewEditClockWindow As New EditClockWindow(_MyriadDatabase, _StationInfo, NewClock, EnableClockSettings, SchedulePlusFeaturesEnabled, _DirectoryDatabase, CurrentUser, Nothing) With {
						.Owner = Me,
						.StoreClockInDatabase = True
					}
					HelperWpf.CenterOverElement(NewEditClockWindow, Me)
					NewEditClockWindow.Show()
				End Using
		End Select
	End Sub

	''' <summary>
	''' Renames the selected item after validating the new name, restoring the old values if the
	''' write reports a failure.
	''' </summary>
	Private Async Sub RenameItemAsync()
		If SelectedItem Is Nothing Then Exit Sub
		'Here we only can rename ClockAssignmentSet.
		Dim theSetName As String = SelectedItem.ElementName
		' theSetName starts as the current name and is read afterwards as the entered name.
		If GoodInputbox.Show(Me, String.Format(DatabaseResources.EnterNewNameForValueColonText, SelectedItem.ElementName), theSetName, theSetName, DatabaseResources.RenameItemText,
						  New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.TextAllowed, 255)) Then
			If String.IsNullOrWhiteSpace(theSetName) Then
				MessageBox.Show(DatabaseResources.YouMustEnterNewNameForThisItemText,
								 GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
				Exit Sub
			End If
			' Keeping the same name matches the selected item itself, so it is rejected as a
			' duplicate.
			If AllItems.Where(Function(s) s.ElementName = theSetName).Any Then
				MessageBox.Show(String.Format(DatabaseResources.ThereIsAlreadyValueCalledValueText, EnumDescription(ScheduleElementType), theSetName),
							GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
				Exit Sub
			End If
			Dim RenamedSet As ClockAssignmentSetInfo = CType(SelectedItem, ClockAssignmentSetInfo)
			' The old name and timestamp are kept so the in-memory item can be restored if the
			' write fails.
			Dim OldSetName As String = RenamedSet.SetName
			Dim OldLastModifiedDateTimeUtc = RenamedSet.LastModifiedDateTimeUtc
			With RenamedSet
				.SetName = theSetName
				.LastModifiedDateTimeUtc = Date.UtcNow
			End With
			Dim A As BooleanResult = Await _MyriadDatabase.ScheduleStorage.WriteClockAssignmentSetAsync(RenamedSet, WriteFlags.UpdateLastModifiedTime)
			' In VB a Nothing string compares equal to an empty one, so a null result or an empty
			' message both count as success.
			If A?.FailOrExceptionMessage > "" Then
				RenamedSet.SetName = OldSetName
				RenamedSet.LastModifiedDateTimeUtc = OldLastModifiedDateTimeUtc
				MessageBox.Show(String.Format("{0}", A.ToString()),
								GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
			Else
				' The refresh is started without awaiting it.
				RefreshItemsAsync()
			End If

		End If
	End Sub

	''' <summary>
	''' Lets the user pick a start and end for a non-default date-limited item, rejects ranges that
	''' overlap another item, then stores the range in UTC.
	''' </summary>
	Private Async Sub SetDatesItemAsync()
		If SelectedItem Is Nothing Then Exit Sub
		If Not TypeOf SelectedItem Is IScheduleElementDateLimited Then Exit Sub
		If SelectedItem.IsDefault Then
			MessageBox.Show(DatabaseResources.YouCannotSetDatesForDefaultItemText,
							GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
			Exit Sub
		End If
		Dim IScheduleElementDateLimited As IScheduleElementDateLimited = CType(SelectedItem, IScheduleElementDateLimited)

		Dim NewStartDateTimeLocal As Date = IScheduleElementDateLimited.StartDateTimeUtc.ToLocalTime
		Dim NewEndDateTimeLocal As Date = IScheduleElementDateLimited.EndDateTimeUtc.ToLocalTime

		' An unset start (Date's default value) gets a proposed range one week ahead: if
		' StartOfWeek gives Monday 00:00 of this week, the proposal runs from next Monday 00:00 to
		' the following Sunday 23:59:59.
		If IScheduleElementDateLimited.StartDateTimeUtc = Nothing Then
			NewStartDateTimeLocal = StartOfWeek(Date.Now).AddDays(7)
			NewEndDateTimeLocal = NewStartDateTimeLocal.AddDays(7).AddSeconds(-1)
		End If
		Dim SelectDateTimeRangeWindowParams As New Common6.UI.SelectDateTimeWindow.SelectDateTimeWindowParams With {
			  .TimeCanOnlySelectHours = True,
			  .ShowSeconds = False}
		If Not SelectDateTimeRangeWindow.Show(Me,
										 NewStartDateTimeLocal,
										 NewEndDateTimeLocal,
										 Localisation.My.Resources.DateTimeResources.SelectDateRangeText,
										 Localisation.My.Resources.DateTimeResources.SelectDateRangeText,
										 SelectDateTimeRangeWindowParams) Then Exit Sub

		' Marking both values as local makes the comparisons below and ToUniversalTime treat them
		' as local time.
		NewStartDateTimeLocal = DateTime.SpecifyKind(NewStartDateTimeLocal, DateTimeKind.Local)
		NewEndDateTimeLocal = DateTime.SpecifyKind(NewEndDateTimeLocal, DateTimeKind.Local)

		' Two ranges overlap when the other starts before the new end and ends after the new
		' start; a range ending Monday 00:00 and one starting Monday 00:00 do not overlap.
		Dim AlreadyExists = AllItems.Select(Function(s) CType(s, ClockAssignmentSetInfo)) _
			.Where(Function(c) c IsNot SelectedItem _
			 AndAlso c.StartDateTimeUtc.ToLocalTime < NewEndDateTimeLocal _
			 AndAlso c.EndDateTimeUtc.ToLocalTime > NewStartDateTimeLocal).FirstOrDefault

		If AlreadyExists IsNot Nothing Then
			MessageBox.Show(String.Format(DatabaseResources.NewDateRangeOverlapsWithText, AlreadyExists.ElementName),
							GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
			Exit Sub
		End If

		' The item is changed before the write, and the values are not restored if the write
		' fails.
		IScheduleElementDateLimited.StartDateTimeUtc = NewStartDateTimeLocal.ToUniversalTime
		IScheduleElementDateLimited.EndDateTimeUtc = NewEndDateTimeLocal.ToUniversalTime

		' Only clock assignment sets are written here; other date-limited types keep the new dates
		' in memory only.
		Select Case ScheduleElementType
			Case MyriadDatabaseCore6.Schedule.Storage.ScheduleElementTypeEnum.ClockAssignmentSet
				Dim A As BooleanResult = Await _MyriadDatabase.ScheduleStorage.WriteClockAssignmentSetAsync(CType(SelectedItem, ClockAssignmentSetInfo), WriteFlags.None)
				If A?.FailOrExceptionMessage > "" Then
					MessageBox.Show(String.Format("{0}", A.ToString()),
								GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
				Else
					RefreshItemsAsync()
				End If
		End Select
		' Clearing the local variable has no effect on the item itself.
		IScheduleElementDateLimited = Nothing
	End Sub

	''' <summary>
	''' Clears the date range of a non-default date-limited item after confirmation, returning it to
	''' the unset state that SetDatesItemAsync treats as having no dates.
	''' </summary>
	Private Async Sub ResetDatesAsync()
		If SelectedItem Is Nothing Then Exit Sub
		If Not TypeOf SelectedItem Is IScheduleElementDateLimited Then Exit Sub
		If SelectedItem.IsDefault Then
			MessageBox.Show(DatabaseResources.YouCannotResetDatesForDefaultItemText,
							GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
			Exit Sub
		End If
		Dim IScheduleElementDateLimited As IScheduleElementDateLimited = CType(SelectedItem, IScheduleElementDateLimited)
		' An already unset item exits without asking; otherwise the question defaults to No, and
		' answering No cancels.
		If IScheduleElementDateLimited.StartDateTimeUtc = Nothing OrElse
		MessageBox.Show(String.Format(DatabaseResources.AreYouSureYouWantToResetDateRangeFor0QuestionText, IScheduleElementDateLimited.ElementName),
						GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
		IScheduleElementDateLimited.StartDateTimeUtc = Nothing
		IScheduleElementDateLimited.EndDateTimeUtc = Nothing
		Select Case ScheduleElementType
			Case MyriadDatabaseCore6.Schedule.Storage.ScheduleElementTypeEnum.ClockAssignmentSet
				' The write and refresh follow the same success rule as in SetDatesItemAsync.
				Dim A As BooleanResult = Await _MyriadDatabase.ScheduleStorage.WriteClockAssignmentSetAsync(CType(SelectedItem, ClockAssignmentSetInfo), WriteFlags.None)
				If A?.FailOrExceptionMessage > "" Then
					MessageBox.Show(String.Format("{0}", A.ToString()),
							GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
				Else
					RefreshItemsAsync()
				End If
		End Select
		IScheduleElementDateLimited = Nothing
	End Sub
End Class
End Namespace
