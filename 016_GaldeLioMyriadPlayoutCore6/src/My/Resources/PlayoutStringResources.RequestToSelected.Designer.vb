Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property RequestMediaIncludesMediaIdSThatAreHigherThanMaximumMediaIdForRemoteMediawall0Text() As String
            Get
                Return ResourceManager.GetString("RequestMediaIncludesMediaIdSThatAreHigherThanMaximumMediaIdForRemoteMediawall0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestPlayQAEItemSuccessText() As String
            Get
                Return ResourceManager.GetString("RequestPlayQAEItemSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestReleaseOnAirControlSlioNumberColonText() As String
            Get
                Return ResourceManager.GetString("RequestReleaseOnAirControlSlioNumberColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestSlotText() As String
            Get
                Return ResourceManager.GetString("RequestSlotText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestToDisableOTPForValueRejectedCodeInvalidErrorText() As String
            Get
                Return ResourceManager.GetString("RequestToDisableOTPForValueRejectedCodeInvalidErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestToDisableOTPForValueRejectedUserNotEnabledForOTPErrorText() As String
            Get
                Return ResourceManager.GetString("RequestToDisableOTPForValueRejectedUserNotEnabledForOTPErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestToImportTransportFileIntoValueByTaskText() As String
            Get
                Return ResourceManager.GetString("RequestToImportTransportFileIntoValueByTaskText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestToImportTransportFileIntoValueText() As String
            Get
                Return ResourceManager.GetString("RequestToImportTransportFileIntoValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestToJoinLiveRoomForLocationValueText() As String
            Get
                Return ResourceManager.GetString("RequestToJoinLiveRoomForLocationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestToRemoveLinkToLiveRoomForLocationValueText() As String
            Get
                Return ResourceManager.GetString("RequestToRemoveLinkToLiveRoomForLocationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestToValidateBDotRAccountDetailsNoResponseText() As String
            Get
                Return ResourceManager.GetString("RequestToValidateBDotRAccountDetailsNoResponseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReReadingUpdatedArtistgroupsFromLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReReadingUpdatedArtistgroupsFromLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReReadingUpdatedArtistgroupsFromRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReReadingUpdatedArtistgroupsFromRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReReadingUpdatedClockassignmentsFromLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReReadingUpdatedClockassignmentsFromLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReReadingUpdatedClockassignmentsFromRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReReadingUpdatedClockassignmentsFromRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReReadingUpdatedClocksFromLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReReadingUpdatedClocksFromLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReReadingUpdatedClocksFromRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReReadingUpdatedClocksFromRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReReadingUpdatedStationrulesFromLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReReadingUpdatedStationrulesFromLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReReadingUpdatedStationrulesFromRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReReadingUpdatedStationrulesFromRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResearchNotAvailableForThisStationText() As String
            Get
                Return ResourceManager.GetString("ResearchNotAvailableForThisStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetAllFiltersAboveToDefaultText() As String
            Get
                Return ResourceManager.GetString("ResetAllFiltersAboveToDefaultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetsNumberTimesThisItemHasPlayedInPacketUsedByFutureMovesToControlWhenFutureMoveShouldHappenTooltip() As String
            Get
                Return ResourceManager.GetString("ResetsNumberTimesThisItemHasPlayedInPacketUsedByFutureMovesToControlWhenFutureMove" &
                        "ShouldHappenTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetThisWindowToItsInitialStateTooltip() As String
            Get
                Return ResourceManager.GetString("ResetThisWindowToItsInitialStateTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResettingAutofadeStatusInformationForLogItem0Text() As String
            Get
                Return ResourceManager.GetString("ResettingAutofadeStatusInformationForLogItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResettingPlayingStatusInformationForHourSequence0Text() As String
            Get
                Return ResourceManager.GetString("ResettingPlayingStatusInformationForHourSequence0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetTotalPlayCountTooltip() As String
            Get
                Return ResourceManager.GetString("ResetTotalPlayCountTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetValueTotalPlayCountText() As String
            Get
                Return ResourceManager.GetString("ResetValueTotalPlayCountText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetVolumesForThisItemTooltip() As String
            Get
                Return ResourceManager.GetString("ResetVolumesForThisItemTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RESMustBeRunningV671OrHigherToReplicateUserSettingsDirectoryItemsTheRemoteEditServerCurrentlyRunningV0Text() As String
            Get
                Return ResourceManager.GetString("RESMustBeRunningV671OrHigherToReplicateUserSettingsDirectoryItemsTheRemoteEditServ" &
                        "erCurrentlyRunningV0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RESNotConfiguredToUseMyriadNewsDatabaseText() As String
            Get
                Return ResourceManager.GetString("RESNotConfiguredToUseMyriadNewsDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResponseToTheRequestToJoinTheRoomWasNotValidText() As String
            Get
                Return ResourceManager.GetString("ResponseToTheRequestToJoinTheRoomWasNotValidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResReplicationPartnerDoesNotSupportQueryingLastTimeRemoteDatabaseCarriedOutMediaSyncText() As String
            Get
                Return ResourceManager.GetString("ResReplicationPartnerDoesNotSupportQueryingLastTimeRemoteDatabaseCarriedOutMediaSync" &
                        "Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResReplicationPartnerDoesNotSupportRemotelyImportingMediaFromIndividualFilesText() As String
            Get
                Return ResourceManager.GetString("ResReplicationPartnerDoesNotSupportRemotelyImportingMediaFromIndividualFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResReplicationPartnerDoesNotSupportRemotelyUpdatingStationDetailsText() As String
            Get
                Return ResourceManager.GetString("ResReplicationPartnerDoesNotSupportRemotelyUpdatingStationDetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResReplicationPartnerDoesNotSupportWritingLastTimeRemoteDatabaseCarriedOutMediaSyncText() As String
            Get
                Return ResourceManager.GetString("ResReplicationPartnerDoesNotSupportWritingLastTimeRemoteDatabaseCarriedOutMediaSync" &
                        "Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestartText() As String
            Get
                Return ResourceManager.GetString("RestartText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestartXKeysConnectionMenuText() As String
            Get
                Return ResourceManager.GetString("RestartXKeysConnectionMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestHourMenuText() As String
            Get
                Return ResourceManager.GetString("RestHourMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreDeletedIntoMediaItemFailedText() As String
            Get
                Return ResourceManager.GetString("RestoreDeletedIntoMediaItemFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreDeletedIntoMediaItemText() As String
            Get
                Return ResourceManager.GetString("RestoreDeletedIntoMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestorePreviousVersionIntoMediaItemPromptText() As String
            Get
                Return ResourceManager.GetString("RestorePreviousVersionIntoMediaItemPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoringLogItemText() As String
            Get
                Return ResourceManager.GetString("RestoringLogItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoringPreviousVersionEllipsisText() As String
            Get
                Return ResourceManager.GetString("RestoringPreviousVersionEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestrictionsAbbrTabCaptionText() As String
            Get
                Return ResourceManager.GetString("RestrictionsAbbrTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestrictionsText() As String
            Get
                Return ResourceManager.GetString("RestrictionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResultColonValueText() As String
            Get
                Return ResourceManager.GetString("ResultColonValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnValueWillBeInvalidOrOneOfColonText() As String
            Get
                Return ResourceManager.GetString("ReturnValueWillBeInvalidOrOneOfColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReversesTheSelectionTooltip() As String
            Get
                Return ResourceManager.GetString("ReversesTheSelectionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReversingEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReversingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReviewWhichLocalStationsWillMatchWithRemoteStationsText() As String
            Get
                Return ResourceManager.GetString("ReviewWhichLocalStationsWillMatchWithRemoteStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RevisionColonText() As String
            Get
                Return ResourceManager.GetString("RevisionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RightColumnColonText() As String
            Get
                Return ResourceManager.GetString("RightColumnColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RightsTabCaptionText() As String
            Get
                Return ResourceManager.GetString("RightsTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RightText() As String
            Get
                Return ResourceManager.GetString("RightText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RMSNormaliseTheENTIREFileToASetVolumeText() As String
            Get
                Return ResourceManager.GetString("RMSNormaliseTheENTIREFileToASetVolumeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RMSNormalisingToValueDecibelsEllipsisText() As String
            Get
                Return ResourceManager.GetString("RMSNormalisingToValueDecibelsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RowPrefixValueText() As String
            Get
                Return ResourceManager.GetString("RowPrefixValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RowsColonValueText() As String
            Get
                Return ResourceManager.GetString("RowsColonValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RowsValueText() As String
            Get
                Return ResourceManager.GetString("RowsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunHistoryReportForEditsOfThisItemMyriadV64AndEarlierMenuText() As String
            Get
                Return ResourceManager.GetString("RunHistoryReportForEditsOfThisItemMyriadV64AndEarlierMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunMyriadInDarkModePromptText() As String
            Get
                Return ResourceManager.GetString("RunMyriadInDarkModePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunningHouseKeepingText() As String
            Get
                Return ResourceManager.GetString("RunningHouseKeepingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunningMyriadDatabaseMaintenanceText() As String
            Get
                Return ResourceManager.GetString("RunningMyriadDatabaseMaintenanceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunReportAllActionsForThisItemInUserHistoryTooltip() As String
            Get
                Return ResourceManager.GetString("RunReportAllActionsForThisItemInUserHistoryTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveAsNewMyriadAutoplayerPlaylistMenuText() As String
            Get
                Return ResourceManager.GetString("SaveAsNewMyriadAutoplayerPlaylistMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveAttributesToAddAsDefaultText() As String
            Get
                Return ResourceManager.GetString("SaveAttributesToAddAsDefaultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveChangesToMediaItemValuePromptText() As String
            Get
                Return ResourceManager.GetString("SaveChangesToMediaItemValuePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveChangesToSegueTooltip() As String
            Get
                Return ResourceManager.GetString("SaveChangesToSegueTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveCtrlSpaceTooltip() As String
            Get
                Return ResourceManager.GetString("SaveCtrlSpaceTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveCurrentSettingsAsNewPresetTooltip() As String
            Get
                Return ResourceManager.GetString("SaveCurrentSettingsAsNewPresetTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavedLocalDirectoryUser0Text() As String
            Get
                Return ResourceManager.GetString("SavedLocalDirectoryUser0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavedRemoteDirectoryUser0Text() As String
            Get
                Return ResourceManager.GetString("SavedRemoteDirectoryUser0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavedValuePresetValueText() As String
            Get
                Return ResourceManager.GetString("SavedValuePresetValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveInformationText() As String
            Get
                Return ResourceManager.GetString("SaveInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveLayoutAsText() As String
            Get
                Return ResourceManager.GetString("SaveLayoutAsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveLiveReadScriptReferenceText() As String
            Get
                Return ResourceManager.GetString("SaveLiveReadScriptReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveMappingsAsDefaultText() As String
            Get
                Return ResourceManager.GetString("SaveMappingsAsDefaultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveNewPresetText() As String
            Get
                Return ResourceManager.GetString("SaveNewPresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveNewRecordingValuePromptText() As String
            Get
                Return ResourceManager.GetString("SaveNewRecordingValuePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveOverAnExistingMyriadAutoplayerPlaylistMenuText() As String
            Get
                Return ResourceManager.GetString("SaveOverAnExistingMyriadAutoplayerPlaylistMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavePacketText() As String
            Get
                Return ResourceManager.GetString("SavePacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavePadListToFileMenuText() As String
            Get
                Return ResourceManager.GetString("SavePadListToFileMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveSearchPresetTooltip() As String
            Get
                Return ResourceManager.GetString("SaveSearchPresetTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveThisRecordingTooltip() As String
            Get
                Return ResourceManager.GetString("SaveThisRecordingTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingAutoplayerScheduleText() As String
            Get
                Return ResourceManager.GetString("SavingAutoplayerScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingItemEllipsisText() As String
            Get
                Return ResourceManager.GetString("SavingItemEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingPlayoutSettingsErrorText() As String
            Get
                Return ResourceManager.GetString("SavingPlayoutSettingsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingSettingsText() As String
            Get
                Return ResourceManager.GetString("SavingSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingSettingsToFile0Text() As String
            Get
                Return ResourceManager.GetString("SavingSettingsToFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingTheGoogleCredentialsIntoValueText() As String
            Get
                Return ResourceManager.GetString("SavingTheGoogleCredentialsIntoValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingTheMediaItemText() As String
            Get
                Return ResourceManager.GetString("SavingTheMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingTheMediaItemValueErrorText() As String
            Get
                Return ResourceManager.GetString("SavingTheMediaItemValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingTheMediaToTheFileThisCouldBeIfTheFileIsInUseSomewhereText() As String
            Get
                Return ResourceManager.GetString("SavingTheMediaToTheFileThisCouldBeIfTheFileIsInUseSomewhereText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingTheReportToValueErrorText() As String
            Get
                Return ResourceManager.GetString("SavingTheReportToValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Scanning0PercentEllipsisText() As String
            Get
                Return ResourceManager.GetString("Scanning0PercentEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScanningAudioText() As String
            Get
                Return ResourceManager.GetString("ScanningAudioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScanningEllipsisText() As String
            Get
                Return ResourceManager.GetString("ScanningEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScanningRecordingText() As String
            Get
                Return ResourceManager.GetString("ScanningRecordingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulableText() As String
            Get
                Return ResourceManager.GetString("SchedulableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleAbbrCountTotalWithBracketsText() As String
            Get
                Return ResourceManager.GetString("ScheduleAbbrCountTotalWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleAdvertsUsingBuiltInMyriadScheduleSystemText() As String
            Get
                Return ResourceManager.GetString("ScheduleAdvertsUsingBuiltInMyriadScheduleSystemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledLogPlusWarningsText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogPlusWarningsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledLogUppercaseText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogUppercaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledMyriadTasksMenuText() As String
            Get
                Return ResourceManager.GetString("ScheduledMyriadTasksMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledUntilColonText() As String
            Get
                Return ResourceManager.GetString("ScheduledUntilColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleImportLogText() As String
            Get
                Return ResourceManager.GetString("ScheduleImportLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleImportMultipleHoursIntoScheduledLogMenuText() As String
            Get
                Return ResourceManager.GetString("ScheduleImportMultipleHoursIntoScheduledLogMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleImportText() As String
            Get
                Return ResourceManager.GetString("ScheduleImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleLogValueToValueSuccessText() As String
            Get
                Return ResourceManager.GetString("ScheduleLogValueToValueSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleOrImportNewScheduledLogText() As String
            Get
                Return ResourceManager.GetString("ScheduleOrImportNewScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingDetailsColonText() As String
            Get
                Return ResourceManager.GetString("SchedulingDetailsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingFromValueToValueText() As String
            Get
                Return ResourceManager.GetString("SchedulingFromValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingHourRestrictionsInfoParenthesesText() As String
            Get
                Return ResourceManager.GetString("SchedulingHourRestrictionsInfoParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingInformationDisplayOptionsColonText() As String
            Get
                Return ResourceManager.GetString("SchedulingInformationDisplayOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingInformationMenuText() As String
            Get
                Return ResourceManager.GetString("SchedulingInformationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingIsAlreadyUnderwayText() As String
            Get
                Return ResourceManager.GetString("SchedulingIsAlreadyUnderwayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingReportsMenuText() As String
            Get
                Return ResourceManager.GetString("SchedulingReportsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingReportsText() As String
            Get
                Return ResourceManager.GetString("SchedulingReportsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingSettingsEGHowFarAheadBulletText() As String
            Get
                Return ResourceManager.GetString("SchedulingSettingsEGHowFarAheadBulletText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingSummaryText() As String
            Get
                Return ResourceManager.GetString("SchedulingSummaryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScreenText() As String
            Get
                Return ResourceManager.GetString("ScreenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScreenValueText() As String
            Get
                Return ResourceManager.GetString("ScreenValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScriptsMenuText() As String
            Get
                Return ResourceManager.GetString("ScriptsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScriptsText() As String
            Get
                Return ResourceManager.GetString("ScriptsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScrollDownTooltip() As String
            Get
                Return ResourceManager.GetString("ScrollDownTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScrollEntireMediawallPageToLeftTooltip() As String
            Get
                Return ResourceManager.GetString("ScrollEntireMediawallPageToLeftTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScrollEntireMediawallPageToRightTooltip() As String
            Get
                Return ResourceManager.GetString("ScrollEntireMediawallPageToRightTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScrollLeftPageupTooltip() As String
            Get
                Return ResourceManager.GetString("ScrollLeftPageupTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScrollRightPagedownTooltip() As String
            Get
                Return ResourceManager.GetString("ScrollRightPagedownTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScrollUpTooltip() As String
            Get
                Return ResourceManager.GetString("ScrollUpTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchAdvertsText() As String
            Get
                Return ResourceManager.GetString("SearchAdvertsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchAlbumTitlesText() As String
            Get
                Return ResourceManager.GetString("SearchAlbumTitlesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchAllOtherSearchableInfoText() As String
            Get
                Return ResourceManager.GetString("SearchAllOtherSearchableInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchArtistsText() As String
            Get
                Return ResourceManager.GetString("SearchArtistsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchByDescriptionText() As String
            Get
                Return ResourceManager.GetString("SearchByDescriptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchByExternalReferenceText() As String
            Get
                Return ResourceManager.GetString("SearchByExternalReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchByTitleArtistText() As String
            Get
                Return ResourceManager.GetString("SearchByTitleArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchByTitleText() As String
            Get
                Return ResourceManager.GetString("SearchByTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchDescriptionsText() As String
            Get
                Return ResourceManager.GetString("SearchDescriptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchForImage() As String
            Get
                Return ResourceManager.GetString("SearchForImage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchForItemsThatContain0Text() As String
            Get
                Return ResourceManager.GetString("SearchForItemsThatContain0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchForMediaItemToAssignToThisStationText() As String
            Get
                Return ResourceManager.GetString("SearchForMediaItemToAssignToThisStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchForWikipediaPageText() As String
            Get
                Return ResourceManager.GetString("SearchForWikipediaPageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchLinksText() As String
            Get
                Return ResourceManager.GetString("SearchLinksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchOthersText() As String
            Get
                Return ResourceManager.GetString("SearchOthersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchPresetsText() As String
            Get
                Return ResourceManager.GetString("SearchPresetsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchResultsText() As String
            Get
                Return ResourceManager.GetString("SearchResultsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchSettingsText() As String
            Get
                Return ResourceManager.GetString("SearchSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchSongsText() As String
            Get
                Return ResourceManager.GetString("SearchSongsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchWikipediaForArtistText() As String
            Get
                Return ResourceManager.GetString("SearchWikipediaForArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchWikipediaForColonText() As String
            Get
                Return ResourceManager.GetString("SearchWikipediaForColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityDatabaseHousekeepingText() As String
            Get
                Return ResourceManager.GetString("SecurityDatabaseHousekeepingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityDatabaseMaintenanceText() As String
            Get
                Return ResourceManager.GetString("SecurityDatabaseMaintenanceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("SecurityDatabaseValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SeeInformationAboutDownloadServiceDataUsePolicyText() As String
            Get
                Return ResourceManager.GetString("SeeInformationAboutDownloadServiceDataUsePolicyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SeekItemInPlayerValueToValueSuccessText() As String
            Get
                Return ResourceManager.GetString("SeekItemInPlayerValueToValueSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SeeMoreLayoutsOnlineMenuText() As String
            Get
                Return ResourceManager.GetString("SeeMoreLayoutsOnlineMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SeeSomeExampleSongsThatThisLinkWouldBeAllowedToScheduleBeforeText() As String
            Get
                Return ResourceManager.GetString("SeeSomeExampleSongsThatThisLinkWouldBeAllowedToScheduleBeforeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SeeValueForInformationText() As String
            Get
                Return ResourceManager.GetString("SeeValueForInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SegeditText() As String
            Get
                Return ResourceManager.GetString("SegeditText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SegueEditor0Text() As String
            Get
                Return ResourceManager.GetString("SegueEditor0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SegueeditorCurrentlyBusyNeedToWaitBeforeYouCanCloseItText() As String
            Get
                Return ResourceManager.GetString("SegueeditorCurrentlyBusyNeedToWaitBeforeYouCanCloseItText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SegueEditorText() As String
            Get
                Return ResourceManager.GetString("SegueEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SegueeditText() As String
            Get
                Return ResourceManager.GetString("SegueeditText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectArtistToMergeAllOthersIntoText() As String
            Get
                Return ResourceManager.GetString("SelectArtistToMergeAllOthersIntoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectDatabaseText() As String
            Get
                Return ResourceManager.GetString("SelectDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectDataLocationText() As String
            Get
                Return ResourceManager.GetString("SelectDataLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectDirectoryToExportMediaFilesToText() As String
            Get
                Return ResourceManager.GetString("SelectDirectoryToExportMediaFilesToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedInformationWasReplicatedText() As String
            Get
                Return ResourceManager.GetString("SelectedInformationWasReplicatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedItemNotOrphanedText() As String
            Get
                Return ResourceManager.GetString("SelectedItemNotOrphanedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedLocationCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("SelectedLocationCouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedLogItemsHaveBeenExportedTo0112Text() As String
            Get
                Return ResourceManager.GetString("SelectedLogItemsHaveBeenExportedTo0112Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedLogItemsHaveBeenMixedTo0112Text() As String
            Get
                Return ResourceManager.GetString("SelectedLogItemsHaveBeenMixedTo0112Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedMediaItemNotAnAudioMediaItemSoCannotBeExportedText() As String
            Get
                Return ResourceManager.GetString("SelectedMediaItemNotAnAudioMediaItemSoCannotBeExportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedPlayoutLocationCouldNotBeResolvedText() As String
            Get
                Return ResourceManager.GetString("SelectedPlayoutLocationCouldNotBeResolvedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedScreenCannotBeEditedBecauseItsNotEnabledInMyriadsApplicationSettingsText() As String
            Get
                Return ResourceManager.GetString("SelectedScreenCannotBeEditedBecauseItsNotEnabledInMyriadsApplicationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedStationCountExceedsLicenseText() As String
            Get
                Return ResourceManager.GetString("SelectedStationCountExceedsLicenseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedStationDoesNotCurrentlyHaveAnOnAirControllerText() As String
            Get
                Return ResourceManager.GetString("SelectedStationDoesNotCurrentlyHaveAnOnAirControllerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedStationNotFoundText() As String
            Get
                Return ResourceManager.GetString("SelectedStationNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedToStartLogHourQuiteFarAwayFromCurrentTimeAreYouSureText() As String
            Get
                Return ResourceManager.GetString("SelectedToStartLogHourQuiteFarAwayFromCurrentTimeAreYouSureText", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
