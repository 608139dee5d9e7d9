Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property ValueUnusedItemTitlesHaveBeenDeletedText() As String
            Get
                Return ResourceManager.GetString("ValueUnusedItemTitlesHaveBeenDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueWithBracketsText() As String
            Get
                Return ResourceManager.GetString("ValueWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VerticalNavigationButtonsText() As String
            Get
                Return ResourceManager.GetString("VerticalNavigationButtonsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VibratoFrequencyColonText() As String
            Get
                Return ResourceManager.GetString("VibratoFrequencyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VibratoLevelColonText() As String
            Get
                Return ResourceManager.GetString("VibratoLevelColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VideoStreamText() As String
            Get
                Return ResourceManager.GetString("VideoStreamText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewLogText() As String
            Get
                Return ResourceManager.GetString("ViewLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewOptionsColonText() As String
            Get
                Return ResourceManager.GetString("ViewOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewStyleColonText() As String
            Get
                Return ResourceManager.GetString("ViewStyleColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VoiceLinkProviderNotConfiguredText() As String
            Get
                Return ResourceManager.GetString("VoiceLinkProviderNotConfiguredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VoiceSourceNotSupportedForGettingDefaultVoiceSettingsText() As String
            Get
                Return ResourceManager.GetString("VoiceSourceNotSupportedForGettingDefaultVoiceSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VoiceTrackPlaceholderMenuText() As String
            Get
                Return ResourceManager.GetString("VoiceTrackPlaceholderMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VolumeToNormaliseTheAudioToColonText() As String
            Get
                Return ResourceManager.GetString("VolumeToNormaliseTheAudioToColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitForTaskCompletionWarningText() As String
            Get
                Return ResourceManager.GetString("WaitForTaskCompletionWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitingForGoWithBracketsText() As String
            Get
                Return ResourceManager.GetString("WaitingForGoWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitingForSmartTransferText() As String
            Get
                Return ResourceManager.GetString("WaitingForSmartTransferText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitingSecondsToReCheckDatabase1ExistsEllipsisText() As String
            Get
                Return ResourceManager.GetString("WaitingSecondsToReCheckDatabase1ExistsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitingToUpdateEllipsisWithBracketsText() As String
            Get
                Return ResourceManager.GetString("WaitingToUpdateEllipsisWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitUntilScheduleFinishedWarningText() As String
            Get
                Return ResourceManager.GetString("WaitUntilScheduleFinishedWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Warning0IssuesHappenedDuringCopySelectedAttributes1Text() As String
            Get
                Return ResourceManager.GetString("Warning0IssuesHappenedDuringCopySelectedAttributes1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningCurrentlyProblemWithConnectionToSqlDatabasePlaybackWillContinueForNowMayStopWhenCacheRunsOutText() As String
            Get
                Return ResourceManager.GetString("WarningCurrentlyProblemWithConnectionToSqlDatabasePlaybackWillContinueForNowMayStopW" & _
                        "henCacheRunsOutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningRESShouldIdeallyBeRunningV671OrHigherToWorkWithThisVersionMyriadTheRESCurrentlyRunningV0Text() As String
            Get
                Return ResourceManager.GetString("WarningRESShouldIdeallyBeRunningV671OrHigherToWorkWithThisVersionMyriadTheRESCurrentl" & _
                        "yRunningV0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningsBasedOnCurrentTimeTooltip() As String
            Get
                Return ResourceManager.GetString("WarningsBasedOnCurrentTimeTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningsBasedOnHighlitPositionInLogTooltip() As String
            Get
                Return ResourceManager.GetString("WarningsBasedOnHighlitPositionInLogTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningsText() As String
            Get
                Return ResourceManager.GetString("WarningsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningValueText() As String
            Get
                Return ResourceManager.GetString("WarningValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningYouHaveNotSetUpAnyAttributeMappingsDoYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("WarningYouHaveNotSetUpAnyAttributeMappingsDoYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveformAudioText() As String
            Get
                Return ResourceManager.GetString("WaveformAudioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveformCouldNotBeReScannedBecauseValueErrorText() As String
            Get
                Return ResourceManager.GetString("WaveformCouldNotBeReScannedBecauseValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveformHasBeenRefreshedText() As String
            Get
                Return ResourceManager.GetString("WaveformHasBeenRefreshedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WebPageText() As String
            Get
                Return ResourceManager.GetString("WebPageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatCallThisHourRestrictionsPresetPromptText() As String
            Get
                Return ResourceManager.GetString("WhatCallThisHourRestrictionsPresetPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatDateRangeCheckForTestedRejectedInfoPromptText() As String
            Get
                Return ResourceManager.GetString("WhatDateRangeCheckForTestedRejectedInfoPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatDateRangeLookForThisItemBeingScheduledPromptText() As String
            Get
                Return ResourceManager.GetString("WhatDateRangeLookForThisItemBeingScheduledPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatDoYouWantHeaderForNewLayoutToBeNameWillBeShownOnLayoutsMenuText() As String
            Get
                Return ResourceManager.GetString("WhatDoYouWantHeaderForNewLayoutToBeNameWillBeShownOnLayoutsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatDoYouWantTitleThisNewMediaItemToBeQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatDoYouWantTitleThisNewMediaItemToBeQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatDoYouWantToCallNewPacketQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatDoYouWantToCallNewPacketQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatDoYouWantToCallThisAutoplayerPlaylistQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatDoYouWantToCallThisAutoplayerPlaylistQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatDoYouWantToRenameThisLayoutFileToQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatDoYouWantToRenameThisLayoutFileToQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatFilenameForYourNewLayoutQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatFilenameForYourNewLayoutQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatIdEndRangeYouWantToAddToListQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatIdEndRangeYouWantToAddToListQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatIdStartRangeYouWantToAddToListQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatIdStartRangeYouWantToAddToListQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatIsStationIdForNewStation0IsSuggestedToMatchLocalStationYouCanChangeHereYouWishText() As String
            Get
                Return ResourceManager.GetString("WhatIsStationIdForNewStation0IsSuggestedToMatchLocalStationYouCanChangeHereYouWishText" & _
                        "", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatIsStationIdForNewStation0IsSuggestedToMatchRemoteStationYouCanChangeHereYouWishText() As String
            Get
                Return ResourceManager.GetString("WhatIsStationIdForNewStation0IsSuggestedToMatchRemoteStationYouCanChangeHereYouWishTex" & _
                        "t", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatIsYourStationNameQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatIsYourStationNameQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatNameForNewArtistGroupQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatNameForNewArtistGroupQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatNameForNewArtistQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatNameForNewArtistQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatNameForNewItemTitleQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatNameForNewItemTitleQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatNewNameForThisArtistGroupQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatNewNameForThisArtistGroupQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatNewNameForThisArtistQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatNewNameForThisArtistQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatNewStationReferenceQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatNewStationReferenceQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatNewTitleForThisItemTitleQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatNewTitleForThisItemTitleQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatStationIdForNewStationQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatStationIdForNewStationQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatTimeDoYouWantToJumpToQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatTimeDoYouWantToJumpToQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WheatstoneBladeMixerSlioMappingsColonText() As String
            Get
                Return ResourceManager.GetString("WheatstoneBladeMixerSlioMappingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenDoubleClickingOnItemInMediaWallOrLibraryColonText() As String
            Get
                Return ResourceManager.GetString("WhenDoubleClickingOnItemInMediaWallOrLibraryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenOpeningSmoothEditToEditAMediaItemColonText() As String
            Get
                Return ResourceManager.GetString("WhenOpeningSmoothEditToEditAMediaItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenPlayingItemsManuallyColonText() As String
            Get
                Return ResourceManager.GetString("WhenPlayingItemsManuallyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenRecordingNewVoiceLinksColonText() As String
            Get
                Return ResourceManager.GetString("WhenRecordingNewVoiceLinksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenStartingMyriadColonText() As String
            Get
                Return ResourceManager.GetString("WhenStartingMyriadColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichDayHourInLogDoYouWantToLoadHourIntoQuestionText() As String
            Get
                Return ResourceManager.GetString("WhichDayHourInLogDoYouWantToLoadHourIntoQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichDayHourInLogDoYouWantToLoadHoursAdvertsIntoQuestionText() As String
            Get
                Return ResourceManager.GetString("WhichDayHourInLogDoYouWantToLoadHoursAdvertsIntoQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichDayHourInLogDoYouWantToLoadListIntoQuestionText() As String
            Get
                Return ResourceManager.GetString("WhichDayHourInLogDoYouWantToLoadListIntoQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichFileDoYouWantToExportLogHourToQuestionText() As String
            Get
                Return ResourceManager.GetString("WhichFileDoYouWantToExportLogHourToQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichFileDoYouWantToMixToQuestionText() As String
            Get
                Return ResourceManager.GetString("WhichFileDoYouWantToMixToQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichHourDoYouWantImportFileIntoText() As String
            Get
                Return ResourceManager.GetString("WhichHourDoYouWantImportFileIntoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichHourDoYouWantToGoToText() As String
            Get
                Return ResourceManager.GetString("WhichHourDoYouWantToGoToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichHourDoYouWantToLoadFromAdvertLogIntoTodayQuestionText() As String
            Get
                Return ResourceManager.GetString("WhichHourDoYouWantToLoadFromAdvertLogIntoTodayQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichHourDoYouWantToLoadFromMusicLogQuestionText() As String
            Get
                Return ResourceManager.GetString("WhichHourDoYouWantToLoadFromMusicLogQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichHourInLogDoYouWantToSendThisListToQuestionText() As String
            Get
                Return ResourceManager.GetString("WhichHourInLogDoYouWantToSendThisListToQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhileUpdatingLogDisplayText() As String
            Get
                Return ResourceManager.GetString("WhileUpdatingLogDisplayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhiteNoiseEllipsisText() As String
            Get
                Return ResourceManager.GetString("WhiteNoiseEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhyCantISeeAllItemsInThisCategoryQuestionText() As String
            Get
                Return ResourceManager.GetString("WhyCantISeeAllItemsInThisCategoryQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WikipediaNameText() As String
            Get
                Return ResourceManager.GetString("WikipediaNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WikipediaPageColonText() As String
            Get
                Return ResourceManager.GetString("WikipediaPageColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WikipediaText() As String
            Get
                Return ResourceManager.GetString("WikipediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WizardWalkYouThroughSettingUpMyriadPlayoutForFirstTimeText() As String
            Get
                Return ResourceManager.GetString("WizardWalkYouThroughSettingUpMyriadPlayoutForFirstTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteAdvertItemLinesValueText() As String
            Get
                Return ResourceManager.GetString("WriteAdvertItemLinesValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteAudioFileMetadataText() As String
            Get
                Return ResourceManager.GetString("WriteAudioFileMetadataText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteBulletinValueRejectedNoEditPermissionText() As String
            Get
                Return ResourceManager.GetString("WriteBulletinValueRejectedNoEditPermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("WriteMediaItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteMediaMetadataIntoMediaFilesText() As String
            Get
                Return ResourceManager.GetString("WriteMediaMetadataIntoMediaFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteMetadataText() As String
            Get
                Return ResourceManager.GetString("WriteMetadataText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteStationInfoValueText() As String
            Get
                Return ResourceManager.GetString("WriteStationInfoValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingClockAssignmentSetValueText() As String
            Get
                Return ResourceManager.GetString("WritingClockAssignmentSetValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingClockValueText() As String
            Get
                Return ResourceManager.GetString("WritingClockValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingContactValueText() As String
            Get
                Return ResourceManager.GetString("WritingContactValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingContentsFileText() As String
            Get
                Return ResourceManager.GetString("WritingContentsFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingDatabaseSettingsToLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("WritingDatabaseSettingsToLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingDatabaseSettingsToRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("WritingDatabaseSettingsToRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingDeckShiftsText() As String
            Get
                Return ResourceManager.GetString("WritingDeckShiftsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingDirectoryDatabaseSettingsToLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("WritingDirectoryDatabaseSettingsToLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingDirectoryDatabaseSettingsToRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("WritingDirectoryDatabaseSettingsToRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingLogItemsToValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("WritingLogItemsToValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingLogItemText() As String
            Get
                Return ResourceManager.GetString("WritingLogItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingMediaDeckItemChangesText() As String
            Get
                Return ResourceManager.GetString("WritingMediaDeckItemChangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingMediaPacket0Text() As String
            Get
                Return ResourceManager.GetString("WritingMediaPacket0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingNewLogItemText() As String
            Get
                Return ResourceManager.GetString("WritingNewLogItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingSplitGroupsText() As String
            Get
                Return ResourceManager.GetString("WritingSplitGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingStationAttributesText() As String
            Get
                Return ResourceManager.GetString("WritingStationAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingStationRulesValueText() As String
            Get
                Return ResourceManager.GetString("WritingStationRulesValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingStationSettingsToLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("WritingStationSettingsToLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingStationSettingsToRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("WritingStationSettingsToRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenDatabaseCategoriesText() As String
            Get
                Return ResourceManager.GetString("WrittenDatabaseCategoriesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenDatabaseSecurityGroupsText() As String
            Get
                Return ResourceManager.GetString("WrittenDatabaseSecurityGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("WrittenDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenMediaCustomFieldTypesText() As String
            Get
                Return ResourceManager.GetString("WrittenMediaCustomFieldTypesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenMediaRangesText() As String
            Get
                Return ResourceManager.GetString("WrittenMediaRangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenNewDatabaseSettingsToRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("WrittenNewDatabaseSettingsToRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenNewDirectoryDatabaseSettingsToLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("WrittenNewDirectoryDatabaseSettingsToLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenNewDirectoryDatabaseSettingsToRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("WrittenNewDirectoryDatabaseSettingsToRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenNewLocalDatabaseSettingsToDatabaseText() As String
            Get
                Return ResourceManager.GetString("WrittenNewLocalDatabaseSettingsToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenNewLocalStationSettingsToDatabaseText() As String
            Get
                Return ResourceManager.GetString("WrittenNewLocalStationSettingsToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenNewLocalStationToDatabaseText() As String
            Get
                Return ResourceManager.GetString("WrittenNewLocalStationToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenNewMediaRangesToDatabaseText() As String
            Get
                Return ResourceManager.GetString("WrittenNewMediaRangesToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenNewStationSettingsToRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("WrittenNewStationSettingsToRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenNewStationToRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("WrittenNewStationToRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenNotificationChannelsText() As String
            Get
                Return ResourceManager.GetString("WrittenNotificationChannelsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenRecLogItemsToValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("WrittenRecLogItemsToValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenStationConnectionsValueText() As String
            Get
                Return ResourceManager.GetString("WrittenStationConnectionsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenStationExportText() As String
            Get
                Return ResourceManager.GetString("WrittenStationExportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenStationSettingsValueText() As String
            Get
                Return ResourceManager.GetString("WrittenStationSettingsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property XKeysConnectionCouldNotBeRestartedText() As String
            Get
                Return ResourceManager.GetString("XKeysConnectionCouldNotBeRestartedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property XKeysConnectionHasBeenRestartedSomeIlluminatedKeysMayNotLightUpUntilTheyAreNextUsedText() As String
            Get
                Return ResourceManager.GetString("XKeysConnectionHasBeenRestartedSomeIlluminatedKeysMayNotLightUpUntilTheyAreNextUsedTe" & _
                        "xt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YearsColonText() As String
            Get
                Return ResourceManager.GetString("YearsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YesPleaseText() As String
            Get
                Return ResourceManager.GetString("YesPleaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YesTextUpper() As String
            Get
                Return ResourceManager.GetString("YesTextUpper", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouAlreadyHaveAnArtistCalled0Text() As String
            Get
                Return ResourceManager.GetString("YouAlreadyHaveAnArtistCalled0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouAlreadyHaveAnArtistGroupCalled0Text() As String
            Get
                Return ResourceManager.GetString("YouAlreadyHaveAnArtistGroupCalled0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouAlreadyHaveAnArtistGroupWithName0Text() As String
            Get
                Return ResourceManager.GetString("YouAlreadyHaveAnArtistGroupWithName0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouAlreadyHaveAnArtistWithName0Text() As String
            Get
                Return ResourceManager.GetString("YouAlreadyHaveAnArtistWithName0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouAlreadyHaveAnItemtitleCalled0Text() As String
            Get
                Return ResourceManager.GetString("YouAlreadyHaveAnItemtitleCalled0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouAlreadyHaveAnItemTitleWithName0Text() As String
            Get
                Return ResourceManager.GetString("YouAlreadyHaveAnItemTitleWithName0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouAreAlreadySetting0SoCannotAddAnotherText() As String
            Get
                Return ResourceManager.GetString("YouAreAlreadySetting0SoCannotAddAnotherText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouAreSearchingForItemsValidWithinSpecificDateRangeOptionToIncludeDateHourRestrictedItemsNotTurnedOnQuestionText() As String
            Get
                Return ResourceManager.GetString("YouAreSearchingForItemsValidWithinSpecificDateRangeOptionToIncludeDateHourRestrictedIt" & _
                        "emsNotTurnedOnQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanAddOneEachAttributeToListRequiredAttributesText() As String
            Get
                Return ResourceManager.GetString("YouCanAddOneEachAttributeToListRequiredAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanCurrentlyOnlyExportAudioItemsText() As String
            Get
                Return ResourceManager.GetString("YouCanCurrentlyOnlyExportAudioItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannot0ASelectionThatIncludesAnHourStartText() As String
            Get
                Return ResourceManager.GetString("YouCannot0ASelectionThatIncludesAnHourStartText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotAddAnotherScreenBecauseThisComputerOnlyHas0ScreensEnabledText() As String
            Get
                Return ResourceManager.GetString("YouCannotAddAnotherScreenBecauseThisComputerOnlyHas0ScreensEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotChangeContentTypeBecauseThisMediaItemAssociatedWithFileText() As String
            Get
                Return ResourceManager.GetString("YouCannotChangeContentTypeBecauseThisMediaItemAssociatedWithFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotCopyAnItemOntoItselfText() As String
            Get
                Return ResourceManager.GetString("YouCannotCopyAnItemOntoItselfText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotCopySelectionThatIncludesAnHourStartItemText() As String
            Get
                Return ResourceManager.GetString("YouCannotCopySelectionThatIncludesAnHourStartItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotCreateMixdownAsWouldBeLargerThanMaximumSizeWavFileText() As String
            Get
                Return ResourceManager.GetString("YouCannotCreateMixdownAsWouldBeLargerThanMaximumSizeWavFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotCutSelectionThatIncludesAnHourStartItemText() As String
            Get
                Return ResourceManager.GetString("YouCannotCutSelectionThatIncludesAnHourStartItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotDeleteEntireHoursWhenConnectedRemotelyText() As String
            Get
                Return ResourceManager.GetString("YouCannotDeleteEntireHoursWhenConnectedRemotelyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotDragItemsBetweenDecksFromDifferentStationsText() As String
            Get
                Return ResourceManager.GetString("YouCannotDragItemsBetweenDecksFromDifferentStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotDropItemsIntoThisDeckBecauseThisChildStationYouNeedToEditItemsCategoriesInParentStationText() As String
            Get
                Return ResourceManager.GetString("YouCannotDropItemsIntoThisDeckBecauseThisChildStationYouNeedToEditItemsCategoriesInPa" & _
                        "rentStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotDropMoreThan1ItemAtTimeIntoSegueEditorText() As String
            Get
                Return ResourceManager.GetString("YouCannotDropMoreThan1ItemAtTimeIntoSegueEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotDropMoreThan20ItemsAtTimeIntoLogText() As String
            Get
                Return ResourceManager.GetString("YouCannotDropMoreThan20ItemsAtTimeIntoLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotEditThisHourInScheduledLogBecauseYouDoNotHaveOnAirControlText() As String
            Get
                Return ResourceManager.GetString("YouCannotEditThisHourInScheduledLogBecauseYouDoNotHaveOnAirControlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotImportSingleHourFromAnRcsXmlFileText() As String
            Get
                Return ResourceManager.GetString("YouCannotImportSingleHourFromAnRcsXmlFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotMoveAnItemOntoItselfText() As String
            Get
                Return ResourceManager.GetString("YouCannotMoveAnItemOntoItselfText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotMoveThatItemToThisCategoryBecauseNot0Text() As String
            Get
                Return ResourceManager.GetString("YouCannotMoveThatItemToThisCategoryBecauseNot0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotRecordNewLinkHereBecauseAtLeastOneTheseItemsHasNotBeenCreatedInDatabaseText() As String
            Get
                Return ResourceManager.GetString("YouCannotRecordNewLinkHereBecauseAtLeastOneTheseItemsHasNotBeenCreatedInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotRecordNewLinkHereBecauseBothItemsAreLockedText() As String
            Get
                Return ResourceManager.GetString("YouCannotRecordNewLinkHereBecauseBothItemsAreLockedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotRecordNewLinkHereBecauseYouDoNotHavePermissionsToEditThisHourText() As String
            Get
                Return ResourceManager.GetString("YouCannotRecordNewLinkHereBecauseYouDoNotHavePermissionsToEditThisHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotRecordNewLinkHereBecauseYouMustRecordBetweenTwoItemsText() As String
            Get
                Return ResourceManager.GetString("YouCannotRecordNewLinkHereBecauseYouMustRecordBetweenTwoItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotRemoveFirstScreenText() As String
            Get
                Return ResourceManager.GetString("YouCannotRemoveFirstScreenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotRemoveLastAvailableLayoutText() As String
            Get
                Return ResourceManager.GetString("YouCannotRemoveLastAvailableLayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotRemoveLastSetYouMustCreateNewSetFirstThenYouCanDeleteThisOneText() As String
            Get
                Return ResourceManager.GetString("YouCannotRemoveLastSetYouMustCreateNewSetFirstThenYouCanDeleteThisOneText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotRemoveThisDeviceAsBeingUsedBy0LineAssignmentsText() As String
            Get
                Return ResourceManager.GetString("YouCannotRemoveThisDeviceAsBeingUsedBy0LineAssignmentsText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
