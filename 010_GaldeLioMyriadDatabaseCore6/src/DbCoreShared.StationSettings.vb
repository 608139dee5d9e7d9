' Saves one station's entire settings object to the database as named values, in a fixed order,
' over one connection opened for the call. After checking its arguments, the method walks each
' settings group inside a With block. For each value it calls one of the typed
' Write*SettingToStation helpers on the settings object, passing a dotted key, the current value,
' a default and a silent flag. Provider-specific objects are stored as JSON strings, and the
' station's connection list is written only when the caller asks for it. Once every step has
' succeeded, the settings are stamped with a written date and the database raises its
' settings-changed event. A failed connections write returns early, and an exception is reported
' and returned, but neither undoes values already written.
Imports System.Data.SqlClient
Imports GaldeLio.MyriadDatabaseCore6.Logs
Imports System.Text
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.Announcers
Imports GaldeLio.MyriadDatabaseCore6.Categories
Imports GaldeLio.MyriadDatabaseCore6.Clocks
Imports GaldeLio.MyriadDatabaseCore6.Hours
Imports GaldeLio.MyriadDatabaseCore6.Items
Imports GaldeLio.MyriadDatabaseCore6.Logs.Exports
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.Playback
Imports GaldeLio.MyriadDatabaseCore6.ScheduleGrids
Imports AutoHookParams = GaldeLio.MyriadDatabaseCore6.Playback.AutoHookParams
Imports GaldeLio.Common6.TrafficUk
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.Common6.WMOOpenWeatherMap
Imports GaldeLio.Common6.YRNoApi
Imports GaldeLio.Common6.WeatherUk
Imports GaldeLio.Common6.TrafficProviders
Imports GaldeLio.Common6.WeatherProviders
Imports GaldeLio.Common6.WMOWeather
Imports Newtonsoft.Json
Imports GaldeLio.Common6.Nowplaying
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.CustomTabs.RssFeeds
Imports GaldeLio.MyriadDatabaseCore6.AzureMethods
Imports GaldeLio.Common6.System.Text
Imports GaldeLio.MyriadDatabaseCore6.Stations.Email
Imports System.Net.Mail


Partial Public Class DbCoreShared


#Region "Write Settings"

	''' <summary>
	''' Write all station settings to the database.
	''' </summary>
	Public Shared Async Function WriteStationSettingsAsync(
	  ByVal database As MyriadDatabase,
	  ByVal settings As StationSettings,
	  ByVal writeConnections As Boolean) As Task(Of BooleanResult)

		' This is the debug level passed to every EnterMethod2 and ExitMethod2 call in the method.
		' Each Return is preceded by an ExitMethod2 call, so the enter and exit calls stay paired;
		' keep that pairing when adding a new return path.
		Const DbDebugMode As DebugMode = DebugMode.Function

		'-----------------------------------------------------
		' Sanity checks
		'-----------------------------------------------------
		EnterMethod2(DbDebugMode, "")

		' This flag is handed to every write helper, to ReportError and to the message-box check.
		' The Else branch below is the only route into the writes and sets it to True, so all of
		' those run with it True.
		Dim silentMode As Boolean

		' Settings are checked before the database. If both are Nothing, the settings message is
		' the one returned. On either failure no connection is opened and nothing is written.
		If settings Is Nothing Then
			ExitMethod2(DbDebugMode, "No settings object")
			' The constructor form sets the flag to False and the message together.
			Return New BooleanResult(False, DatabaseResources.NoSettingsObjectText)
		ElseIf database Is Nothing Then
			ExitMethod2(DbDebugMode, "No MyriadDatabase object")
			' The object-initializer form sets only FailMessage; the result's other fields stay at
			' whatever the parameterless constructor gives them.
			Return New BooleanResult With {
				.FailMessage = DatabaseResources.NoMyriaddatabaseObjectText}
		Else
			' Both arguments are present here, so the writes can proceed.
			silentMode = True
		End If

		'-----------------------------------------------------
		' Open connection to database
		'-----------------------------------------------------
		Try
			' A fresh connection is opened for this call only. Using disposes it on every exit
			' from the block, including the early return after a failed connections write and any
			' exception, and that happens before the Catch below runs.
			Using connection = Await database.GetNewDbConnectionAsync(False)

				'---------------------------------------------------------------
				' QAE settings
				'---------------------------------------------------------------
				With settings.Qae

					' Every Write*SettingToStation call has the same shape: the connection, a
					' dotted "Group.Name" key, the current value read through the With block, a
					' default value and silentMode. The key string is what identifies the stored
					' value, so renaming a property needs no change here, but editing a key string
					' stores the value under a different name.
					settings.WriteEnumSettingToStation(
					  connection, "QAE.SweeperPosition", .SweeperPosition, StationSettings.SweeperPositionEnum.IntroStart, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "QAE.WaitForAbsoluteTimes", .WaitForAbsoluteTimes, True, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "QAE.JumpToNowBeforeStarting", .JumpToNowBeforeStarting, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "QAE.WarnUserIfStartingLogFromWrongHour", .WarnUserIfStartingLogFromWrongHour, True, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "QAE.AutoRestartIsEnabled", .AutoRestartIsEnabled, True, silentMode)
					' WriteTimespanSettingToStation and the WriteTimeSpanSettingToStation used
					' elsewhere are the same method, because Visual Basic names are
					' case-insensitive. The default here is TimeSpan.FromSeconds(10), which is
					' 00:00:10.
					settings.WriteTimespanSettingToStation(
					  connection, "QAE.AutoRestartDelayDuration", .AutoRestartDelayDuration, TimeSpan.FromSeconds(10), silentMode)

					' These three cueing limits have the defaults 2, 0 and 1, each written under
					' its own key.
					settings.WriteNumericSettingToStation(
					  connection, "QAE.MaxNumberCuedActiveItems", .MaxNumberCuedActiveItems, 2, silentMode)
					settings.WriteNumericSettingToStation(
					  connection, "QAE.AdditionalActiveItemsToCache", .AdditionalActiveItemsToCache, 0, silentMode)
					settings.WriteNumericSettingToStation(
					  connection, "QAE.MaxNumberFullyCuedActiveMediaItems", .MaxNumberFullyCuedActiveMediaItems, 1, silentMode)

					' The default pre-cue time is 30 seconds, the minimum calculation time 15
					' seconds and the Go fade 4 seconds.
					settings.WriteTimeSpanSettingToStation(
					  connection, "QAE.PreCueDuration", .PreCueDuration, TimeSpan.FromSeconds(30), silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "QAE.PreCueIsDelayed", .PreCueIsDelayed, True, silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "QAE.MinimumCalculationDuration", .MinimumCalculationDuration, TimeSpan.FromSeconds(15), silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "QAE.GoFadeDuration", .GoFadeDuration, TimeSpan.FromSeconds(4), silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "QAE.FadeAudioOnLogGo", .FadeAudioOnLogGo, True, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "QAE.FadeAudioOnPlayerPlay", .FadeAudioOnPlayerPlay, True, silentMode)
					' The key ends in FadeAudioOnPlayerPlayDuration, but the value comes from the
					' PlayerFadeDuration property. Keep the key string as it is.
					settings.WriteTimeSpanSettingToStation(
					  connection, "QAE.FadeAudioOnPlayerPlayDuration", .PlayerFadeDuration, TimeSpan.FromSeconds(4), silentMode)
					' These two flags follow the same pattern, just written on single lines.
					settings.WriteBooleanSettingToStation(connection, "QAE.WriteAdvertReconciliation", .WriteAdvertReconciliation, True, silentMode)
					settings.WriteBooleanSettingToStation(connection, "QAE.SkipHourRestrictedItems", .SkipHourRestrictedItems, False, silentMode)

				End With

				'---------------------------------------------------------------
				' Auto Trim settings
				'---------------------------------------------------------------
				With settings.AutoTrim

					' The AutoTrim time defaults are 90 seconds for the last item, 10 seconds for
					' each item and 4 seconds for a normal fade.
					settings.WriteTimeSpanSettingToStation(
					  connection, "AutoTrim.MaxTrimLastItemDuration", .MaxTrimLastItemDuration, TimeSpan.FromSeconds(90), silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "AutoTrim.MaxTrimLastItemIsEnabled", .MaxTrimLastItemIsEnabled, False, silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "AutoTrim.MaxTrimEachItemDuration", .MaxTrimEachItemDuration, TimeSpan.FromSeconds(10), silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "AutoTrim.AudioNormalFadeDuration", .AudioNormalFadeDuration, TimeSpan.FromSeconds(4), silentMode)
					settings.WriteEnumSettingToStation(
					  connection, "AutoTrim.AutoTrimAllowFadeMode", .AutoTrimAllowFadeMode, StationSettings.AutoTrimAllowFadeModeEnum.FadeAndSoftFade, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "AutoTrim.ForceFadeLastItemBeforeHourEnd", .ForceFadeLastItemBeforeHourEnd, True, silentMode)
					settings.WriteEnumSettingToStation(
					  connection, "AutoTrim.AutoTrimRules", .AutoTrimRules, StationSettings.AutoTrimRulesEnum.AutoAndForceFade, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "AutoTrim.AllowLinksToBeDroppedWhenSongsAreDropped", .AllowLinksToBeDroppedWhenSongsAreDropped, False, silentMode)
					' Both the value and the default are the literal False, and no AutoTrim
					' property is read for this key. Whatever the in-memory settings hold, this
					' key is written as False.
					settings.WriteBooleanSettingToStation(
					  connection, "AutoTrim.DropItemsFromEndOfHourBackwards", False, False, silentMode)
					settings.WriteEnumSettingToStation(
					  connection, "AutoTrim.DropMode", .DropMode, StationSettings.AutoTrimDropModeEnum.Standard, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "AutoTrim.EnableTimeStretch", .EnableTimeStretch, False, silentMode)
					' Stretch and shrink limits are separate keys, with defaults of 2 and 3
					' percent.
					settings.WriteNumericSettingToStation(
					  connection, "AutoTrim.MaxTimeStretchPercentage", .MaxTimeStretchPercentage, 2, silentMode)
					settings.WriteNumericSettingToStation(
					  connection, "AutoTrim.MaxTimeShrinkPercentage", .MaxTimeShrinkPercentage, 3, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "AutoTrim.TimeStretchPreservePitch", .TimeStretchPreservePitch, True, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "AutoTrim.AllowFadeItemsPreVoiceLinks", .AllowFadeItemsPreVoiceLinks, True, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "AutoTrim.AllowFadeNonSongItemsPreVoiceLinks", .AllowFadeNonSongItemsPreVoiceLinks, True, silentMode)
					settings.WriteEnumSettingToStation(
					  connection, "AutoTrim.AutoFillMode", .AutoFillMode, StationSettings.AutoFillModeEnum.UseAssignmentGrid, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "AutoTrim.DeleteAutoFilledItemsFromLiveHours", .DeleteAutoFilledItemsFromLiveHours, True, silentMode)

				End With

				'---------------------------------------------------------------
				' Split break settings
				'---------------------------------------------------------------
				With settings.Split

					' The split-break group defaults the master address to an empty string and
					' this computer's own address and port to "localhost" and 6969.
					settings.WriteEnumSettingToStation(
					  connection, "Split.SplitType", .SplitType, StationSettings.SplitSettingsClass.SplitTypeEnum.None, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Split.ConnectToSplitMaster", .ConnectToSplitMaster, False, silentMode)
					settings.WriteStringSettingToStation(
					  connection, "Split.MasterComputerAddress", .MasterComputerAddress, "", silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "Split.MaxSplitBreakDuration", .MaxSplitBreakDuration, TimeSpan.FromMinutes(5), silentMode)
					settings.WriteStringSettingToStation(
					  connection, "Split.ComputerAddress", .ComputerAddress, "localhost", silentMode)
					settings.WriteNumericSettingToStation(
					  connection, "Split.ComputerPort", .ComputerPort, 6969, silentMode)
					settings.WriteStringSettingToStation(
					  connection, "Split.ExternalReference", .ExternalReference, "", silentMode)

					' The key ends in SplitBreakNowPlayingEnum, while the property is
					' SplitBreakNowPlaying. Keep the key string unchanged.
					settings.WriteEnumSettingToStation(
					  connection, "Split.SplitBreakNowPlayingEnum", .SplitBreakNowPlaying, StationSettings.SplitBreakNowPlayingEnum.SendEachAdvertItem, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Split.SendDumpOnGo", .SendDumpOnGo, True, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Split.WaitUntilComplete", .WaitUntilComplete, True, silentMode)
					settings.WriteNumericSettingToStation(
					  connection, "Split.NumberHoursToQuery", .NumberHoursToQuery, 2, silentMode)
					' TimeSpan.FromSeconds(0.5) gives a 500 millisecond default for the
					' discrepancy threshold.
					settings.WriteTimeSpanSettingToStation(
					  connection, "Split.FlagDiscrepancyDuration", .FlagDiscrepancyDuration, TimeSpan.FromSeconds(0.5), silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Split.IsSplitBreakTimeStretchingEnabled", .IsSplitBreakTimeStretchingEnabled, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Split.IsSplitGroupTimeStretchingEnabled", .IsSplitGroupTimeStretchingEnabled, True, silentMode)

				End With

				'---------------------------------------------------------------
				' LogEditing display settings
				'---------------------------------------------------------------
				With settings.LogEditing

					' LogEditing flags are written before the request-age and separation times
					' below.
					settings.WriteBooleanSettingToStation(
					  connection, "LogEditing.NewItemsStopAtEnd", .NewItemsStopAtEnd, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "LogEditing.AllowBoundItemsNextToLinks", .AllowBoundItemsNextToLinks, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "LogEditing.ShowFillThisHour", .ShowFillThisHour, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "LogEditing.AllowListenerRequests", .AllowListenerRequests, False, silentMode)
					' New TimeSpan(6, 30, 0) is 6 hours 30 minutes. The song and artist separation
					' defaults that follow are 2 hours and 1 hour.
					settings.WriteTimeSpanSettingToStation(
					  connection, "LogEditing.DefaultListenerMaxRequestAge", .DefaultListenerMaxRequestAge, New TimeSpan(6, 30, 0), silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "LogEditing.UseListenerRequestSongSeparation", .UseListenerRequestSongSeparation, True, silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "LogEditing.ListenerRequestSongSeparation", .ListenerRequestSongSeparation, New TimeSpan(2, 0, 0), silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "LogEditing.UseListenerRequestArtistSeparation", .UseListenerRequestArtistSeparation, True, silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "LogEditing.ListenerRequestArtistSeparation", .ListenerRequestArtistSeparation, New TimeSpan(1, 0, 0), silentMode)

				End With

				'---------------------------------------------------------------
				' LogDisplay display settings
				'---------------------------------------------------------------
				With settings.LogDisplay

					settings.WriteBooleanSettingToStation(
					  connection, "LogDisplay.DisplayTimingFromLog", .DisplayTimingFromLog, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "LogDisplay.PreferMediaItemTitles", .PreferMediaItemTitles, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "LogDisplay.DisplayReferenceTimes", .DisplayReferenceTimes, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "LogDisplay.UseColorsFromMediaItems", .UseColorsFromMediaItems, False, silentMode)
					' This default comes from CurrencyEnum, not from an enum nested in
					' StationSettings.
					settings.WriteEnumSettingToStation(
					  connection, "LogDisplay.AdvertsSymbol", .AdvertsSymbol, CurrencyEnum.GbpStarling, silentMode)

				End With

				'---------------------------------------------------------------
				' Item assignments
				'---------------------------------------------------------------
				For Each assignment In settings.MyriadItemTypeDetails
					' Each entry gets one helper call, in the collection's order, on the same
					' connection. No key is passed here. An empty collection writes no item-type
					' values.
					settings.WriteMyriadItemTypeDetailsToStation(connection, assignment, silentMode)
				Next

				'---------------------------------------------------------------
				' Scheduling settings
				'---------------------------------------------------------------
				With settings.Scheduling

					' CInt converts AutoScheduleHoursAhead to an Integer before the numeric write,
					' with a default of 0.
					settings.WriteNumericSettingToStation(
					  connection, "Scheduling.AutoScheduleHoursAhead", CInt(.AutoScheduleHoursAhead), 0, silentMode)
					settings.WriteNumericSettingToStation(
					  connection, "Scheduling.AutoScheduleCustomDays", .AutoScheduleCustomDays, 3, silentMode)
					' The default for minutes past the hour is chosen at write time. It is 40
					' normally and -1 when AzureStorage.IsConnected is True, so the same stored
					' value can be written with different defaults depending on that state.
					Dim autoScheduleHoursAheadMinsPastHourDefault As Integer = 40
					If AzureStorage.IsConnected Then autoScheduleHoursAheadMinsPastHourDefault = -1
					settings.WriteNumericSettingToStation(
					  connection, "Scheduling.AutoScheduleHoursAheadMinsPastHour", .AutoScheduleHoursAheadMinsPastHour, autoScheduleHoursAheadMinsPastHourDefault, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.EnableVirtualCategories", .EnableVirtualCategories, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.DelayAdvertLogMerge", .DelayAdvertLogMerge, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.RemoveLogEntriesIsEnabled", .RemoveLogEntriesIsEnabled, True, silentMode)
					settings.WriteNumericSettingToStation(
					  connection, "Scheduling.RemoveLogEntriesAfterDays", .RemoveLogEntriesAfterDays, 90, silentMode)
					' TimeSpan.FromMinutes(60) is a one-hour default for the underrunning report
					' threshold.
					settings.WriteTimeSpanSettingToStation(
					  connection, "Scheduling.ReportLogUnderrunningThreshold", .ReportLogUnderrunningThreshold, TimeSpan.FromMinutes(60), silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.AutoWarningsReportAfterMainLogImport", .AutoWarningsReportAfterMainLogImport, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.AutoWarningsReportAfterAdvertLogImport", .AutoWarningsReportAfterAdvertLogImport, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.SoftDeleteLinksBeforeBreaks", .SoftDeleteLinksBeforeBreaks, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.SoftDeleteLinksAfterBreaks", .SoftDeleteLinksAfterBreaks, False, silentMode)

					' The separation warning defaults are 2 hours for items and for the
					' yesterday/tomorrow check, and FromHours(1.5), which is 1 hour 30 minutes,
					' for artists and albums.
					settings.WriteTimeSpanSettingToStation(
					  connection, "Scheduling.ItemSepWarningThreshold", .ItemSepWarningThreshold, TimeSpan.FromHours(2), silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "Scheduling.ItemSepYestTomWarningThreshold", .ItemSepYestTomWarningThreshold, TimeSpan.FromHours(2), silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "Scheduling.ArtistSepWarningThreshold", .ArtistSepWarningThreshold, TimeSpan.FromHours(1.5), silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.UseAlbumSepWarningThreshold", .UseAlbumSepWarningThreshold, False, silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "Scheduling.AlbumSepWarningThreshold", .AlbumSepWarningThreshold, TimeSpan.FromHours(1.5), silentMode)

					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.KeepTestedItemsList", .KeepTestedItemsList, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.KeepEntireTestedItemsList", .KeepEntireTestedItemsList, False, silentMode)
					' Tested items are removed after 10 days by default.
					settings.WriteNumericSettingToStation(
					  connection, "Scheduling.RemoveTestedItemsAfterDays", .RemoveTestedItemsAfterDays, 10, silentMode)

					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.ScheduleAdverts", .ScheduleAdverts, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.LimitMaxAdvertsInBreak", .LimitMaxAdvertsInBreak, False, silentMode)
					' The advert break limits are a count, default 10, and a duration, default 3
					' minutes. Each has its own enabling flag key.
					settings.WriteNumericSettingToStation(
					  connection, "Scheduling.MaxAdvertsInBreak", .MaxAdvertsInBreak, 10, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.LimitMaxAdvertBreakDuration", .LimitMaxAdvertBreakDuration, False, silentMode)
					' TimeSpan.Parse("00:03:00") is parsed on every call and yields 3 minutes.
					settings.WriteTimeSpanSettingToStation(
					  connection, "Scheduling.MaxAdvertBreakDuration", .MaxAdvertBreakDuration, TimeSpan.Parse("00:03:00"), silentMode)
					settings.WriteBooleanSettingToStation(connection, "Scheduling.AdvertsForceFullSchedule", .AdvertsForceFullSchedule, False, silentMode)
					settings.WriteBooleanSettingToStation(connection, "Scheduling.AdvertsDiagnosticMode", .AdvertsDiagnosticMode, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.ImportSplitBreakDurationFromLogFiles", .ImportSplitBreakDurationFromLogFiles, True, silentMode)
					' A 120-second default is 2 minutes for the estimated advert break.
					settings.WriteTimeSpanSettingToStation(
					  connection, "Scheduling.EstimatedAdvertBreakDuration", .EstimatedAdvertBreakDuration, TimeSpan.FromSeconds(120), silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Scheduling.ResearchShowBRVotes", .ResearchShowBRVotes, True, silentMode)

				End With

				'---------------------------------------------------------------
				' Write connections
				'---------------------------------------------------------------
				If writeConnections Then
					' Connections are written only when writeConnections is True. The call reuses
					' the open connection and passes settings.SettingsStationId, while the change
					' event later uses settings.StationId. ToList hands the callee a separate list
					' rather than settings.Connections itself.
					Dim connectionsWriteResult = Await WriteStationConnectionsAsync(database, connection, settings.SettingsStationId, settings.Connections.ToList)
					' The ?. operator turns a Nothing result into Nothing, and Visual Basic
					' compares Nothing as an empty string, so Nothing > "" is False. A Nothing
					' result or an empty message therefore counts as success, and the method
					' carries on.
					If connectionsWriteResult?.FailOrExceptionMessage > "" Then
						If Not silentMode Then
							' The test above reads FailOrExceptionMessage, but the message box
							' shows FailAndExceptionMessage.
							MessageBox.Show(
							  connectionsWriteResult.FailAndExceptionMessage,
							  GetApplicationTitle(),
							  MessageBoxButton.OK,
							  MessageBoxImage.Error)
						End If
						ExitMethod2(DbDebugMode, "Failed to write connections")
						' Returning here skips every group below, as well as
						' SetLastSettingsWrittenDate and TriggerSettingsChanged. Groups above this
						' point are already written, and nothing here undoes them. Using still
						' disposes the connection.
						Return connectionsWriteResult
					End If
				End If

				'---------------------------------------------------------------
				' Now Playing-Downstream
				'---------------------------------------------------------------
				settings.WriteBooleanSettingToStation(connection, "Encoder.IsEnabled", False, False, silentMode)

				'---------------------------------------------------------------
				' Online Content Provider
				'---------------------------------------------------------------
				With settings.NowPlaying

					' These OCP keys read from settings.NowPlaying, so the key prefix and the
					' property name differ. The defaults are 1 next item and 2 hours to check.
					settings.WriteNumericSettingToStation(connection, "OCP.SendNextItemsCount", .SendNextItemsCount, 1, silentMode)
					settings.WriteNumericSettingToStation(connection, "OCP.NumberHoursToCheck", .NumberHoursToCheck, 2, silentMode)
					settings.WriteBooleanSettingToStation(connection, "OCP.ClearOnCurrentItemStopped", .ClearOnCurrentItemStopped, True, silentMode)
					settings.WriteBooleanSettingToStation(connection, "OCP.AllowManualUpdate", .AllowManualUpdate, False, silentMode)
					settings.WriteBooleanSettingToStation(connection, "OCP.WriteBillboardFile", .WriteBillboardFile, False, silentMode)

					' CInt converts SendNowPlayingToMediaEngine to an Integer, and -1 is the
					' default.
					settings.WriteNumericSettingToStation(
					  connection, "OCP.SendNowPlayingToMediaEngine", CInt(.SendNowPlayingToMediaEngine), -1, silentMode)

				End With

				'---------------------------------------------------------------
				' Song facts OCP
				'---------------------------------------------------------------
				With settings.BroadcastDotRadio

					' The BR key takes its value from settings.BroadcastDotRadio.
					settings.WriteBooleanSettingToStation(connection, "BR.IsSongFactsEnabled", .IsSongFactsEnabled, True, silentMode)

				End With

				'---------------------------------------------------------------
				' Segue Editor
				'---------------------------------------------------------------
				With settings.SegueEditor

					' New links are normalised, and voice-link extros are auto-detected, by
					' default.
					settings.WriteBooleanSettingToStation(connection, "SegueEditor.NormaliseNewLinks", .NormaliseNewLinks, True, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "SegueEditor.AutoDetectVoiceLinkExtro", .AutoDetectVoiceLinkExtro, True, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "SegueEditor.SetNewLinksToBeKilled", .SetNewLinksToBeKilled, False, silentMode)
					' The kill-after period defaults to 30 days. It is stored separately from the
					' flag above it.
					settings.WriteNumericSettingToStation(
					  connection, "SegueEditor.SetNewLinksToBeKilledAfterDays", .SetNewLinksToBeKilledAfterDays, 30, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "SegueEditor.AllowInsertVoiceLinksBetweenLockedItems", .AllowInsertVoiceLinksBetweenLockedItems, False, silentMode)

				End With

				'-----------------------------------------------------
				' AI Voice Links
				'-----------------------------------------------------
				With settings.AiVoiceLink

					' Station name and tag line default to empty strings.
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.StationName", .StationName, "", silentMode)
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.StationTagLine", .StationTagLine, "", silentMode)
					' The key spells DuckeddB, but the property is DuckedVolumedB. The default is
					' -10.
					settings.WriteNumericSettingToStation(connection, "AiVoiceLink.DuckeddB", .DuckedVolumedB, -10, silentMode)
					' The defaults are 5 minutes pre-broadcast render time, 30 seconds maximum
					' overlay and a 0.5-second intro end offset.
					settings.WriteTimeSpanSettingToStation(
					  connection, "AiVoiceLink.PreBroadcastRenderTime", .PreBroadcastRenderTime, TimeSpan.FromMinutes(5), silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "AiVoiceLink.MaxPreviousItemOverlayDuration", .MaxPreviousItemOverlayDuration, TimeSpan.FromSeconds(30), silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "AiVoiceLink.IntroEndOffset", .IntroEndOffset, TimeSpan.FromSeconds(0.5), silentMode)
					' Voice source defaults to the Disabled member of the nested VoiceSourceEnum.
					settings.WriteEnumSettingToStation(
					  connection, "AiVoiceLink.VoiceSource", .VoiceSource, StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.Disabled, silentMode)

					' Azure speech fields are plain string values. Region, voice reference and
					' style have non-empty defaults.
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.AzureSubscriptionKey", .AzureSubscriptionKey, "", silentMode)
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.AzureRegion", .AzureRegion, "westeurope", silentMode)
					settings.WriteStringSettingToStation(
					  connection, "AiVoiceLink.AzureVoiceReference", .AzureVoiceReference, "en-GB-RyanNeural", silentMode)
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.AzureVoiceStyle", .AzureVoiceStyle, "cheerful", silentMode)
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.GoogleVoiceReference", .GoogleVoiceReference, "", silentMode)
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.LocalVoiceReference", .LocalVoiceReference, "", silentMode)

					' All four ElevenLabs fields default to empty strings. The voice settings
					' field is written as an opaque string.
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.ElevenLabsApiKey", .ElevenLabsApiKey, "", silentMode)
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.ElevenLabsVoiceReference", .ElevenLabsVoiceReference, "", silentMode)
					settings.WriteStringSettingToStation(
					  connection, "AiVoiceLink.ElevenLabsVoiceModelReference", .ElevenLabsVoiceModelReference, "", silentMode)
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.ElevenLabsVoiceSettings", .ElevenLabsVoiceSettings, "", silentMode)

					' VoiceRate is numeric, with a default of 5.
					settings.WriteNumericSettingToStation(connection, "AiVoiceLink.VoiceRate", .VoiceRate, 5, silentMode)

					' GptSource defaults to the Disabled member of the nested GptSourceEnum.
					settings.WriteEnumSettingToStation(
					  connection, "AiVoiceLink.GptSource", .GptSource, StationSettings.AiVoiceLinkSettingsClass.GptSourceEnum.Disabled, silentMode)

					settings.WriteStringSettingToStation(connection, "AiVoiceLink.DefaultStyleKeywords", .DefaultStyleKeywords, "", silentMode)
					settings.WriteBooleanSettingToStation(connection, "AiVoiceLink.RequestGptTranslation", .RequestGptTranslation, False, silentMode)
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.GptTranslationLanguage", .GptTranslationLanguage, "", silentMode)

					' Azure OpenAI endpoint, key and deployment name all default to empty strings.
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.AzureOpenAiEndpoint", .AzureOpenAiEndpoint, "", silentMode)
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.AzureOpenAiApiKey", .AzureOpenAiApiKey, "", silentMode)
					settings.WriteStringSettingToStation(
					  connection, "AiVoiceLink.AzureOpenAiDeploymentName", .AzureOpenAiDeploymentName, "", silentMode)

					' The OpenAI model defaults to "gpt-4o", while the key defaults to an empty
					' string.
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.OpenAiApiKey", .OpenAiApiKey, "", silentMode)
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.OpenAiModel", .OpenAiModel, "gpt-4o", silentMode)

					' The default here is the fractional 0.1, so the numeric writer also receives
					' non-integer values, as it does later for the coordinates.
					settings.WriteNumericSettingToStation(connection, "AiVoiceLink.GptTemperature", .GptTemperature, 0.1, silentMode)
					' The response token limits default to 300 for normal responses and 2000 for
					' long ones.
					settings.WriteNumericSettingToStation(connection, "AiVoiceLink.GptMaxTokens", .GptMaxTokens, 300, silentMode)
					settings.WriteNumericSettingToStation(
					  connection, "AiVoiceLink.GptLongResponseMaxTokens", .GptLongResponseMaxTokens, 2000, silentMode)

					' The Futuri flag defaults to False, and its key and station id default to
					' empty strings.
					settings.WriteBooleanSettingToStation(connection, "AiVoiceLink.UseFuturiAudioAI", .UseFuturiAudioAI, False, silentMode)
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.FuturiAudioAIApiKey", .FuturiAudioAIApiKey, "", silentMode)
					settings.WriteStringSettingToStation(connection, "AiVoiceLink.FuturiAudioAIStationId", .FuturiAudioAIStationId, "", silentMode)

				End With

				'-----------------------------------------------------
				' Log Import
				'-----------------------------------------------------
				With settings.LogImport

					' Log import priority defaults to ImportThenSchedule, and both simulcast flags
					' default to False.
					settings.WriteEnumSettingToStation(
					  connection, "LogImport.Priority", .Priority, StationSettings.LogImportPriorityEnum.ImportThenSchedule, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "LogImport.EnableSimulcastLogImport", .EnableSimulcastLogImport, False, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "LogImport.EnableCustomSimulcastFileLocationsPerClock", .EnableCustomSimulcastFileLocationsPerClock, False, silentMode)

				End With

				'-----------------------------------------------------
				' Log folders
				'-----------------------------------------------------
				settings.WriteLogsLocationToStation(connection, settings.MainLogs, silentMode)
				' The main and advert log locations go through the same helper. Only the settings
				' object passed differs.
				settings.WriteLogsLocationToStation(connection, settings.AdvertLogs, silentMode)

				'---------------------------------------------------------------
				' Auto hooks
				'---------------------------------------------------------------
				With settings.AutoHooks

					' Inside this nested With, a leading dot refers to AutoHooks.Defaults. The
					' keys leave out any Defaults segment, so "AutoHooks.StartMediaId" holds
					' Defaults.StartMediaId.
					With .Defaults

						' The four media ids default to 0.
						settings.WriteNumericSettingToStation(connection, "AutoHooks.StartMediaId", .StartMediaId, 0, silentMode)
						settings.WriteNumericSettingToStation(connection, "AutoHooks.SeparatorMediaId", .SeparatorMediaId, 0, silentMode)
						settings.WriteNumericSettingToStation(connection, "AutoHooks.EndMediaId", .EndMediaId, 0, silentMode)
						settings.WriteNumericSettingToStation(connection, "AutoHooks.AlternateMediaId", .AlternateMediaId, 0, silentMode)
						' The defaults are 3 items and 1 hour.
						settings.WriteNumericSettingToStation(connection, "AutoHooks.NumberItems", .NumberItems, 3, silentMode)
						settings.WriteNumericSettingToStation(connection, "AutoHooks.NumberHours", .NumberHours, 1, silentMode)
						' SelectionMode uses the AutoHookParams alias imported at the top, with
						' Next as the default.
						settings.WriteEnumSettingToStation(
						  connection, "AutoHooks.SelectionMode", .SelectionMode, AutoHookParams.SelectionModeEnum.Next, silentMode)
						settings.WriteBooleanSettingToStation(connection, "AutoHooks.StopAtNextHook", .StopAtNextHook, True, silentMode)

					End With

					' After End With, a leading dot refers to settings.AutoHooks again, so the
					' Include flags belong to AutoHooks itself and not to its Defaults.
					settings.WriteBooleanSettingToStation(connection, "AutoHooks.IncludeSongs", .IncludeSongs, True, silentMode)
					settings.WriteBooleanSettingToStation(connection, "AutoHooks.IncludeLinks", .IncludeLinks, False, silentMode)
					settings.WriteBooleanSettingToStation(connection, "AutoHooks.IncludeAdverts", .IncludeAdverts, False, silentMode)
					settings.WriteBooleanSettingToStation(connection, "AutoHooks.IncludeMediaItems", .IncludeMediaItems, False, silentMode)
					settings.WriteBooleanSettingToStation(connection, "AutoHooks.IncludeNews", .IncludeNews, False, silentMode)

				End With

				'---------------------------------------------------------------
				' Internet Services
				'---------------------------------------------------------------
				With settings.InternetServices

					' CDbl converts the latitude, and the longitude below, to Double before the
					' numeric write. The defaults are fixed literals.
					settings.WriteNumericSettingToStation(
					  connection, "InternetServices.LocationLatitude", CDbl(.LocationLatitude), 53.718212, silentMode)
					settings.WriteNumericSettingToStation(
					  connection, "InternetServices.LocationLongitude", CDbl(.LocationLongitude), -0.428109, silentMode)

				End With

				'---------------------------------------------------------------
				' Weather
				'---------------------------------------------------------------
				With settings.Weather

					' The weather provider is converted with CInt and passed to the enum writer
					' with -1 as its default. The traffic provider below is passed as the enum
					' value itself.
					settings.WriteEnumSettingToStation(connection, "Weather.Provider", CInt(.Provider), -1, silentMode)

					'---------------------------------------------------------------------
					' Write JSON settings to the database
					'---------------------------------------------------------------------
					settings.WriteStringSettingToStation(connection, "Weather.UkMetOfficeSettings", JsonConvert.SerializeObject(.UkMetOfficeSettings), "", silentMode)
					' Each provider's settings object becomes one JSON string value through
					' JsonConvert.SerializeObject. A Nothing object serializes to the text null,
					' so such a key stores "null" rather than the "" default.
					settings.WriteStringSettingToStation(connection, "Weather.OpenWeatherMapSettings", JsonConvert.SerializeObject(.OpenWeatherMapSettings), "", silentMode)
					settings.WriteStringSettingToStation(connection, "Weather.AusBOMSettings", JsonConvert.SerializeObject(.AusBOMSettings), "", silentMode)
					settings.WriteStringSettingToStation(connection, "Weather.IoMGovWeatherSettings", JsonConvert.SerializeObject(.IoMGovWeatherSettings), "", silentMode)
					' The key says CanadaMSCWeatherSettings, while the property is
					' CanadaMSCSettings. Keep the key string.
					settings.WriteStringSettingToStation(connection, "Weather.CanadaMSCWeatherSettings", JsonConvert.SerializeObject(.CanadaMSCSettings), "", silentMode)
					' The key says YRNoWeatherSettings, while the property is YRNoSettings. Keep
					' the key string.
					settings.WriteStringSettingToStation(connection, "Weather.YRNoWeatherSettings", JsonConvert.SerializeObject(.YRNoSettings), "", silentMode)
					settings.WriteStringSettingToStation(connection, "Weather.GenericSettings", JsonConvert.SerializeObject(.GenericSettings), "", silentMode)

				End With

				'---------------------------------------------------------------
				' Traffic
				'---------------------------------------------------------------
				With settings.Traffic

					' Traffic provider defaults to the Disabled member of
					' StationSettings.TrafficProviderEnum.
					settings.WriteEnumSettingToStation(connection, "Traffic.Provider", .Provider, StationSettings.TrafficProviderEnum.Disabled, silentMode)

					' Traffic provider objects are stored as JSON strings, the same way the
					' weather providers are above.
					settings.WriteStringSettingToStation(connection, "Traffic.InrixUkSettings", JsonConvert.SerializeObject(.InrixUkSettings), "", silentMode)
					' Both the value and the default are empty strings, and no property is read.
					' This key is always written as empty.
					settings.WriteStringSettingToStation(connection, "Traffic.HighwaysEnglandSettings", "", "", silentMode)
					settings.WriteStringSettingToStation(connection, "Traffic.NationalHighwaysSettings", JsonConvert.SerializeObject(.NationalHighwaysSettings), "", silentMode)
					settings.WriteStringSettingToStation(connection, "Traffic.TrafficWalesSettings", JsonConvert.SerializeObject(.TrafficWalesSettings), "", silentMode)
					settings.WriteStringSettingToStation(connection, "Traffic.TrafficGenericSettings", JsonConvert.SerializeObject(.TrafficGenericSettings), "", silentMode)
					' Key and property differ in case (HERETrafficSettings against
					' HereTrafficSettings), and on the next line the key BRARIVONoTrafficSettings
					' holds BRARIVONorwaySettings; keep the key strings unchanged.
					settings.WriteStringSettingToStation(connection, "Traffic.HERETrafficSettings", JsonConvert.SerializeObject(.HereTrafficSettings), "", silentMode)
					settings.WriteStringSettingToStation(connection, "Traffic.BRARIVONoTrafficSettings", JsonConvert.SerializeObject(.BRARIVONorwaySettings), "", silentMode)

				End With

				'---------------------------------------------------------------
				' Smart Info
				'---------------------------------------------------------------
				With settings.SmartInfo

					' Only CustomTab1 is written. Its caption defaults to "Custom".
					settings.WriteStringSettingToStation(connection, "SmartInfo.CustomTab1.Caption", .CustomTab1.Caption, "Custom", silentMode)
					settings.WriteEnumSettingToStation(
					  connection, "SmartInfo.CustomTab1.Provider", .CustomTab1.Provider, Nothing, silentMode)
					' The tab's RSS settings are stored as a JSON string, and the null rule noted
					' for the weather objects applies here too.
					settings.WriteStringSettingToStation(connection, "SmartInfo.CustomTab1.RssSettings", JsonConvert.SerializeObject(.CustomTab1.RssSettings), "", silentMode)

				End With

				'---------------------------------------------------------------
				' Library
				'---------------------------------------------------------------
				With settings.Library

					' Library history shows 28 days by default, and the recent-play warning
					' threshold defaults to 2 hours.
					settings.WriteNumericSettingToStation(
					  connection, "Library.ItemHistoryDisplayDays", .ItemHistoryDisplayDays, 28, silentMode)
					settings.WriteBooleanSettingToStation(
					  connection, "Library.UseRecentPlayWarningThreshold", .UseRecentPlayWarningThreshold, False, silentMode)
					settings.WriteTimeSpanSettingToStation(
					  connection, "Library.RecentPlayWarningThreshold", .RecentPlayWarningThreshold, TimeSpan.FromHours(2), silentMode)

				End With

			End Using

			'---------------------------------------------------------------
			' If still here success
			'---------------------------------------------------------------
			settings.SetLastSettingsWrittenDate()

			' Trigger config has changed action
			database.TriggerSettingsChanged(New MyriadDatabase.StationSettingsChanged(settings.StationId, settings))

			' This is reached only after the Using block has disposed the connection and every
			' group has been written, including the connections when requested.
			' SetLastSettingsWrittenDate and TriggerSettingsChanged run before this point, so
			' listeners get the event before the caller gets the result. The event is keyed by
			' settings.StationId.
			ExitMethod2(DbDebugMode, "Success")
			' Success returns the shared TrueResult instance, not a new object.
			Return BooleanResult.TrueResult

			'-----------------------------------------------------
			' Handle exceptions
			'-----------------------------------------------------
		Catch ex As Exception
			' Any exception from GetNewDbConnectionAsync, a write helper or
			' WriteStationConnectionsAsync ends up here. ReportError receives silentMode and
			' False, and the text it returns becomes the FailMessage. Values written before the
			' exception stay written, and the written-date stamp and change event are skipped.
			Dim errMsg = ReportError(DatabaseResources.OpeningConnectionToDatabaseToSaveSettingsText, ex, silentMode, False)
			ExitMethod2(DbDebugMode, "Failed")
			' BooleanResult(ex) carries the exception, and the initializer then sets FailMessage
			' to ReportError's text.
			Return New BooleanResult(ex) With {.FailMessage = errMsg}
		End Try

	End Function

#End Region


End Class
