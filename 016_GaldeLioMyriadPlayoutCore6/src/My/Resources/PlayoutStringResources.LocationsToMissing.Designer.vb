Namespace My.Resources

    Partial Public Class PlayoutStringResources
        Inherits Object

        Public Shared ReadOnly Property LocationsCouldNotBeReadFromTheDatabaseText() As String
            Get
                Return ResourceManager.GetString("LocationsCouldNotBeReadFromTheDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LockingText() As String
            Get
                Return ResourceManager.GetString("LockingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LockItemMenuText() As String
            Get
                Return ResourceManager.GetString("LockItemMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocksTileToOnlyShowContentFromSpecificStationText() As String
            Get
                Return ResourceManager.GetString("LocksTileToOnlyShowContentFromSpecificStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LockToSpecificStationIdText() As String
            Get
                Return ResourceManager.GetString("LockToSpecificStationIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogActiveSlioNumberColonText() As String
            Get
                Return ResourceManager.GetString("LogActiveSlioNumberColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogActiveStoppedSlioNumberStatusColonText() As String
            Get
                Return ResourceManager.GetString("LogActiveStoppedSlioNumberStatusColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogDiscrepanciesReportMenuText() As String
            Get
                Return ResourceManager.GetString("LogDiscrepanciesReportMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogDumpSlioNumberColonText() As String
            Get
                Return ResourceManager.GetString("LogDumpSlioNumberColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFile0HasBeenImportedSuccessfullyText() As String
            Get
                Return ResourceManager.GetString("LogFile0HasBeenImportedSuccessfullyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoggedInUserDoesNotHavePermissionsToLockUnlockItemsErrorText() As String
            Get
                Return ResourceManager.GetString("LoggedInUserDoesNotHavePermissionsToLockUnlockItemsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoggingActionToHistoryValueText() As String
            Get
                Return ResourceManager.GetString("LoggingActionToHistoryValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoggingInEllipsisText() As String
            Get
                Return ResourceManager.GetString("LoggingInEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoggingInToRemoteDirectoryDatabaseText() As String
            Get
                Return ResourceManager.GetString("LoggingInToRemoteDirectoryDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogGoSlioNumberColonText() As String
            Get
                Return ResourceManager.GetString("LogGoSlioNumberColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogGOSuccessValueText() As String
            Get
                Return ResourceManager.GetString("LogGOSuccessValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogHourHasBeenCopiedToDestinationHourText() As String
            Get
                Return ResourceManager.GetString("LogHourHasBeenCopiedToDestinationHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogHourInfoText() As String
            Get
                Return ResourceManager.GetString("LogHourInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogHourValueIsEmptyInRemoteDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("LogHourValueIsEmptyInRemoteDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginBeforeQuitErrorText() As String
            Get
                Return ResourceManager.GetString("LoginBeforeQuitErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogInStandby0Text() As String
            Get
                Return ResourceManager.GetString("LogInStandby0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginToMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("LoginToMyriadPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginToSeeSplitStationInformationText() As String
            Get
                Return ResourceManager.GetString("LoginToSeeSplitStationInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogIsRunningOnValueText() As String
            Get
                Return ResourceManager.GetString("LogIsRunningOnValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogItemCouldNotBeCreatedForMediaidText() As String
            Get
                Return ResourceManager.GetString("LogItemCouldNotBeCreatedForMediaidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogItemCouldNotBeSuccessfullyFilledWithInfoFromMediaItemErrorText() As String
            Get
                Return ResourceManager.GetString("LogItemCouldNotBeSuccessfullyFilledWithInfoFromMediaItemErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogItemNotFoundText() As String
            Get
                Return ResourceManager.GetString("LogItemNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogItemWithSpacesText() As String
            Get
                Return ResourceManager.GetString("LogItemWithSpacesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogModeColonValueText() As String
            Get
                Return ResourceManager.GetString("LogModeColonValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogoutOfMyriadPlayoutLogWillContinueToPlayPromptText() As String
            Get
                Return ResourceManager.GetString("LogoutOfMyriadPlayoutLogWillContinueToPlayPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogPlaybackText() As String
            Get
                Return ResourceManager.GetString("LogPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogRef0Length1Flags2Unimportance3Playrate4Text() As String
            Get
                Return ResourceManager.GetString("LogRef0Length1Flags2Unimportance3Playrate4Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogReportsText() As String
            Get
                Return ResourceManager.GetString("LogReportsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogScrollingColonText() As String
            Get
                Return ResourceManager.GetString("LogScrollingColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogSlioMappingsColonText() As String
            Get
                Return ResourceManager.GetString("LogSlioMappingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogTransferCompletedText() As String
            Get
                Return ResourceManager.GetString("LogTransferCompletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogTransferRequestedFailedRemoteComputerGaveThisInformation001Text() As String
            Get
                Return ResourceManager.GetString("LogTransferRequestedFailedRemoteComputerGaveThisInformation001Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LookingForAzureSettingsForStationValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("LookingForAzureSettingsForStationValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LookingForFavouritesSetFilesIn0Text() As String
            Get
                Return ResourceManager.GetString("LookingForFavouritesSetFilesIn0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LooksLikeYouMightBeAddingAnEditOrRemixSongIfYouReplaceBracketsInTitleWouldYouLikeTheseChangesToBeMadeForYouQuestionText() As String
            Get
                Return ResourceManager.GetString("LooksLikeYouMightBeAddingAnEditOrRemixSongIfYouReplaceBracketsInTitleWouldYouLikeTheseC" &
                        "hangesToBeMadeForYouQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoopingText() As String
            Get
                Return ResourceManager.GetString("LoopingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoopModeText() As String
            Get
                Return ResourceManager.GetString("LoopModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoopPlayEntirePadText() As String
            Get
                Return ResourceManager.GetString("LoopPlayEntirePadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoopStartEndTimesCannotBeLessThanZeroText() As String
            Get
                Return ResourceManager.GetString("LoopStartEndTimesCannotBeLessThanZeroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoopStartTimeCannotBeGreaterThanEndTimeText() As String
            Get
                Return ResourceManager.GetString("LoopStartTimeCannotBeGreaterThanEndTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoopValueIsNotSetToOptionalAndOverlapsWithOtherNonOptionalLoopsText() As String
            Get
                Return ResourceManager.GetString("LoopValueIsNotSetToOptionalAndOverlapsWithOtherNonOptionalLoopsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainAdvertLogImportSettingsBulletText() As String
            Get
                Return ResourceManager.GetString("MainAdvertLogImportSettingsBulletText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainApplicationAppearanceColonText() As String
            Get
                Return ResourceManager.GetString("MainApplicationAppearanceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainColourThemeColonText() As String
            Get
                Return ResourceManager.GetString("MainColourThemeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainColourThemeHasChangedAppliedNextLoginText() As String
            Get
                Return ResourceManager.GetString("MainColourThemeHasChangedAppliedNextLoginText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainItemEndsColonText() As String
            Get
                Return ResourceManager.GetString("MainItemEndsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainItemPlayedColonText() As String
            Get
                Return ResourceManager.GetString("MainItemPlayedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainItemRemainingColonText() As String
            Get
                Return ResourceManager.GetString("MainItemRemainingColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainLogDisabledNoFileLocationsSetupForMainLogImportInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("MainLogDisabledNoFileLocationsSetupForMainLogImportInDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainSettingsMenuText() As String
            Get
                Return ResourceManager.GetString("MainSettingsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainSettingsText() As String
            Get
                Return ResourceManager.GetString("MainSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageArtistsItemTitlesMenuText() As String
            Get
                Return ResourceManager.GetString("ManageArtistsItemTitlesMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageSongLinkMediaPacketsText() As String
            Get
                Return ResourceManager.GetString("ManageSongLinkMediaPacketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MarkArtistAsVerifiedParenthesesText() As String
            Get
                Return ResourceManager.GetString("MarkArtistAsVerifiedParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MassChangeAlreadyUnderwayByUserValueMightConflictWithYourRequestText() As String
            Get
                Return ResourceManager.GetString("MassChangeAlreadyUnderwayByUserValueMightConflictWithYourRequestText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MassChangeMediaItemsText() As String
            Get
                Return ResourceManager.GetString("MassChangeMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MassChangeSelectedItemsForDifferentStationText() As String
            Get
                Return ResourceManager.GetString("MassChangeSelectedItemsForDifferentStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MassChangeSelectedItemsInThisStationText() As String
            Get
                Return ResourceManager.GetString("MassChangeSelectedItemsInThisStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MassChangeText() As String
            Get
                Return ResourceManager.GetString("MassChangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MassChangeWillChangeMediaInThisStationTooltip() As String
            Get
                Return ResourceManager.GetString("MassChangeWillChangeMediaInThisStationTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MassChangingMediaText() As String
            Get
                Return ResourceManager.GetString("MassChangingMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MassDeleteText() As String
            Get
                Return ResourceManager.GetString("MassDeleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MassDeletingSelectedMediaItemsText() As String
            Get
                Return ResourceManager.GetString("MassDeletingSelectedMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MatchByExternalReferenceText() As String
            Get
                Return ResourceManager.GetString("MatchByExternalReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MatchByMediaIdText() As String
            Get
                Return ResourceManager.GetString("MatchByMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MatchingOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MatchingOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MatchViaUniqueIdGuidText() As String
            Get
                Return ResourceManager.GetString("MatchViaUniqueIdGuidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaxColonText() As String
            Get
                Return ResourceManager.GetString("MaxColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaxDurationOfAudioSelectionThatCanBeProcessedIs1hour15minsText() As String
            Get
                Return ResourceManager.GetString("MaxDurationOfAudioSelectionThatCanBeProcessedIs1hour15minsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaxGainBeforeDistortionWillOccurTooltip() As String
            Get
                Return ResourceManager.GetString("MaxGainBeforeDistortionWillOccurTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaximumLengthAudioSelectionCanBeProcessedInOneGo1Hour15MinsText() As String
            Get
                Return ResourceManager.GetString("MaximumLengthAudioSelectionCanBeProcessedInOneGo1Hour15MinsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaximumPlayDurationColonText() As String
            Get
                Return ResourceManager.GetString("MaximumPlayDurationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MayNeedToRestartMyriadText() As String
            Get
                Return ResourceManager.GetString("MayNeedToRestartMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Media0WillBeCheckedForAnyChangedItemsText() As String
            Get
                Return ResourceManager.GetString("Media0WillBeCheckedForAnyChangedItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Media0WillBeCheckedForAnyChangesSinceLastSync1Text() As String
            Get
                Return ResourceManager.GetString("Media0WillBeCheckedForAnyChangesSinceLastSync1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaAndSchedulingOptionsText() As String
            Get
                Return ResourceManager.GetString("MediaAndSchedulingOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaEditorText() As String
            Get
                Return ResourceManager.GetString("MediaEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaEditorTransformSettingsText() As String
            Get
                Return ResourceManager.GetString("MediaEditorTransformSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaEndColonText() As String
            Get
                Return ResourceManager.GetString("MediaEndColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaEngineConnectionText() As String
            Get
                Return ResourceManager.GetString("MediaEngineConnectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaEnginePlayingFallbackMediaListText() As String
            Get
                Return ResourceManager.GetString("MediaEnginePlayingFallbackMediaListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaEngineText() As String
            Get
                Return ResourceManager.GetString("MediaEngineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaExtRefText() As String
            Get
                Return ResourceManager.GetString("MediaExtRefText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaGridText() As String
            Get
                Return ResourceManager.GetString("MediaGridText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaGridWindowText() As String
            Get
                Return ResourceManager.GetString("MediaGridWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaHavingDurationBetweenColonText() As String
            Get
                Return ResourceManager.GetString("MediaHavingDurationBetweenColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaHavingHookDurationBetweenColonText() As String
            Get
                Return ResourceManager.GetString("MediaHavingHookDurationBetweenColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaHistoryText() As String
            Get
                Return ResourceManager.GetString("MediaHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIdColon0Text() As String
            Get
                Return ResourceManager.GetString("MediaIdColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIdNotInAMediaRangeNoNormalisationSettingsText() As String
            Get
                Return ResourceManager.GetString("MediaIdNotInAMediaRangeNoNormalisationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIdNotInRangeNoNormalisationSettingsText() As String
            Get
                Return ResourceManager.GetString("MediaIdNotInRangeNoNormalisationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIdNotInYourPersonalRangeText() As String
            Get
                Return ResourceManager.GetString("MediaIdNotInYourPersonalRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIdsAssignedToIntroStartAndOrIntroMidHiddenBecausePlayAsSweeperOptionIsOnSavePromptText() As String
            Get
                Return ResourceManager.GetString("MediaIdsAssignedToIntroStartAndOrIntroMidHiddenBecausePlayAsSweeperOptionIsOnSavePromptT" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaImportFailed0Text() As String
            Get
                Return ResourceManager.GetString("MediaImportFailed0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaImportWizardText() As String
            Get
                Return ResourceManager.GetString("MediaImportWizardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaInformationValueText() As String
            Get
                Return ResourceManager.GetString("MediaInformationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItem01Text() As String
            Get
                Return ResourceManager.GetString("MediaItem01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItem0AlreadyInUseAreYouSureYouWantToOverwriteItQuestionText() As String
            Get
                Return ResourceManager.GetString("MediaItem0AlreadyInUseAreYouSureYouWantToOverwriteItQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItem0Colon1Text() As String
            Get
                Return ResourceManager.GetString("MediaItem0Colon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemAlreadyInUseBy122AreYouSureYouWantToOverwriteItQuestionText() As String
            Get
                Return ResourceManager.GetString("MediaItemAlreadyInUseBy122AreYouSureYouWantToOverwriteItQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemAttributesText() As String
            Get
                Return ResourceManager.GetString("MediaItemAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemAudioWasReplacedButCouldNotBeReadBackFromTheMediaWallText() As String
            Get
                Return ResourceManager.GetString("MediaItemAudioWasReplacedButCouldNotBeReadBackFromTheMediaWallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemColonText() As String
            Get
                Return ResourceManager.GetString("MediaItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("MediaItemCouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemCouldNotBeReadText() As String
            Get
                Return ResourceManager.GetString("MediaItemCouldNotBeReadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemEmptyOrMissingText() As String
            Get
                Return ResourceManager.GetString("MediaItemEmptyOrMissingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemEmptyText() As String
            Get
                Return ResourceManager.GetString("MediaItemEmptyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemFileNotFoundText() As String
            Get
                Return ResourceManager.GetString("MediaItemFileNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemHasNoAudioFileSoCannotBeScannedForLevelsText() As String
            Get
                Return ResourceManager.GetString("MediaItemHasNoAudioFileSoCannotBeScannedForLevelsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemHistoryAndWarningsCouldNotBeReadText() As String
            Get
                Return ResourceManager.GetString("MediaItemHistoryAndWarningsCouldNotBeReadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemImportedButCouldNotBeReadBackFromTheMediaWallText() As String
            Get
                Return ResourceManager.GetString("MediaItemImportedButCouldNotBeReadBackFromTheMediaWallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemInformationText() As String
            Get
                Return ResourceManager.GetString("MediaItemInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemNotAnAudioFileWithinMyriadText() As String
            Get
                Return ResourceManager.GetString("MediaItemNotAnAudioFileWithinMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaitemNotFoundText() As String
            Get
                Return ResourceManager.GetString("MediaitemNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemsInformationCouldNotBeRefreshedFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("MediaItemsInformationCouldNotBeRefreshedFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemsPluralText() As String
            Get
                Return ResourceManager.GetString("MediaItemsPluralText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemValueAlreadyAssignedExternalReferenceInfo1Text() As String
            Get
                Return ResourceManager.GetString("MediaItemValueAlreadyAssignedExternalReferenceInfo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemValueAlreadyAssignedExternalReferenceInfo2Text() As String
            Get
                Return ResourceManager.GetString("MediaItemValueAlreadyAssignedExternalReferenceInfo2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemValueAlreadyAssignedExternalReferenceInfo3Text() As String
            Get
                Return ResourceManager.GetString("MediaItemValueAlreadyAssignedExternalReferenceInfo3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemValueCouldNotBeReadText() As String
            Get
                Return ResourceManager.GetString("MediaItemValueCouldNotBeReadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemValueHasBeenPublishedText() As String
            Get
                Return ResourceManager.GetString("MediaItemValueHasBeenPublishedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemValueIsEmptyInRemoteDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("MediaItemValueIsEmptyInRemoteDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MedialengthCannotBeSetToNullText() As String
            Get
                Return ResourceManager.GetString("MedialengthCannotBeSetToNullText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MedialengthStartEndTimesCannotBeLessThanZeroText() As String
            Get
                Return ResourceManager.GetString("MedialengthStartEndTimesCannotBeLessThanZeroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MedialengthStartTimeCannotBeGreaterThanEndTimeText() As String
            Get
                Return ResourceManager.GetString("MedialengthStartTimeCannotBeGreaterThanEndTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaLibraryMassChangeText() As String
            Get
                Return ResourceManager.GetString("MediaLibraryMassChangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaLibraryReportValueWindowTitleText() As String
            Get
                Return ResourceManager.GetString("MediaLibraryReportValueWindowTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaListVolumePointsDisabledWithBracketsText() As String
            Get
                Return ResourceManager.GetString("MediaListVolumePointsDisabledWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaNotFoundValueText() As String
            Get
                Return ResourceManager.GetString("MediaNotFoundValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaPacketsAreAvailableAsPartMyriadScheduleProWouldYouLikeMoreInfoAboutUpgradeOptionsQuestionText() As String
            Get
                Return ResourceManager.GetString("MediaPacketsAreAvailableAsPartMyriadScheduleProWouldYouLikeMoreInfoAboutUpgradeOptionsQ" &
                        "uestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaPacketsText() As String
            Get
                Return ResourceManager.GetString("MediaPacketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaPacketText() As String
            Get
                Return ResourceManager.GetString("MediaPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaPlayer0Is1Text() As String
            Get
                Return ResourceManager.GetString("MediaPlayer0Is1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaPlayerOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MediaPlayerOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaPlayerSlioMappingsColonText() As String
            Get
                Return ResourceManager.GetString("MediaPlayerSlioMappingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaPlayerText() As String
            Get
                Return ResourceManager.GetString("MediaPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaPreviewText() As String
            Get
                Return ResourceManager.GetString("MediaPreviewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaPreviewViewText() As String
            Get
                Return ResourceManager.GetString("MediaPreviewViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaProcessingText() As String
            Get
                Return ResourceManager.GetString("MediaProcessingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaQae0Is1Text() As String
            Get
                Return ResourceManager.GetString("MediaQae0Is1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaRangeText() As String
            Get
                Return ResourceManager.GetString("MediaRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaRecorderIs0Text() As String
            Get
                Return ResourceManager.GetString("MediaRecorderIs0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaRecorderOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MediaRecorderOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaReportMassChangeMenuText() As String
            Get
                Return ResourceManager.GetString("MediaReportMassChangeMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaReportOptionsText() As String
            Get
                Return ResourceManager.GetString("MediaReportOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaReportsText() As String
            Get
                Return ResourceManager.GetString("MediaReportsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaStartColonText() As String
            Get
                Return ResourceManager.GetString("MediaStartColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaValueInUseOverwritePromptText() As String
            Get
                Return ResourceManager.GetString("MediaValueInUseOverwritePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWallColonText() As String
            Get
                Return ResourceManager.GetString("MediaWallColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWhereActualMediaFileMissingThisSearchMayTakeWhileToCompleteText() As String
            Get
                Return ResourceManager.GetString("MediaWhereActualMediaFileMissingThisSearchMayTakeWhileToCompleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWhereDatabaseDurationDoesNotMatchActualMediaFileText() As String
            Get
                Return ResourceManager.GetString("MediaWhereDatabaseDurationDoesNotMatchActualMediaFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWhereMediaFileMissingText() As String
            Get
                Return ResourceManager.GetString("MediaWhereMediaFileMissingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWillNotConvertNormaliseMediaNotFoundText() As String
            Get
                Return ResourceManager.GetString("MediaWillNotConvertNormaliseMediaNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWillNotConvertNormaliseNotAnAudioFileStoredWithinMyriadText() As String
            Get
                Return ResourceManager.GetString("MediaWillNotConvertNormaliseNotAnAudioFileStoredWithinMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWillNotImportContentTypeNot0Text() As String
            Get
                Return ResourceManager.GetString("MediaWillNotImportContentTypeNot0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWillNotImportExternalMediaFileNotFoundText() As String
            Get
                Return ResourceManager.GetString("MediaWillNotImportExternalMediaFileNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWithAnExtroLongerThanColonText() As String
            Get
                Return ResourceManager.GetString("MediaWithAnExtroLongerThanColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWithDisplayAsText() As String
            Get
                Return ResourceManager.GetString("MediaWithDisplayAsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWithDisplayByText() As String
            Get
                Return ResourceManager.GetString("MediaWithDisplayByText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWithDurationInDatabaseThatDoesNotMatchActualMediaFileThisSearchMayTakeWhileToCompleteText() As String
            Get
                Return ResourceManager.GetString("MediaWithDurationInDatabaseThatDoesNotMatchActualMediaFileThisSearchMayTakeWhileToCompl" &
                        "eteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MemberArtistGroupsColonText() As String
            Get
                Return ResourceManager.GetString("MemberArtistGroupsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MergeAllSelectedArtistsIntoOneSingleArtistByUpdatingAllMediaItemsToUseOneSingleArtistNameThenRemoveDisusedArtistsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("MergeAllSelectedArtistsIntoOneSingleArtistByUpdatingAllMediaItemsToUseOneSingleArtistNam" &
                        "eThenRemoveDisusedArtistsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MergeAllSelectedItemTitlesIntoOneSingleTitleByUpdatingAllMediaItemsToUseSameTitleThenRemoveDisusedTitlesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("MergeAllSelectedItemTitlesIntoOneSingleTitleByUpdatingAllMediaItemsToUseSameTitleThenRem" &
                        "oveDisusedTitlesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MergeArtistsText() As String
            Get
                Return ResourceManager.GetString("MergeArtistsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MergeItemTitlesText() As String
            Get
                Return ResourceManager.GetString("MergeItemTitlesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MergeTitlesText() As String
            Get
                Return ResourceManager.GetString("MergeTitlesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MicChannelIdentifierOnePerRowText() As String
            Get
                Return ResourceManager.GetString("MicChannelIdentifierOnePerRowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MidiDeviceCouldNotBeFoundConnectedToThisComputerText() As String
            Get
                Return ResourceManager.GetString("MidiDeviceCouldNotBeFoundConnectedToThisComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MinColonText() As String
            Get
                Return ResourceManager.GetString("MinColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Minus1HText() As String
            Get
                Return ResourceManager.GetString("Minus1HText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Minus24HText() As String
            Get
                Return ResourceManager.GetString("Minus24HText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MissingFacebookPageIdText() As String
            Get
                Return ResourceManager.GetString("MissingFacebookPageIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MissingTokenText() As String
            Get
                Return ResourceManager.GetString("MissingTokenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MissingUsernameAndPasswordText() As String
            Get
                Return ResourceManager.GetString("MissingUsernameAndPasswordText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
