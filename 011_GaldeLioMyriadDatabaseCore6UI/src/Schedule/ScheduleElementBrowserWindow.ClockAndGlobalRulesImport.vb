' Imports one clock rules set and one global rules set from a legacy version 4 database and
' combines them into a new station rules set. The single sidebar method leads the user through a
' fixed sequence: pick the database, check that it holds database descriptions, read both lists of
' set names, choose one set from each list, confirm, and then run the import and refresh the item
' list. Every exit before the import call returns without writing anything. The wait cursor is
' created only for the import step.
#Region "Imports"

Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.EDestination
Imports GaldeLio.MyriadDatabaseCore6.EProgrammeInstance
Imports GaldeLio.MyriadDatabaseCore6.EScheduleElement
Imports GaldeLio.MyriadDatabaseCore6.EStationInfo
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.UI.AddOn
Imports GaldeLio.MyriadDatabaseCore6.UI.Destination
Imports GaldeLio.MyriadDatabaseCore6.UI.ProgrammeInstance
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI

#End Region

Namespace Schedule
Partial Public Class ScheduleElementBrowserWindow
	Inherits Window

#Region "Sidebar Methods"

	''' <summary>
	''' Async Sub, so callers cannot await it. Failures from the awaited calls inside the Try are
	''' handled by the Catch below.
	''' </summary>
	Private Async Sub ExecuteImportClockAndGlobalRulesFromAutoTrackAsync()
		Call ___BRDebug.WriteLine(DebugMode.StartEnd)
		' The picker lists only legacy version 4 databases reachable through the current
		' connection string, and editing is turned off.
		Dim lDatabaseName As String = SelectDatabaseWindow.Show(Me, _MyriadDatabase.FileLocations.SqlConnectionSettings.ConnectionString,
														DatabaseDescription.DatabaseTypeEnum.MyriadAutoTrack4,
														DatabaseResources.SelectMyriadV4SeDatabaseText, New SelectDatabaseParams() With {.AllowEditing = False})
		' A null, empty or whitespace name is treated as the user cancelling.
		If String.IsNullOrWhiteSpace(lDatabaseName) Then
			Call ___BRDebug.WriteLine(DebugMode.StartEnd, "No DB Selected")
			Exit Sub
		End If

		' Declared outside the Try so that the Catch and Finally blocks can dispose it.
		Dim lWaitCursor As WaitCursor = Nothing
		Try
			' This connection is used only to read the database descriptions. The later legacy
			' reads are given the connection settings and the database name instead.
			Using lSqlConnection As SqlClient.SqlConnection = Await _MyriadDatabase.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(lDatabaseName, False)
				Dim lDatabaseDescriptions As List(Of DatabaseDescription) = Await Databases.ReadDatabaseDescriptionsAsync(lSqlConnection)
				' A database with no descriptions is reported as not being a valid version 4
				' database.
				If lDatabaseDescriptions Is Nothing OrElse lDatabaseDescriptions.Count = 0 Then
					MessageBox.Show(String.Format(DatabaseResources.DatabaseValueNotValidMyriadPlayoutV4DatabaseSoCannotBeImportedFromText, lDatabaseName),
									___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
					___BRDebug.WriteLine(DebugMode.StartEnd, "No DBInfo")
					Exit Sub
				End If

				' clock rules
				Dim lClockRulesNames As ObjectResult(Of Dictionary(Of String, String)) = Await LegacyMyriad4.MyriadAutoTrack4.ReadClockRulesNamesAsync(_MyriadDatabase.FileLocations.SqlConnectionSettings, lDatabaseName)
				If lClockRulesNames?.Result Is Nothing Then
					___BRDebug.WriteLine(DebugMode.StartEnd, "No DBInfo")
					Exit Sub
				End If
				If lClockRulesNames.Result.Count = 0 Then
					MessageBox.Show(DatabaseResources.ThereWereNoClockRulesSetsFoundInMyriadV4SeDatabaseText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
					___BRDebug.WriteLine(DebugMode.StartEnd, "No Clock Rules found")
					Exit Sub
				End If

				' globals
				Dim lGlobalRulesNames As ObjectResult(Of Dictionary(Of String, String)) = Await LegacyMyriad4.MyriadAutoTrack4.ReadGlobalRulesNamesAsync(_MyriadDatabase.FileLocations.SqlConnectionSettings, lDatabaseName)
				' The global rules list is checked the same way as the clock rules list: null
				' exits silently, and an empty list shows a message.
				If lGlobalRulesNames?.Result Is Nothing Then
					___BRDebug.WriteLine(DebugMode.StartEnd, "No DBInfo")
					Exit Sub
				End If
				If lGlobalRulesNames.Result.Count = 0 Then
					MessageBox.Show(DatabaseResources.ThereWereNoGlobalRulesSetsFoundInMyriadV4SeDatabaseText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
					___BRDebug.WriteLine(DebugMode.StartEnd, "No Global Rules found")
					Exit Sub
				End If

				' which ClockRulesName to import?
				Dim lClockRulesNamesForDisplay As New Dictionary(Of String, Object)
				' Keys stay as returned and each value becomes a display label. For example, key
				' "3" with name "Weekday" is shown as "3: Weekday".
				For Each lKeyValuePair In lClockRulesNames.Result
					lClockRulesNamesForDisplay(lKeyValuePair.Key) = String.Concat(lKeyValuePair.Key, ": ", lKeyValuePair.Value)
				Next
				' The dialog returns the chosen key, or Nothing if the user cancels.
				Dim lSelectedClockRulesName As String = SelectItemWindow.Show(Me, lClockRulesNamesForDisplay, New SelectItemWindow.SelectItemParams With {.DialogTitle = RuleResources.SelectClockRulesSetText})
				If lSelectedClockRulesName Is Nothing Then
					___BRDebug.WriteLine(DebugMode.StartEnd, "user cancelled")
					Exit Sub
				End If
				' Ensures the returned key exists before it is used as an index when building the
				' confirmation text and the new set's name.
				If Not lClockRulesNamesForDisplay.ContainsKey(lSelectedClockRulesName) Then
					___BRDebug.WriteLine(DebugMode.StartEnd, "Cannot re-find Clock Rules Reference")
					Exit Sub
				End If

				Dim lGlobalRulesNamesForDisplay As New Dictionary(Of String, Object)
				For Each lKeyValuePair In lGlobalRulesNames.Result
					lGlobalRulesNamesForDisplay(lKeyValuePair.Key) = String.Concat(lKeyValuePair.Key, ": ", lKeyValuePair.Value)
				Next
				Dim lSelectedGlobalRulesName As String = SelectItemWindow.Show(Me, lGlobalRulesNamesForDisplay, New SelectItemWindow.SelectItemParams With {.DialogTitle = RuleResources.SelectGlobalRulesSetText})
				If lSelectedGlobalRulesName Is Nothing Then
					___BRDebug.WriteLine(DebugMode.StartEnd, "user cancelled")
					Exit Sub
				End If
				If Not lGlobalRulesNamesForDisplay.ContainsKey(lSelectedGlobalRulesName) Then
					___BRDebug.WriteLine(DebugMode.StartEnd, "Cannot re-find Global Rules Reference")
					Exit Sub
				End If

				' ClockRules: legacy -> local sql Clock Rules
				If MessageBox.Show(String.Format(RuleResources.AreYouSureYouWantToImportWeightingsEtcFromValueCombineThemWithRulesFromValueText,
												 lClockRulesNamesForDisplay(lSelectedClockRulesName), lGlobalRulesNamesForDisplay(lSelectedGlobalRulesName)),
								   ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
					' The confirmation defaults to No, so only an explicit Yes continues to the
					' import.
					___BRDebug.WriteLine(DebugMode.StartEnd, "user cancelled")
					Exit Sub
				End If

				' Created only after every dialog has closed, so the busy cursor never sits over a
				' prompt.
				lWaitCursor = New WaitCursor()
				' The new station rules set is named from both display labels, for example "3:
				' Weekday" and "1: Standard".
				Dim lScheduleRulesName As String = String.Format(DatabaseResources.ValueClockRulesAndValueGlobalRulesText,
																 lClockRulesNamesForDisplay(lSelectedClockRulesName), lGlobalRulesNamesForDisplay(lSelectedGlobalRulesName))
				Dim lImportResult As BooleanResult = Await LegacyMyriad4.MyriadAutoTrack4.ImportClockAndGlobalRulesAsStationRulesAsync(_MyriadDatabase, _StationInfo.FamilyStationId, _SchedulePlusFeaturesEnabled, lDatabaseName,
												 lSelectedClockRulesName, lSelectedGlobalRulesName, lScheduleRulesName)
				' The refresh is not awaited and runs whether or not the import succeeded.
				RefreshItemsAsync()
				' A null import result evaluates as False here, so it falls through to the failure
				' message, which then shows an empty reason.
				If lImportResult?.Result Then
					MessageBox.Show(RuleResources.SelectedClockGlobalRuleSetPairHasBeenImportedAsNewStationRulesSetText, ___BRGeneral.GetApplicationTitle(),
									MessageBoxButton.OK, MessageBoxImage.Asterisk)
				Else
					MessageBox.Show(String.Format(RuleResources.RulesWereNotImportedColonText, lImportResult?.ToString()), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
				End If
				' Setting the variable to Nothing afterwards means the Finally block finds nothing
				' left to dispose on the success path.
				lWaitCursor.Dispose()
				lWaitCursor = Nothing
			End Using
			Call ___BRDebug.WriteLine(DebugMode.StartEnd)
		Catch lEx As Exception
			lWaitCursor?.Dispose()
			' Every exception raised inside the Try is reported with the same "reading basic
			' information" message, whichever step failed.
			Call ___BRDebug.ReportError(DatabaseResources.ReadingBasicInformationFromSelectedDatabaseText, lEx)
			Call ___BRDebug.WriteLine(DebugMode.StartEnd)
		Finally
			lWaitCursor?.Dispose()
		End Try
	End Sub

#End Region

End Class
End Namespace
