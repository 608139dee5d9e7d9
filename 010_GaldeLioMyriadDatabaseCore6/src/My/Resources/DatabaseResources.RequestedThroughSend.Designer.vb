Option Strict On
Option Explicit On

Namespace My.Resources

    Partial Public Class DatabaseResources

        Public Shared ReadOnly Property RequestedFormatValueNotSupportedText() As String
            Get
                Return ResourceManager.GetString("RequestedFormatValueNotSupportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestForIlmTrackInformationWasCancelledText() As String
            Get
                Return ResourceManager.GetString("RequestForIlmTrackInformationWasCancelledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestingDatabaseEllipsisText() As String
            Get
                Return ResourceManager.GetString("RequestingDatabaseEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestingPermissionsToRestoreItemToStationDatabaseLogText() As String
            Get
                Return ResourceManager.GetString("RequestingPermissionsToRestoreItemToStationDatabaseLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestingPermissionsToSoftDeleteItemFromStationDatabaseLogText() As String
            Get
                Return ResourceManager.GetString("RequestingPermissionsToSoftDeleteItemFromStationDatabaseLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestToFuturiServiceToGetStatusBreaknoteGenerationWasRejectedValueText() As String
            Get
                Return ResourceManager.GetString("RequestToFuturiServiceToGetStatusBreaknoteGenerationWasRejectedValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestToFuturiServiceWasRejectedValueText() As String
            Get
                Return ResourceManager.GetString("RequestToFuturiServiceWasRejectedValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestTypeColonText() As String
            Get
                Return ResourceManager.GetString("RequestTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequiresTheDestinationToUseASpecificMediaRangeText() As String
            Get
                Return ResourceManager.GetString("RequiresTheDestinationToUseASpecificMediaRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReReadInformationFromAudioFileText() As String
            Get
                Return ResourceManager.GetString("ReReadInformationFromAudioFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReRunReportText() As String
            Get
                Return ResourceManager.GetString("ReRunReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReRunsTheStatisticsReportTooltip() As String
            Get
                Return ResourceManager.GetString("ReRunsTheStatisticsReportTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReScanText() As String
            Get
                Return ResourceManager.GetString("ReScanText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetAdvertBreaksToEmptyText() As String
            Get
                Return ResourceManager.GetString("ResetAdvertBreaksToEmptyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResettingAdvertBreak0Text() As String
            Get
                Return ResourceManager.GetString("ResettingAdvertBreak0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetToDisplayCurrentInfoText() As String
            Get
                Return ResourceManager.GetString("ResetToDisplayCurrentInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResponseFromFuturiServiceWasNotValidText() As String
            Get
                Return ResourceManager.GetString("ResponseFromFuturiServiceWasNotValidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResponseFromFuturiServiceWasValueText() As String
            Get
                Return ResourceManager.GetString("ResponseFromFuturiServiceWasValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestartPlayingItemsText() As String
            Get
                Return ResourceManager.GetString("RestartPlayingItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreUndeleteTheCurrentlySelectedItemText() As String
            Get
                Return ResourceManager.GetString("RestoreUndeleteTheCurrentlySelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoringInformationInStationDatabaseLogText() As String
            Get
                Return ResourceManager.GetString("RestoringInformationInStationDatabaseLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestrictionsColonText() As String
            Get
                Return ResourceManager.GetString("RestrictionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResultColonFailedText() As String
            Get
                Return ResourceManager.GetString("ResultColonFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResultFailedReasonColon0Text() As String
            Get
                Return ResourceManager.GetString("ResultFailedReasonColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResultsImportText() As String
            Get
                Return ResourceManager.GetString("ResultsImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResultsUpdateProcessText() As String
            Get
                Return ResourceManager.GetString("ResultsUpdateProcessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RetrievingAccountDetailsFromMixcloudErrorText() As String
            Get
                Return ResourceManager.GetString("RetrievingAccountDetailsFromMixcloudErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RetrievingTaskInformationErrorText() As String
            Get
                Return ResourceManager.GetString("RetrievingTaskInformationErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturningPacketValueText() As String
            Get
                Return ResourceManager.GetString("ReturningPacketValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturningPacketValueWithValueItemsText() As String
            Get
                Return ResourceManager.GetString("ReturningPacketValueWithValueItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RevertingVoiceTrackLogItem0ToPlaceholderInDatabaseText() As String
            Get
                Return ResourceManager.GetString("RevertingVoiceTrackLogItem0ToPlaceholderInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RevertingVoiceTrackLogItem0ToPlaceholderInSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("RevertingVoiceTrackLogItem0ToPlaceholderInSqlDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RmsNormalisationText() As String
            Get
                Return ResourceManager.GetString("RmsNormalisationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RowValueText() As String
            Get
                Return ResourceManager.GetString("RowValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunAnalysisText() As String
            Get
                Return ResourceManager.GetString("RunAnalysisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunningOlderVersionOfWindowsText() As String
            Get
                Return ResourceManager.GetString("RunningOlderVersionOfWindowsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunningReportErrorText() As String
            Get
                Return ResourceManager.GetString("RunningReportErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunReportText() As String
            Get
                Return ResourceManager.GetString("RunReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunReportToSeeListOfEstimatedTimesThisMediaItemIsScheduledTooltip() As String
            Get
                Return ResourceManager.GetString("RunReportToSeeListOfEstimatedTimesThisMediaItemIsScheduledTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunReportToSeeWhatOtherMediaItemsAreUsingThisItemForExampleAsListMemberOrBoundItemText() As String
            Get
                Return ResourceManager.GetString("RunReportToSeeWhatOtherMediaItemsAreUsingThisItemForExampleAsListMemberOrBoundItemText" &
                        "", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunReportToSeeWhichHoursThisArtistWasPlacedIntoScheduledLogText() As String
            Get
                Return ResourceManager.GetString("RunReportToSeeWhichHoursThisArtistWasPlacedIntoScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScheduledLogWarningsReportText() As String
            Get
                Return ResourceManager.GetString("RunScheduledLogWarningsReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveImportReportAsText() As String
            Get
                Return ResourceManager.GetString("SaveImportReportAsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveListFilesToEllipsisText() As String
            Get
                Return ResourceManager.GetString("SaveListFilesToEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveListFilesTooltip() As String
            Get
                Return ResourceManager.GetString("SaveListFilesTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveListText() As String
            Get
                Return ResourceManager.GetString("SaveListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveMediaItemToMediawallText() As String
            Get
                Return ResourceManager.GetString("SaveMediaItemToMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavePresetText() As String
            Get
                Return ResourceManager.GetString("SavePresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveRecordingToMediawallText() As String
            Get
                Return ResourceManager.GetString("SaveRecordingToMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveSearchPresetText() As String
            Get
                Return ResourceManager.GetString("SaveSearchPresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveTheCurrentSettingsAsANewPresetText() As String
            Get
                Return ResourceManager.GetString("SaveTheCurrentSettingsAsANewPresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveUpdateReportAsText() As String
            Get
                Return ResourceManager.GetString("SaveUpdateReportAsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Saving0Text() As String
            Get
                Return ResourceManager.GetString("Saving0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingChangesToCategoryDeckShiftsText() As String
            Get
                Return ResourceManager.GetString("SavingChangesToCategoryDeckShiftsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingChangesToCategoryDeckText() As String
            Get
                Return ResourceManager.GetString("SavingChangesToCategoryDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingChangesToDeckOrderText() As String
            Get
                Return ResourceManager.GetString("SavingChangesToDeckOrderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingChangesToMyriadTaskErrorText() As String
            Get
                Return ResourceManager.GetString("SavingChangesToMyriadTaskErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingEnabledStateToMyriadTaskErrorText() As String
            Get
                Return ResourceManager.GetString("SavingEnabledStateToMyriadTaskErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingFavouritesTo0Text() As String
            Get
                Return ResourceManager.GetString("SavingFavouritesTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingImportReportResultsFileToValueErrorText() As String
            Get
                Return ResourceManager.GetString("SavingImportReportResultsFileToValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingItemsText() As String
            Get
                Return ResourceManager.GetString("SavingItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingListErrorText() As String
            Get
                Return ResourceManager.GetString("SavingListErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingLogItem0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("SavingLogItem0ToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingLogItem0ToSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("SavingLogItem0ToSqlDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingLogItemsToFileValueText() As String
            Get
                Return ResourceManager.GetString("SavingLogItemsToFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingMyriadTaskErrorText() As String
            Get
                Return ResourceManager.GetString("SavingMyriadTaskErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingNewHourForToLogText() As String
            Get
                Return ResourceManager.GetString("SavingNewHourForToLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingNewLogItem0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("SavingNewLogItem0ToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingNewLogItem0ToSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("SavingNewLogItem0ToSqlDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingPresetToDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("SavingPresetToDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingScheduledLogText() As String
            Get
                Return ResourceManager.GetString("SavingScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingSettingsForOcpStationId0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("SavingSettingsForOcpStationId0ToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingSharedSettingsTo0Text() As String
            Get
                Return ResourceManager.GetString("SavingSharedSettingsTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingToMediawallText() As String
            Get
                Return ResourceManager.GetString("SavingToMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingUpdateReportErrorText() As String
            Get
                Return ResourceManager.GetString("SavingUpdateReportErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingUpdateReportResultsFileToValueErrorText() As String
            Get
                Return ResourceManager.GetString("SavingUpdateReportResultsFileToValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingYourMyriadPreferencesToFile0Text() As String
            Get
                Return ResourceManager.GetString("SavingYourMyriadPreferencesToFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Scanning0ForExtroText() As String
            Get
                Return ResourceManager.GetString("Scanning0ForExtroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScanningForDuplicatesText() As String
            Get
                Return ResourceManager.GetString("ScanningForDuplicatesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScanningMediaFileText() As String
            Get
                Return ResourceManager.GetString("ScanningMediaFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScanningMixdownText() As String
            Get
                Return ResourceManager.GetString("ScanningMixdownText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScanningScheduledLogForAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("ScanningScheduledLogForAdvertBreaksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScanningValueText() As String
            Get
                Return ResourceManager.GetString("ScanningValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScanningWaveform0Text() As String
            Get
                Return ResourceManager.GetString("ScanningWaveform0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Schedule0Text() As String
            Get
                Return ResourceManager.GetString("Schedule0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleAutofillProblemNoCategoriesWereSelectedToChooseFromOrCategoriesHadNoItemsValidForTimeRangeText() As String
            Get
                Return ResourceManager.GetString("ScheduleAutofillProblemNoCategoriesWereSelectedToChooseFromOrCategoriesHadNoItemsVa" &
                        "lidForTimeRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledAbbrCountText() As String
            Get
                Return ResourceManager.GetString("ScheduledAbbrCountText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledByMyriadScheduleReasonColon0Text() As String
            Get
                Return ResourceManager.GetString("ScheduledByMyriadScheduleReasonColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledColonText() As String
            Get
                Return ResourceManager.GetString("ScheduledColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledCountUnderOverText() As String
            Get
                Return ResourceManager.GetString("ScheduledCountUnderOverText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledHourText() As String
            Get
                Return ResourceManager.GetString("ScheduledHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledLogAnalysisText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogAnalysisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledLogDiscrepancyReportValueColonText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogDiscrepancyReportValueColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledLogHourInformationReportText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogHourInformationReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledLogHourInformationText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogHourInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledLogModeColonText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogModeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledLogText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledLogWarningsText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogWarningsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledMyriadTasksColonText() As String
            Get
                Return ResourceManager.GetString("ScheduledMyriadTasksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledMyriadTasksHeaderColonText() As String
            Get
                Return ResourceManager.GetString("ScheduledMyriadTasksHeaderColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledMyriadTasksText() As String
            Get
                Return ResourceManager.GetString("ScheduledMyriadTasksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledUntilValueText() As String
            Get
                Return ResourceManager.GetString("ScheduledUntilValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleFromText() As String
            Get
                Return ResourceManager.GetString("ScheduleFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleLinksFromTheseCategoriesInThisOrderColonText() As String
            Get
                Return ResourceManager.GetString("ScheduleLinksFromTheseCategoriesInThisOrderColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleLogText() As String
            Get
                Return ResourceManager.GetString("ScheduleLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleMainLogText() As String
            Get
                Return ResourceManager.GetString("ScheduleMainLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulePermissionsColonText() As String
            Get
                Return ResourceManager.GetString("SchedulePermissionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulePlusAbbrOnlyText() As String
            Get
                Return ResourceManager.GetString("SchedulePlusAbbrOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleSongsFromTheseCategoriesInThisOrderColonText() As String
            Get
                Return ResourceManager.GetString("ScheduleSongsFromTheseCategoriesInThisOrderColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleText() As String
            Get
                Return ResourceManager.GetString("ScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleTheMainLogText() As String
            Get
                Return ResourceManager.GetString("ScheduleTheMainLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleToText() As String
            Get
                Return ResourceManager.GetString("ScheduleToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleWarningsReportColonValueText() As String
            Get
                Return ResourceManager.GetString("ScheduleWarningsReportColonValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Scheduling0To1Text() As String
            Get
                Return ResourceManager.GetString("Scheduling0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingAdvertsColonValueText() As String
            Get
                Return ResourceManager.GetString("SchedulingAdvertsColonValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingAdvertsIntoScheduledLogText() As String
            Get
                Return ResourceManager.GetString("SchedulingAdvertsIntoScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingCompleteText() As String
            Get
                Return ResourceManager.GetString("SchedulingCompleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingEllipsisText() As String
            Get
                Return ResourceManager.GetString("SchedulingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingForValueAndHourText() As String
            Get
                Return ResourceManager.GetString("SchedulingForValueAndHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingHoursText() As String
            Get
                Return ResourceManager.GetString("SchedulingHoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingIntoScheduledLogText() As String
            Get
                Return ResourceManager.GetString("SchedulingIntoScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingItemsText() As String
            Get
                Return ResourceManager.GetString("SchedulingItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingLogText() As String
            Get
                Return ResourceManager.GetString("SchedulingLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingMergingAdvertsText() As String
            Get
                Return ResourceManager.GetString("SchedulingMergingAdvertsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingSettingsText() As String
            Get
                Return ResourceManager.GetString("SchedulingSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScriptContentOptionsColonText() As String
            Get
                Return ResourceManager.GetString("ScriptContentOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchArtistText() As String
            Get
                Return ResourceManager.GetString("SearchArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchDescriptionText() As String
            Get
                Return ResourceManager.GetString("SearchDescriptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchForAudioEditorText() As String
            Get
                Return ResourceManager.GetString("SearchForAudioEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchForDuplicatesText() As String
            Get
                Return ResourceManager.GetString("SearchForDuplicatesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchingForDuplicateMediaErrorText() As String
            Get
                Return ResourceManager.GetString("SearchingForDuplicateMediaErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchingForFilesText() As String
            Get
                Return ResourceManager.GetString("SearchingForFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchingMediaItemsMatching0From1To2FromDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("SearchingMediaItemsMatching0From1To2FromDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchingMediaText() As String
            Get
                Return ResourceManager.GetString("SearchingMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchInternetForArtistText() As String
            Get
                Return ResourceManager.GetString("SearchInternetForArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchInternetForDescriptionText() As String
            Get
                Return ResourceManager.GetString("SearchInternetForDescriptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchInternetForTitleText() As String
            Get
                Return ResourceManager.GetString("SearchInternetForTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchTitlesText() As String
            Get
                Return ResourceManager.GetString("SearchTitlesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchTitleText() As String
            Get
                Return ResourceManager.GetString("SearchTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchTracksFailedText() As String
            Get
                Return ResourceManager.GetString("SearchTracksFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecondaryMyriadRemoteEditServerConnectionColonText() As String
            Get
                Return ResourceManager.GetString("SecondaryMyriadRemoteEditServerConnectionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityDatabaseHousekeepingResultValueText() As String
            Get
                Return ResourceManager.GetString("SecurityDatabaseHousekeepingResultValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityDatabaseMaintenanceResultValueText() As String
            Get
                Return ResourceManager.GetString("SecurityDatabaseMaintenanceResultValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("SecurityDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityGroupsCouldNotBeReadFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("SecurityGroupsCouldNotBeReadFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityInformationText() As String
            Get
                Return ResourceManager.GetString("SecurityInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectAnImageToImportColonText() As String
            Get
                Return ResourceManager.GetString("SelectAnImageToImportColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectArtistGroupsToAddUpdateText() As String
            Get
                Return ResourceManager.GetString("SelectArtistGroupsToAddUpdateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectASchedulingPresetText() As String
            Get
                Return ResourceManager.GetString("SelectASchedulingPresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectClockText() As String
            Get
                Return ResourceManager.GetString("SelectClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedArtistGroupCollectionCouldNotBeDownloadedPleaseWaitFewMinutesTryAgainText() As String
            Get
                Return ResourceManager.GetString("SelectedArtistGroupCollectionCouldNotBeDownloadedPleaseWaitFewMinutesTryAgainText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedAttributeColonText() As String
            Get
                Return ResourceManager.GetString("SelectedAttributeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedAudioFormatOnlyAllowsForMixingDown3HoursLogText() As String
            Get
                Return ResourceManager.GetString("SelectedAudioFormatOnlyAllowsForMixingDown3HoursLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedCharacteristicColonText() As String
            Get
                Return ResourceManager.GetString("SelectedCharacteristicColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedDatabaseDoesNotAppearToBeValidMusic1DatabaseText() As String
            Get
                Return ResourceManager.GetString("SelectedDatabaseDoesNotAppearToBeValidMusic1DatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedDoesNotContainAnySongsOrLinksSoCannotImportFromItText() As String
            Get
                Return ResourceManager.GetString("SelectedDoesNotContainAnySongsOrLinksSoCannotImportFromItText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedImageFileValueCannotBeFoundText() As String
            Get
                Return ResourceManager.GetString("SelectedImageFileValueCannotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedItemHasNoSettingsText() As String
            Get
                Return ResourceManager.GetString("SelectedItemHasNoSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedItemsText() As String
            Get
                Return ResourceManager.GetString("SelectedItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedStationColonText() As String
            Get
                Return ResourceManager.GetString("SelectedStationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFileOrDatabasesYouWantToReadInformationFromText() As String
            Get
                Return ResourceManager.GetString("SelectFileOrDatabasesYouWantToReadInformationFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFileToImportText() As String
            Get
                Return ResourceManager.GetString("SelectFileToImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFileToSaveToText() As String
            Get
                Return ResourceManager.GetString("SelectFileToSaveToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolderToImportFromText() As String
            Get
                Return ResourceManager.GetString("SelectFolderToImportFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectingImageFileFromDriveText() As String
            Get
                Return ResourceManager.GetString("SelectingImageFileFromDriveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectItemsToImportText() As String
            Get
                Return ResourceManager.GetString("SelectItemsToImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectLocationText() As String
            Get
                Return ResourceManager.GetString("SelectLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectMusic1DatabaseColonText() As String
            Get
                Return ResourceManager.GetString("SelectMusic1DatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectMusic1DatabaseText() As String
            Get
                Return ResourceManager.GetString("SelectMusic1DatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("SelectMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectIxdeLinDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("SelectIxdeLinDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("SelectIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectOneTheseExistingClocksColonText() As String
            Get
                Return ResourceManager.GetString("SelectOneTheseExistingClocksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectRcsSelectorDatabaseText() As String
            Get
                Return ResourceManager.GetString("SelectRcsSelectorDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectRcsSelectorV15DatabaseColonText() As String
            Get
                Return ResourceManager.GetString("SelectRcsSelectorV15DatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectRemoteDatabaseConnectionText() As String
            Get
                Return ResourceManager.GetString("SelectRemoteDatabaseConnectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectSegmentBelowToFilterRightHandChartText() As String
            Get
                Return ResourceManager.GetString("SelectSegmentBelowToFilterRightHandChartText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectSourceInformationText() As String
            Get
                Return ResourceManager.GetString("SelectSourceInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectStationAttributeText() As String
            Get
                Return ResourceManager.GetString("SelectStationAttributeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectStationColonText() As String
            Get
                Return ResourceManager.GetString("SelectStationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectStationsWithBracketsText() As String
            Get
                Return ResourceManager.GetString("SelectStationsWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectStationText() As String
            Get
                Return ResourceManager.GetString("SelectStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectTheFileToExportToText() As String
            Get
                Return ResourceManager.GetString("SelectTheFileToExportToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectTheSQLServerInstanceAndTheLocationOfMyriadDataFilesText() As String
            Get
                Return ResourceManager.GetString("SelectTheSQLServerInstanceAndTheLocationOfMyriadDataFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectYearText() As String
            Get
                Return ResourceManager.GetString("SelectYearText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SemaphoreCouldNotBeRequestedText() As String
            Get
                Return ResourceManager.GetString("SemaphoreCouldNotBeRequestedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendAsInAppNotificationTooltip() As String
            Get
                Return ResourceManager.GetString("SendAsInAppNotificationTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SenderDetailsColonText() As String
            Get
                Return ResourceManager.GetString("SenderDetailsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingExportsEllipsisText() As String
            Get
                Return ResourceManager.GetString("SendingExportsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingRequestToShutdownRequestedApplicationForStationText() As String
            Get
                Return ResourceManager.GetString("SendingRequestToShutdownRequestedApplicationForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingScheduledLogToStationExportsText() As String
            Get
                Return ResourceManager.GetString("SendingScheduledLogToStationExportsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendLogsToPlayoutText() As String
            Get
                Return ResourceManager.GetString("SendLogsToPlayoutText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
