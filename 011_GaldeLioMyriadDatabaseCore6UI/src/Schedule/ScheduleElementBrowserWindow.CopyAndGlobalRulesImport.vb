' Copies the selected schedule element so it can be edited as a new item, and imports global rules
' from a Myriad v4 SE database as station rules. CopyItemAsync reads a fresh copy of the selected
' station rules, clock or clock assignment set from ScheduleStorage. It clears that copy's stored
' identity and hands it to EditItemMethodDelegate, so nothing is saved here.
' ExecuteImportGlobalRulesFromAutoTrackAsync checks the chosen database, asks for confirmation and
' runs the legacy import. It then refreshes the list.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage.SearchCriteria
Imports GaldeLio.MyriadDatabaseCore6.Schedule.SystemCategories
Imports GaldeLio.MyriadDatabaseCore6.Song
Imports GaldeLio.MyriadDatabaseCore6.Storage
Imports Telerik.Windows

Namespace Schedule
Partial Public Class ScheduleElementBrowserWindow
	Inherits Window

#Region "Private Methods"

	''' <summary>
	''' Async Sub, so callers cannot await it, and exceptions from the storage reads are not caught
	''' here.
	''' </summary>
	Private Async Sub CopyItemAsync()

		If SelectedItem Is Nothing Then

			Return

		End If

		Select Case ScheduleElementType

			Case ScheduleElementTypeEnum.StationRules

				Dim stationRules = Await _MyriadDatabase.ScheduleStorage.ReadStationRulesAsync(SelectedItem.ElementReference, False)

				If stationRules Is Nothing Then

					Return

				End If

				' Resetting the reference and Guid detaches the copy from the source record.
				' Clearing IsDefault keeps the copy from also claiming default status.
				stationRules.RulesReference = 0
				stationRules.Guid = Guid.NewGuid
				stationRules.IsDefault = False
				stationRules.RulesName = String.Format(DatabaseResources.CopyOfValueText, stationRules.RulesName)

				' If the user cancels, the method returns before the set references are zeroed.
				' Only the in-memory copy was altered.
				If GoodInputBox.Show(Me, DatabaseResources.WhatDoYouWantToCallThisCopyQuestionText, stationRules.RulesName, stationRules.RulesName, DatabaseResources.CopyClockAssignmentSetText) = False Then

					Return

				End If

				'Zap any items IDs
				If stationRules.SongCategoriesRuleSet IsNot Nothing Then

					' Each song category rule set entry loses its SetReference, so the copied sets
					' do not point at the source's rows.
					For Each item In stationRules.SongCategoriesRuleSet.Values

						item.SetReference = 0

					Next

				End If

				'Zap any items IDs
				If stationRules.LinkCategoriesRuleSet IsNot Nothing Then

					For Each item In stationRules.LinkCategoriesRuleSet.Values

						item.SetReference = 0

					Next

				End If

				EditItemMethodDelegate?.Invoke(Me, StationInfo, stationRules)

			Case ScheduleElementTypeEnum.Clock, ScheduleElementTypeEnum.ClockForecast

				' The clock is read with the attributes id of the current station.
				Dim clock = Await _MyriadDatabase.ScheduleStorage.ReadClockAsync(SelectedItem.ElementReference, Nothing, _MyriadDatabase.GetStationAttributesId(StationInfo.StationId), False, False)

				If clock Is Nothing Then

					Return

				End If

				clock.ClockReference = 0
				clock.Guid = Guid.NewGuid
				' Only the Deleted bit is cleared and other status flags are kept. A status
				' holding Deleted plus another flag ends up with just the other flag.
				clock.ItemStatus = clock.ItemStatus And Not ItemStatusFlags.Deleted

				' A name containing "(Deleted", in any letter case, is passed through ParseLine on
				' that marker before the copy prefix is added.
				If clock.ClockName.IndexOf("(Deleted", StringComparison.InvariantCultureIgnoreCase) >= 0 Then

					clock.ClockName = ParseLine(clock.ClockName, 0, "(Deleted", 0)

				End If

				' Unlike the other two types, clocks get no naming prompt.
				clock.ClockName = String.Format(DatabaseResources.CopyOfValueText, clock.ClockName)

				EditItemMethodDelegate?.Invoke(Me, StationInfo, clock)

			Case ScheduleElementTypeEnum.ClockAssignmentSet

				Dim clockAssignmentSet = Await _MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetAsync(SelectedItem.ElementReference, StationInfo.StationId, False)

				If clockAssignmentSet Is Nothing Then

					Return

				End If

				'Clean the ClockAssignmentSet up
				If clockAssignmentSet.SetName.IndexOf("(Deleted", StringComparison.InvariantCultureIgnoreCase) >= 0 Then

					clockAssignmentSet.SetName = ParseLine(clockAssignmentSet.SetName, 0, "(Deleted", 0)

				End If

				clockAssignmentSet.SetName = String.Format(DatabaseResources.CopyOfValueText, clockAssignmentSet.SetName)

				' The identity reset and the edit call happen only if the user confirms the name.
				If GoodInputBox.Show(Me, DatabaseResources.WhatDoYouWantToCallThisCopyQuestionText, clockAssignmentSet.SetName, clockAssignmentSet.SetName, DatabaseResources.CopyClockAssignmentSetText) Then

					' Clock assignment sets use -1 as their unsaved reference, where station rules
					' and clocks use 0.
					clockAssignmentSet.SetReference = -1
					clockAssignmentSet.Guid = System.Guid.NewGuid
					clockAssignmentSet.IsDefault = False
					clockAssignmentSet.ItemStatus = clockAssignmentSet.ItemStatus And Not ItemStatusFlags.Deleted

					' The source's start and end times are not carried over to the copy.
					clockAssignmentSet.StartDateTimeUtc = Date.MinValue
					clockAssignmentSet.EndDateTimeUtc = Date.MinValue

					EditItemMethodDelegate?.Invoke(Me, StationInfo, clockAssignmentSet)

				End If

		End Select

	End Sub

	Private Async Sub ExecuteImportGlobalRulesFromAutoTrackAsync()

		EnterMethod2()

		' Editing is disabled in the picker. An empty or whitespace result means no database was
		' chosen.
		Dim DatabaseFileName = SelectDatabaseWindow.Show(Me, _MyriadDatabase.FileLocations.SqlConnectionSettings.ConnectionString, DatabaseDescription.DatabaseTypeEnum.MyriadVersion4SE, RuleResources.ImportGlobalRulesFromMyriadV4SeDatabaseText,
																 New SelectDatabaseParams With {.AllowEditing = False})

		If String.IsNullOrWhiteSpace(DatabaseFileName) = True Then

			ExitMethod2(, "No DB Selected")
			Return

		End If

		Dim WaitCursor As WaitCursor = Nothing

		Try

			' This connection is used only to validate the database and read its description. It
			' closes before the import, which gets the file name and connection settings instead.
			Using connection = Await _MyriadDatabase.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseFileName, False)

				Dim databaseDescriptions = Await Databases.ReadDatabaseDescriptionsAsync(connection, Nothing, False)

				If databaseDescriptions Is Nothing OrElse databaseDescriptions.Count = 0 Then

					MessageBox.Show(String.Format(DatabaseResources.DatabaseValueNotValidMyriadPlayoutV4DatabaseSoCannotBeImportedFromText, DatabaseFileName), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
					ExitMethod2(, "No DBInfo")
					Return

				End If

				' The dialog defaults to No and names the first description found.
				If MessageBox.Show(String.Format(RuleResources.AreYouSureYouWantToImportDefaultGlobalRulesFrom0Text, databaseDescriptions.FirstOrDefault.Description),
				   GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then

					ExitMethod2(, "user cancelled")
					Return

				End If

			End Using

			' The wait cursor appears only after every dialog has been answered.
			WaitCursor = New WaitCursor

			Dim result = Await LegacyMyriad4.MyriadAutoTrack4.ImportGlobalRulesFromAutoTrackAsync(_MyriadDatabase, _StationInfo.FamilyStationId, _SchedulePlusFeaturesEnabled, _MyriadDatabase.FileLocations.SqlConnectionSettings, DatabaseFileName, False)

			' A non-empty message is shown even when Result is True. Only Result decides whether
			' the import failed.
			If result?.FailOrExceptionMessage > "" Then

				MessageBox.Show(String.Format("{0}", result.FailOrExceptionMessage), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)

			End If

			If result Is Nothing OrElse result.Result = False Then

				ExitMethod2(, "failed")
				Return

			End If

			' The refresh is started but not awaited.
			RefreshItemsAsync()

			' The cursor is disposed and cleared before the success message. This restores the
			' normal cursor and stops Finally from disposing it again.
			WaitCursor.Dispose()
			WaitCursor = Nothing

			MessageBox.Show(RuleResources.AllValidGlobalRulesHaveBeenSuccessfullyImportedAsNewStationRulesText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)

			ExitMethod2(, "Success")
			Return

		Catch ex As Exception

			If WaitCursor IsNot Nothing Then

				WaitCursor.Dispose()

			End If

			' All failures, including ones during the import itself, are reported under the same
			' reading-information text.
			ReportError(DatabaseResources.ReadingBasicInformationFromSelectedDatabaseText, ex)
			ExitMethod2()

			Return

		Finally

			' This covers returns where the cursor is still set, such as a failed import result.
			If WaitCursor IsNot Nothing Then

				WaitCursor.Dispose()

			End If

		End Try

	End Sub

#End Region

End Class
End Namespace
