Option Strict On
Option Explicit On


Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property DontHavePermissionsToEditTheLogRemotelyCannotReadSchedulingPresetsText() As String
            Get
                Return ResourceManager.GetString("DontHavePermissionsToEditTheLogRemotelyCannotReadSchedulingPresetsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontHavePermissionsToEditTheLogRemotelyCannotSaveSchedulingPresetText() As String
            Get
                Return ResourceManager.GetString("DontHavePermissionsToEditTheLogRemotelyCannotSaveSchedulingPresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontHavePermissionsToMassEditLogRemotelyBySchedulingAdvertsText() As String
            Get
                Return ResourceManager.GetString("DontHavePermissionsToMassEditLogRemotelyBySchedulingAdvertsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontHavePermissionsToSeeActiveConnectionsNeedCanEditApplicationSettingsPermissionsText() As String
            Get
                Return ResourceManager.GetString("DontHavePermissionsToSeeActiveConnectionsNeedCanEditApplicationSettingsPermissionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontHavePermissionsToSeeUserHistoryCannotSeeRemoteEditSessionLogsText() As String
            Get
                Return ResourceManager.GetString("DontHavePermissionsToSeeUserHistoryCannotSeeRemoteEditSessionLogsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontHaveTheCorrectPermissionsToEditClocksText() As String
            Get
                Return ResourceManager.GetString("DontHaveTheCorrectPermissionsToEditClocksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontHaveTheCorrectPermissionsToEditDatabaseSettingsSoCannotReadNotificationChannelsText() As String
            Get
                Return ResourceManager.GetString("DontHaveTheCorrectPermissionsToEditDatabaseSettingsSoCannotReadNotificationChannelsTex" &
                        "t", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontHaveTheCorrectPermissionsToEditDatabaseSettingsSoCannotReadTheNotificationSubscriptionsText() As String
            Get
                Return ResourceManager.GetString("DontHaveTheCorrectPermissionsToEditDatabaseSettingsSoCannotReadTheNotificationSubscript" &
                        "ionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontHaveTheCorrectPermissionsToEditDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("DontHaveTheCorrectPermissionsToEditDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontHavetPermissionsToMassEditLogRemotelyRemovingAdsFromBreaksText() As String
            Get
                Return ResourceManager.GetString("DontHavetPermissionsToMassEditLogRemotelyRemovingAdsFromBreaksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontOpenStationWhenOpeningDatabaseText() As String
            Get
                Return ResourceManager.GetString("DontOpenStationWhenOpeningDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontSetTheExtroText() As String
            Get
                Return ResourceManager.GetString("DontSetTheExtroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoubleHeightLogItemsText() As String
            Get
                Return ResourceManager.GetString("DoubleHeightLogItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadAndInstallDemoMediaPackMenuText() As String
            Get
                Return ResourceManager.GetString("DownloadAndInstallDemoMediaPackMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadAndInstallDemoMediaPackPromptText() As String
            Get
                Return ResourceManager.GetString("DownloadAndInstallDemoMediaPackPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadArtistGroupInfoText() As String
            Get
                Return ResourceManager.GetString("DownloadArtistGroupInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadArtistGroupsFromInternetText() As String
            Get
                Return ResourceManager.GetString("DownloadArtistGroupsFromInternetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Downloaded01FromRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("Downloaded01FromRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadedAllRemoteContactCategoriesToLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("DownloadedAllRemoteContactCategoriesToLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadedAllRemoteSecurityGroupsToLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("DownloadedAllRemoteSecurityGroupsToLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadedAllRemoteStationAttributesForStationToLocalDatabaseFromRemoteStation1Text() As String
            Get
                Return ResourceManager.GetString("DownloadedAllRemoteStationAttributesForStationToLocalDatabaseFromRemoteStation1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadedArtistGroup0FromRemoteStationToLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("DownloadedArtistGroup0FromRemoteStationToLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadedClock0FromRemoteStationToLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("DownloadedClock0FromRemoteStationToLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadedClockAssignment0FromRemoteStationToLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("DownloadedClockAssignment0FromRemoteStationToLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadedMediaItem0ImportedIntoLocalMediawallText() As String
            Get
                Return ResourceManager.GetString("DownloadedMediaItem0ImportedIntoLocalMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadedScheduledLogForFromRemoteStationToLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("DownloadedScheduledLogForFromRemoteStationToLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadedStationRule0FromRemoteStationToLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("DownloadedStationRule0FromRemoteStationToLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Downloading01Text() As String
            Get
                Return ResourceManager.GetString("Downloading01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingAndInstallingDemoPackText() As String
            Get
                Return ResourceManager.GetString("DownloadingAndInstallingDemoPackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("DownloadingDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingDirectoryDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("DownloadingDirectoryDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingFile0EllipsisText() As String
            Get
                Return ResourceManager.GetString("DownloadingFile0EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingFilesForRemoteMedia0Text() As String
            Get
                Return ResourceManager.GetString("DownloadingFilesForRemoteMedia0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingFromMyriadPublicDataWebServiceText() As String
            Get
                Return ResourceManager.GetString("DownloadingFromMyriadPublicDataWebServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingInfoForMediaItemText() As String
            Get
                Return ResourceManager.GetString("DownloadingInfoForMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingMediaEllipsisText() As String
            Get
                Return ResourceManager.GetString("DownloadingMediaEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingMediaFromRemoteText() As String
            Get
                Return ResourceManager.GetString("DownloadingMediaFromRemoteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingStationInformationText() As String
            Get
                Return ResourceManager.GetString("DownloadingStationInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingStationSettingsForStationText() As String
            Get
                Return ResourceManager.GetString("DownloadingStationSettingsForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingStationSettingsText() As String
            Get
                Return ResourceManager.GetString("DownloadingStationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingTransportFileEllipsisText() As String
            Get
                Return ResourceManager.GetString("DownloadingTransportFileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadMediaPackFromValueText() As String
            Get
                Return ResourceManager.GetString("DownloadMediaPackFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadsHighlitHourFromRemoteStationUsingMyriadReplicationText() As String
            Get
                Return ResourceManager.GetString("DownloadsHighlitHourFromRemoteStationUsingMyriadReplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadsSampleListArtistGroupsFromGaldeLioAutomaticallyCreatingAnyMissingArtistsText() As String
            Get
                Return ResourceManager.GetString("DownloadsSampleListArtistGroupsFromGaldeLioAutomaticallyCreatingAnyMissingArtist" &
                        "sText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadThisItemFromRemoteStationMenuText() As String
            Get
                Return ResourceManager.GetString("DownloadThisItemFromRemoteStationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantAudioToBeScannedToDetermineBestCustomGainQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantAudioToBeScannedToDetermineBestCustomGainQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantItemsThatYouDontHavePermissionToEditToBeDeSelectedQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantItemsThatYouDontHavePermissionToEditToBeDeSelectedQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantSaveThisVoiceLinkQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantSaveThisVoiceLinkQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantSongsLinksToBeResetToJustTheirCategoriesReadyForFutureSchedulingQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantSongsLinksToBeResetToJustTheirCategoriesReadyForFutureSchedulingQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToContinueAndSaveSettingsAnywayPromptText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToContinueAndSaveSettingsAnywayPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToContinueCopyingRemainingMediaItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToContinueCopyingRemainingMediaItemsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToContinueCreatingRemaining1TransportFileQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToContinueCreatingRemaining1TransportFileQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToContinueCreatingRemainingTransportFilesQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToContinueCreatingRemainingTransportFilesQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToContinueExportingRemaining0MediaItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToContinueExportingRemaining0MediaItemsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToContinueExportingRemaining1MediaItemQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToContinueExportingRemaining1MediaItemQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToContinueFixingTimingDiscrepanciesOn0RemainingMediaItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToContinueFixingTimingDiscrepanciesOn0RemainingMediaItemsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToContinueMovingRemainingMediaItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToContinueMovingRemainingMediaItemsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToContinueSuffixQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToContinueSuffixQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToCreate0NewArtistGroupsUpdateRestore1ArtistGroupsQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToCreate0NewArtistGroupsUpdateRestore1ArtistGroupsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToExportEntireDayRatherThanJustThisSelectedHourPressNoToExportJustSelectedHourText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToExportEntireDayRatherThanJustThisSelectedHourPressNoToExportJustSelectedHour" &
                        "Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToOpenThisFolderInExplorerQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToOpenThisFolderInExplorerQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToRemoveAllAdvertsFromAdvertBreaksInDestinationHourQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToRemoveAllAdvertsFromAdvertBreaksInDestinationHourQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToResetThisWindowToItsInitialStateThisWillDeleteAllEnteredValuesQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToResetThisWindowToItsInitialStateThisWillDeleteAllEnteredValuesQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToRestorePreviousVersionThatWasDeletedSelectNoYouWantToImportIntoDifferentMediaItemText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToRestorePreviousVersionThatWasDeletedSelectNoYouWantToImportIntoDifferentMedi" &
                        "aItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToSaveChangesToThisSegueQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToSaveChangesToThisSegueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToSaveChangesYouMadeToMediaItem0QuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToSaveChangesYouMadeToMediaItem0QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToSaveChangesYouMadeToRecordingQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToSaveChangesYouMadeToRecordingQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToSeeInExplorerQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToSeeInExplorerQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToStartAfter0HasFinishedQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToStartAfter0HasFinishedQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DragDropAnAudioFileHereToSetInformationOptionalText() As String
            Get
                Return ResourceManager.GetString("DragDropAnAudioFileHereToSetInformationOptionalText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DragItemsHereToBuildPlaylistText() As String
            Get
                Return ResourceManager.GetString("DragItemsHereToBuildPlaylistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DragLogItemsHereToPermanentlyDeleteThemFromLogClickToRestoreBackIntoScheduledLogText() As String
            Get
                Return ResourceManager.GetString("DragLogItemsHereToPermanentlyDeleteThemFromLogClickToRestoreBackIntoScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DroppedItemCouldNotBeChangedToBe0Text() As String
            Get
                Return ResourceManager.GetString("DroppedItemCouldNotBeChangedToBe0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuckingToValueDecibelsEllipsisText() As String
            Get
                Return ResourceManager.GetString("DuckingToValueDecibelsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuckLevelColonText() As String
            Get
                Return ResourceManager.GetString("DuckLevelColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuckTheSelectionTooltip() As String
            Get
                Return ResourceManager.GetString("DuckTheSelectionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DumpAllPlayingSplitAdvertBreaksTooltip() As String
            Get
                Return ResourceManager.GetString("DumpAllPlayingSplitAdvertBreaksTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DumpAllPlayingSplitGroupsTooltip() As String
            Get
                Return ResourceManager.GetString("DumpAllPlayingSplitGroupsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DumpAnyPlayingBreaksText() As String
            Get
                Return ResourceManager.GetString("DumpAnyPlayingBreaksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DumpAnyPlayingGroupsText() As String
            Get
                Return ResourceManager.GetString("DumpAnyPlayingGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DumpQAEItemSuccessText() As String
            Get
                Return ResourceManager.GetString("DumpQAEItemSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DumpText() As String
            Get
                Return ResourceManager.GetString("DumpText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuplicateMediaFinderMenuText() As String
            Get
                Return ResourceManager.GetString("DuplicateMediaFinderMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuplicateMediaFinderText() As String
            Get
                Return ResourceManager.GetString("DuplicateMediaFinderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuplicateStationReference0FoundInLocalDatabaseSkippingThisStationText() As String
            Get
                Return ResourceManager.GetString("DuplicateStationReference0FoundInLocalDatabaseSkippingThisStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuplicateStationReference0FoundInRemoteDatabaseSkippingThisStationText() As String
            Get
                Return ResourceManager.GetString("DuplicateStationReference0FoundInRemoteDatabaseSkippingThisStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuplicateTypeText() As String
            Get
                Return ResourceManager.GetString("DuplicateTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DurationAudioLevelMustBeAboveToBeKeptText() As String
            Get
                Return ResourceManager.GetString("DurationAudioLevelMustBeAboveToBeKeptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DurationAudioLevelMustBeBelowBeforeDeletedText() As String
            Get
                Return ResourceManager.GetString("DurationAudioLevelMustBeBelowBeforeDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DurationColonText() As String
            Get
                Return ResourceManager.GetString("DurationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DurationOverridesColonText() As String
            Get
                Return ResourceManager.GetString("DurationOverridesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DynamicallyProcessAudioText() As String
            Get
                Return ResourceManager.GetString("DynamicallyProcessAudioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EchoDelayText() As String
            Get
                Return ResourceManager.GetString("EchoDelayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditArtistGroupsText() As String
            Get
                Return ResourceManager.GetString("EditArtistGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditArtistSText() As String
            Get
                Return ResourceManager.GetString("EditArtistSText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditAudioMonitorSettingsText() As String
            Get
                Return ResourceManager.GetString("EditAudioMonitorSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditAutoplayerScheduleText() As String
            Get
                Return ResourceManager.GetString("EditAutoplayerScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditClockAssignmentsText() As String
            Get
                Return ResourceManager.GetString("EditClockAssignmentsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditClockThatWasUsedToCreateThisHourMenuText() As String
            Get
                Return ResourceManager.GetString("EditClockThatWasUsedToCreateThisHourMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditedBulletinValueText() As String
            Get
                Return ResourceManager.GetString("EditedBulletinValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditedDateColonText() As String
            Get
                Return ResourceManager.GetString("EditedDateColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditedStoryValueRejectedNoEditPermissionText() As String
            Get
                Return ResourceManager.GetString("EditedStoryValueRejectedNoEditPermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditedStoryValueText() As String
            Get
                Return ResourceManager.GetString("EditedStoryValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditHistoryText() As String
            Get
                Return ResourceManager.GetString("EditHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditItemsDetailsText() As String
            Get
                Return ResourceManager.GetString("EditItemsDetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditItemTitlesText() As String
            Get
                Return ResourceManager.GetString("EditItemTitlesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditJumpButtonText() As String
            Get
                Return ResourceManager.GetString("EditJumpButtonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditLiveScriptsMenuText() As String
            Get
                Return ResourceManager.GetString("EditLiveScriptsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMediaItemCtrlInsertTooltip() As String
            Get
                Return ResourceManager.GetString("EditMediaItemCtrlInsertTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMediaItemMenuText() As String
            Get
                Return ResourceManager.GetString("EditMediaItemMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMediaItemsDetailsWithFullMediaEditingMenuText() As String
            Get
                Return ResourceManager.GetString("EditMediaItemsDetailsWithFullMediaEditingMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMenuText() As String
            Get
                Return ResourceManager.GetString("EditMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMyriadScheduleClockAssignmentsMenuText() As String
            Get
                Return ResourceManager.GetString("EditMyriadScheduleClockAssignmentsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMyriadScheduleStationRulesMenuText() As String
            Get
                Return ResourceManager.GetString("EditMyriadScheduleStationRulesMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditorText() As String
            Get
                Return ResourceManager.GetString("EditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditPacketText() As String
            Get
                Return ResourceManager.GetString("EditPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditRemoteSystemConnectionText() As String
            Get
                Return ResourceManager.GetString("EditRemoteSystemConnectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditReplicationStationsText() As String
            Get
                Return ResourceManager.GetString("EditReplicationStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditsDetailForCertainItemTypesForExampleAutohooksTimingEventsSplitItemPlaceholdersText() As String
            Get
                Return ResourceManager.GetString("EditsDetailForCertainItemTypesForExampleAutohooksTimingEventsSplitItemPlaceholdersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditSelectedPacketText() As String
            Get
                Return ResourceManager.GetString("EditSelectedPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditSettingsForThisItemMenuText() As String
            Get
                Return ResourceManager.GetString("EditSettingsForThisItemMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditStationReferenceText() As String
            Get
                Return ResourceManager.GetString("EditStationReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditTabCaptionText() As String
            Get
                Return ResourceManager.GetString("EditTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditThisHoursSettingsMenuText() As String
            Get
                Return ResourceManager.GetString("EditThisHoursSettingsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EffectDelayRateColonText() As String
            Get
                Return ResourceManager.GetString("EffectDelayRateColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EffectLevelColonText() As String
            Get
                Return ResourceManager.GetString("EffectLevelColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EffectRepeatLevelColonText() As String
            Get
                Return ResourceManager.GetString("EffectRepeatLevelColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EffectSweepRateColonText() As String
            Get
                Return ResourceManager.GetString("EffectSweepRateColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EitherTheLogItemOrMediaItemWasNotSuppliedText() As String
            Get
                Return ResourceManager.GetString("EitherTheLogItemOrMediaItemWasNotSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EmptiedRecycleBinText() As String
            Get
                Return ResourceManager.GetString("EmptiedRecycleBinText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EmptyRecycleBinFailedText() As String
            Get
                Return ResourceManager.GetString("EmptyRecycleBinFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableAdvancedHindenburgEditingFeaturesText() As String
            Get
                Return ResourceManager.GetString("EnableAdvancedHindenburgEditingFeaturesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableEnhancedSchedulingFeaturesForSongsAndLinksText() As String
            Get
                Return ResourceManager.GetString("EnableEnhancedSchedulingFeaturesForSongsAndLinksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableEnhancedSupportForKSeriesKeyboardsSuchAsK600K300EtcText() As String
            Get
                Return ResourceManager.GetString("EnableEnhancedSupportForKSeriesKeyboardsSuchAsK600K300EtcText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableMidiControllerSupportColonText() As String
            Get
                Return ResourceManager.GetString("EnableMidiControllerSupportColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnablingOTPForValueText() As String
            Get
                Return ResourceManager.GetString("EnablingOTPForValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnablingUsToCollectAnonymousUsageInfoText() As String
            Get
                Return ResourceManager.GetString("EnablingUsToCollectAnonymousUsageInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndDateCannotBeBeforeStartDateText() As String
            Get
                Return ResourceManager.GetString("EndDateCannotBeBeforeStartDateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndingColonText() As String
            Get
                Return ResourceManager.GetString("EndingColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndingEarlyDueToSegueEditingText() As String
            Get
                Return ResourceManager.GetString("EndingEarlyDueToSegueEditingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndingText() As String
            Get
                Return ResourceManager.GetString("EndingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndingTypeColonText() As String
            Get
                Return ResourceManager.GetString("EndingTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EngineHostRunningText() As String
            Get
                Return ResourceManager.GetString("EngineHostRunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnrollmentHasNotStartedErrorText() As String
            Get
                Return ResourceManager.GetString("EnrollmentHasNotStartedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnsuringItemInCategoryForStationText() As String
            Get
                Return ResourceManager.GetString("EnsuringItemInCategoryForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterDetailsRemoteMyriadPlayoutSystemThatYouWantToSynchroniseWithAddressUsuallyWebAddressText() As String
            Get
                Return ResourceManager.GetString("EnterDetailsRemoteMyriadPlayoutSystemThatYouWantToSynchroniseWithAddressUsuallyWebAddre" &
                        "ssText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterExternalReferenceForThisNewVoiceLinkColonText() As String
            Get
                Return ResourceManager.GetString("EnterExternalReferenceForThisNewVoiceLinkColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterNameOfPlaylistText() As String
            Get
                Return ResourceManager.GetString("EnterNameOfPlaylistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterUrlIncludingProtocolWithExampleText() As String
            Get
                Return ResourceManager.GetString("EnterUrlIncludingProtocolWithExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErasingColonText() As String
            Get
                Return ResourceManager.GetString("ErasingColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorFormattingResultText() As String
            Get
                Return ResourceManager.GetString("ErrorFormattingResultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExamplesColonText() As String
            Get
                Return ResourceManager.GetString("ExamplesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExamplesTabCaptionText() As String
            Get
                Return ResourceManager.GetString("ExamplesTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExceptionWhileProcessingArtistGroupsColon0Text() As String
            Get
                Return ResourceManager.GetString("ExceptionWhileProcessingArtistGroupsColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExceptionWhileProcessingClockassignmentsColonText() As String
            Get
                Return ResourceManager.GetString("ExceptionWhileProcessingClockassignmentsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExceptionWhileProcessingClocksColon0Text() As String
            Get
                Return ResourceManager.GetString("ExceptionWhileProcessingClocksColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExceptionWhileProcessingMediaColon0Text() As String
            Get
                Return ResourceManager.GetString("ExceptionWhileProcessingMediaColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExceptionWhileProcessingStationRulesColon0Text() As String
            Get
                Return ResourceManager.GetString("ExceptionWhileProcessingStationRulesColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExceptionWhileReadingFromScheduledLogColon0Text() As String
            Get
                Return ResourceManager.GetString("ExceptionWhileReadingFromScheduledLogColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExecuteCommand0Slash1Text() As String
            Get
                Return ResourceManager.GetString("ExecuteCommand0Slash1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExecuteCommand0Text() As String
            Get
                Return ResourceManager.GetString("ExecuteCommand0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExistingAttributesCouldNotBeReadToUpdateText() As String
            Get
                Return ResourceManager.GetString("ExistingAttributesCouldNotBeReadToUpdateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExistingAttributeValueCouldNotBeRemovedText() As String
            Get
                Return ResourceManager.GetString("ExistingAttributeValueCouldNotBeRemovedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExistingMediaItemEmptySoCannotHaveAudioReplacedText() As String
            Get
                Return ResourceManager.GetString("ExistingMediaItemEmptySoCannotHaveAudioReplacedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitColonValueText() As String
            Get
                Return ResourceManager.GetString("ExitColonValueText", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
