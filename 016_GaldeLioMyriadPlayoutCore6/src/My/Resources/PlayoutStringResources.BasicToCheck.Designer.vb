Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property BasicInformationText() As String
            Get
                Return ResourceManager.GetString("BasicInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BasicSongLinkDetailsColonText() As String
            Get
                Return ResourceManager.GetString("BasicSongLinkDetailsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BasicTimingInformationCouldNotBeReadFromFile0SoCannotBePlayedText() As String
            Get
                Return ResourceManager.GetString("BasicTimingInformationCouldNotBeReadFromFile0SoCannotBePlayedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BeforeAudioCanBeEditedMustBeSavedSaveNowPromptText() As String
            Get
                Return ResourceManager.GetString("BeforeAudioCanBeEditedMustBeSavedSaveNowPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BeforeCanEnableAdvertsNeedToEnableAdvertSchedulerForThisStationText() As String
            Get
                Return ResourceManager.GetString("BeforeCanEnableAdvertsNeedToEnableAdvertSchedulerForThisStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BeforeDownloadingCrowdSourcedListArtistGroupsAreYouHappyForYourArtistGroupsToBeAnonymouslyUploadedToGaldeLioQuestionText() As String
            Get
                Return ResourceManager.GetString("BeforeDownloadingCrowdSourcedListArtistGroupsAreYouHappyForYourArtistGroupsToBeAnonym" &
                        "ouslyUploadedToGaldeLioQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BeforeExportedAsTransportFileMustBeSavedSaveNowPromptText() As String
            Get
                Return ResourceManager.GetString("BeforeExportedAsTransportFileMustBeSavedSaveNowPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BeforeThisCanBeExportedAsTransportFileMustBeSavedDoYouWantToSaveMediaItemNowQuestionText() As String
            Get
                Return ResourceManager.GetString("BeforeThisCanBeExportedAsTransportFileMustBeSavedDoYouWantToSaveMediaItemNowQuestionTe" &
                        "xt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BeforeUsingImagesFromInternetsObtainPermissionContinuePromptText() As String
            Get
                Return ResourceManager.GetString("BeforeUsingImagesFromInternetsObtainPermissionContinuePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BeforeYouCanEnableAdvertsToBeScheduledNeedToEnableAdvertSchedulerForThisStationText() As String
            Get
                Return ResourceManager.GetString("BeforeYouCanEnableAdvertsToBeScheduledNeedToEnableAdvertSchedulerForThisStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BeforeYouCanImportInfoFromAdvertManagerNeedToEnableAdvertSchedulerText() As String
            Get
                Return ResourceManager.GetString("BeforeYouCanImportInfoFromAdvertManagerNeedToEnableAdvertSchedulerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BehaviourColonText() As String
            Get
                Return ResourceManager.GetString("BehaviourColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BetweenColonText() As String
            Get
                Return ResourceManager.GetString("BetweenColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BoundItemColonText() As String
            Get
                Return ResourceManager.GetString("BoundItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BoundItemInfoText() As String
            Get
                Return ResourceManager.GetString("BoundItemInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BoundMediaItemColonText() As String
            Get
                Return ResourceManager.GetString("BoundMediaItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BreakDurationShorterThanOtherSplitsTooltip() As String
            Get
                Return ResourceManager.GetString("BreakDurationShorterThanOtherSplitsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BreakMissingFromThisSplitTooltip() As String
            Get
                Return ResourceManager.GetString("BreakMissingFromThisSplitTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BreaksHaveChangedWaitingToReloadEllipsisText() As String
            Get
                Return ResourceManager.GetString("BreaksHaveChangedWaitingToReloadEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BreaksHaveChangedWillAutomaticallyReloadAfterCurrentBreakHasFinishedTooltip() As String
            Get
                Return ResourceManager.GetString("BreaksHaveChangedWillAutomaticallyReloadAfterCurrentBreakHasFinishedTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BringingExistingSmoothEditWindowBackIntoFocusErrorText() As String
            Get
                Return ResourceManager.GetString("BringingExistingSmoothEditWindowBackIntoFocusErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GaldeLioPlayoutComponentNotLicensedText() As String
            Get
                Return ResourceManager.GetString("GaldeLioPlayoutComponentNotLicensedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GaldeLioStationIDNumberPromptText() As String
            Get
                Return ResourceManager.GetString("GaldeLioStationIDNumberPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BrowseDownloadMediaFromRemoteStationDatabaseMenuText() As String
            Get
                Return ResourceManager.GetString("BrowseDownloadMediaFromRemoteStationDatabaseMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BrowseMediaInRemoteDatabase0Text() As String
            Get
                Return ResourceManager.GetString("BrowseMediaInRemoteDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BrowseMediaInRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("BrowseMediaInRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallingRemoteSplitPlayer0ToCueSplitBreakText() As String
            Get
                Return ResourceManager.GetString("CallingRemoteSplitPlayer0ToCueSplitBreakText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallingRemoteSplitPlayer0ToCueSplitGroupText() As String
            Get
                Return ResourceManager.GetString("CallingRemoteSplitPlayer0ToCueSplitGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallingRemoteSplitPlayer0ToDumpAllSplitBreaksText() As String
            Get
                Return ResourceManager.GetString("CallingRemoteSplitPlayer0ToDumpAllSplitBreaksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallingRemoteSplitPlayer0ToDumpAllSplitGroupsText() As String
            Get
                Return ResourceManager.GetString("CallingRemoteSplitPlayer0ToDumpAllSplitGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallingRemoteSplitPlayer0ToDumpSplitBreakText() As String
            Get
                Return ResourceManager.GetString("CallingRemoteSplitPlayer0ToDumpSplitBreakText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallingRemoteSplitPlayer0ToDumpSplitGroupText() As String
            Get
                Return ResourceManager.GetString("CallingRemoteSplitPlayer0ToDumpSplitGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallingRemoteSplitPlayer0ToPlaySplitBreakText() As String
            Get
                Return ResourceManager.GetString("CallingRemoteSplitPlayer0ToPlaySplitBreakText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallingRemoteSplitPlayer0ToPlaySplitGroupText() As String
            Get
                Return ResourceManager.GetString("CallingRemoteSplitPlayer0ToPlaySplitGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallingRemoteSplitPlayer0ToSendSplitGroupActionText() As String
            Get
                Return ResourceManager.GetString("CallingRemoteSplitPlayer0ToSendSplitGroupActionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallingRemoteSplitPlayer0ToSetCurrentShowInformationText() As String
            Get
                Return ResourceManager.GetString("CallingRemoteSplitPlayer0ToSetCurrentShowInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallingRemoteSplitPlayer0ToSetNowPlayingInformationText() As String
            Get
                Return ResourceManager.GetString("CallingRemoteSplitPlayer0ToSetNowPlayingInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallThisValueSecondLongClipPromptText() As String
            Get
                Return ResourceManager.GetString("CallThisValueSecondLongClipPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanAutomaticallyCreateNewHoursForYouInTheScheduledLogToTeaseAheadSomeOfTheSongsText() As String
            Get
                Return ResourceManager.GetString("CanAutomaticallyCreateNewHoursForYouInTheScheduledLogToTeaseAheadSomeOfTheSongsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanBeFadedText() As String
            Get
                Return ResourceManager.GetString("CanBeFadedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanBeScheduledColonText() As String
            Get
                Return ResourceManager.GetString("CanBeScheduledColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanBeScheduledText() As String
            Get
                Return ResourceManager.GetString("CanBeScheduledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanBeTimeStretchedText() As String
            Get
                Return ResourceManager.GetString("CanBeTimeStretchedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CancelTransferLogPlaybackToAnotherComputerText() As String
            Get
                Return ResourceManager.GetString("CancelTransferLogPlaybackToAnotherComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CancelTransferLogPlaybackToOtherComputerText() As String
            Get
                Return ResourceManager.GetString("CancelTransferLogPlaybackToOtherComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CancelTransferLogPlaybackToThisComputerFromCurrentOnAirComputerText() As String
            Get
                Return ResourceManager.GetString("CancelTransferLogPlaybackToThisComputerFromCurrentOnAirComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanChangeItemsInTheFollowingRangesColonText() As String
            Get
                Return ResourceManager.GetString("CanChangeItemsInTheFollowingRangesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotAddAnEmptyHandleErrorText() As String
            Get
                Return ResourceManager.GetString("CannotAddAnEmptyHandleErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotAddThisMediaItemToItselfText() As String
            Get
                Return ResourceManager.GetString("CannotAddThisMediaItemToItselfText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotAutoExtroMediaNotFoundText() As String
            Get
                Return ResourceManager.GetString("CannotAutoExtroMediaNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotAutoExtroNotAnAudioFileText() As String
            Get
                Return ResourceManager.GetString("CannotAutoExtroNotAnAudioFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotBeDroppedText() As String
            Get
                Return ResourceManager.GetString("CannotBeDroppedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotBeFadedText() As String
            Get
                Return ResourceManager.GetString("CannotBeFadedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotBeTimeStretchedText() As String
            Get
                Return ResourceManager.GetString("CannotBeTimeStretchedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotBeUndoneTextUpper() As String
            Get
                Return ResourceManager.GetString("CannotBeUndoneTextUpper", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotBindAMediaItemToItselfText() As String
            Get
                Return ResourceManager.GetString("CannotBindAMediaItemToItselfText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotChangeContentTypeAlreadyHasCommandsText() As String
            Get
                Return ResourceManager.GetString("CannotChangeContentTypeAlreadyHasCommandsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotChangeContentTypeIfAudioAddedText() As String
            Get
                Return ResourceManager.GetString("CannotChangeContentTypeIfAudioAddedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotChangeContentTypeStreamSetText() As String
            Get
                Return ResourceManager.GetString("CannotChangeContentTypeStreamSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotChangeItemTypeItHasSchedulingInformationSetTooltip() As String
            Get
                Return ResourceManager.GetString("CannotChangeItemTypeItHasSchedulingInformationSetTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotChangeLoginNameForAdministratorButCanDisableText() As String
            Get
                Return ResourceManager.GetString("CannotChangeLoginNameForAdministratorButCanDisableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotCloseStationBecauseLogIsRunningText() As String
            Get
                Return ResourceManager.GetString("CannotCloseStationBecauseLogIsRunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotCloseThisWindowUntilEditorHasFinishedText() As String
            Get
                Return ResourceManager.GetString("CannotCloseThisWindowUntilEditorHasFinishedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotCloseWindowWhileAudioIsBeingRecordedText() As String
            Get
                Return ResourceManager.GetString("CannotCloseWindowWhileAudioIsBeingRecordedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotDeleteAdministratorAccountButCanDisableText() As String
            Get
                Return ResourceManager.GetString("CannotDeleteAdministratorAccountButCanDisableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotDeleteStationZeroText() As String
            Get
                Return ResourceManager.GetString("CannotDeleteStationZeroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotGeneratePeakFileMediaNotFoundText() As String
            Get
                Return ResourceManager.GetString("CannotGeneratePeakFileMediaNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotGeneratePeakFileNotAnAudioFileStoredWithinMyriadText() As String
            Get
                Return ResourceManager.GetString("CannotGeneratePeakFileNotAnAudioFileStoredWithinMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotImportMediaFileIntoMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("CannotImportMediaFileIntoMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotImportMediaImageMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("CannotImportMediaImageMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotImportTransportFileIntoMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("CannotImportTransportFileIntoMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotOpenSplitStationNoSplitStationsInDatabaseText() As String
            Get
                Return ResourceManager.GetString("CannotOpenSplitStationNoSplitStationsInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotReadNewsSourcesRemotelyText() As String
            Get
                Return ResourceManager.GetString("CannotReadNewsSourcesRemotelyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotRemoveMediaImageMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("CannotRemoveMediaImageMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotReplaceMediaFileValueIntoValueMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("CannotReplaceMediaFileValueIntoValueMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotScheduleMoreThanValueDaysAtOnceSplitSchedulingText() As String
            Get
                Return ResourceManager.GetString("CannotScheduleMoreThanValueDaysAtOnceSplitSchedulingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotSendAnEmptyMessageErrorText() As String
            Get
                Return ResourceManager.GetString("CannotSendAnEmptyMessageErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotSetThisMediaItemToTriggerItselfFromOwnTimingPointsText() As String
            Get
                Return ResourceManager.GetString("CannotSetThisMediaItemToTriggerItselfFromOwnTimingPointsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotSpecifyBothLastModifiedAfterAndCreatedAfterOptionsText() As String
            Get
                Return ResourceManager.GetString("CannotSpecifyBothLastModifiedAfterAndCreatedAfterOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotUpdateFileMetadataMediaNotFoundText() As String
            Get
                Return ResourceManager.GetString("CannotUpdateFileMetadataMediaNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotUpdateFileMetadataNotAnAudioFileStoredWithinMyriadText() As String
            Get
                Return ResourceManager.GetString("CannotUpdateFileMetadataNotAnAudioFileStoredWithinMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanOnlyDeleteTasksIfHaveEditDatabaseSettingsPermissionText() As String
            Get
                Return ResourceManager.GetString("CanOnlyDeleteTasksIfHaveEditDatabaseSettingsPermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanOnlyHaveASingleLoopingSectionText() As String
            Get
                Return ResourceManager.GetString("CanOnlyHaveASingleLoopingSectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanOnlyHaveSingleLoopingSectionText() As String
            Get
                Return ResourceManager.GetString("CanOnlyHaveSingleLoopingSectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanOnlyRequest1000MediaItemsInSingleRequestText() As String
            Get
                Return ResourceManager.GetString("CanOnlyRequest1000MediaItemsInSingleRequestText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanOnlySeeOtherUsersTasksIfHaveEditDatabaseSettingsPermissionText() As String
            Get
                Return ResourceManager.GetString("CanOnlySeeOtherUsersTasksIfHaveEditDatabaseSettingsPermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CantMixAndMatchDifferentContentTypesText() As String
            Get
                Return ResourceManager.GetString("CantMixAndMatchDifferentContentTypesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CaptionWatermarkText() As String
            Get
                Return ResourceManager.GetString("CaptionWatermarkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CarriedOutEditChecksText() As String
            Get
                Return ResourceManager.GetString("CarriedOutEditChecksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CarriedOutEnablerChecksText() As String
            Get
                Return ResourceManager.GetString("CarriedOutEnablerChecksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CategorisationTabCaptionText() As String
            Get
                Return ResourceManager.GetString("CategorisationTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CategoryAnalysisAvailableAsPartMyriadScheduleProWouldYouLikeMoreInfoAboutUpgradeOptionsQuestionText() As String
            Get
                Return ResourceManager.GetString("CategoryAnalysisAvailableAsPartMyriadScheduleProWouldYouLikeMoreInfoAboutUpgradeOption" &
                        "sQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CategoryAnalysisText() As String
            Get
                Return ResourceManager.GetString("CategoryAnalysisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CategoryDeckOptionsText() As String
            Get
                Return ResourceManager.GetString("CategoryDeckOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CategoryDecksOnlyContainItemsThatCanBeScheduledSoYouWillNotSeeItemsTheyDoNotHaveAllowMyriadScheduleToUseThisItemWhenSchedulingText() As String
            Get
                Return ResourceManager.GetString("CategoryDecksOnlyContainItemsThatCanBeScheduledSoYouWillNotSeeItemsTheyDoNotHaveAllowM" &
                        "yriadScheduleToUseThisItemWhenSchedulingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CategoryDeckText() As String
            Get
                Return ResourceManager.GetString("CategoryDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CategoryHistoryText() As String
            Get
                Return ResourceManager.GetString("CategoryHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CategoryShufflesKicksPartOfMyriadScheduleProWouldYouLikeMoreInfoAboutsUpgradeOptionsQuestionText() As String
            Get
                Return ResourceManager.GetString("CategoryShufflesKicksPartOfMyriadScheduleProWouldYouLikeMoreInfoAboutsUpgradeOptionsQu" &
                        "estionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChainText() As String
            Get
                Return ResourceManager.GetString("ChainText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeHourPlayModeMenuText() As String
            Get
                Return ResourceManager.GetString("ChangeHourPlayModeMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeLogItemsChainTypeMenuText() As String
            Get
                Return ResourceManager.GetString("ChangeLogItemsChainTypeMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeLogPlaybackModeToAutofadeText() As String
            Get
                Return ResourceManager.GetString("ChangeLogPlaybackModeToAutofadeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeLogPlaybackModeToLiveMenuText() As String
            Get
                Return ResourceManager.GetString("ChangeLogPlaybackModeToLiveMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeLogPlayoutModeMenuText() As String
            Get
                Return ResourceManager.GetString("ChangeLogPlayoutModeMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeMeApiKeyText() As String
            Get
                Return ResourceManager.GetString("ChangeMeApiKeyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeModeText() As String
            Get
                Return ResourceManager.GetString("ChangeModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeNameThisArtistAllMediaItemsThatAreByThisArtistWillShowNewNameText() As String
            Get
                Return ResourceManager.GetString("ChangeNameThisArtistAllMediaItemsThatAreByThisArtistWillShowNewNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeNameThisArtistGroupText() As String
            Get
                Return ResourceManager.GetString("ChangeNameThisArtistGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangePlayerToPreviewModeWhenFaderDownEvenInUseText() As String
            Get
                Return ResourceManager.GetString("ChangePlayerToPreviewModeWhenFaderDownEvenInUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeQAEModeSuccessValueText() As String
            Get
                Return ResourceManager.GetString("ChangeQAEModeSuccessValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeQAEModeToSuccessText() As String
            Get
                Return ResourceManager.GetString("ChangeQAEModeToSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeSelectedMediaItemsInBulkText() As String
            Get
                Return ResourceManager.GetString("ChangeSelectedMediaItemsInBulkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangesMustBeSavedBeforeExtroDeterminedSaveNowPromptText() As String
            Get
                Return ResourceManager.GetString("ChangesMustBeSavedBeforeExtroDeterminedSaveNowPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeStationMenuItemText() As String
            Get
                Return ResourceManager.GetString("ChangeStationMenuItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangesToBeMadeForYouPromptText() As String
            Get
                Return ResourceManager.GetString("ChangesToBeMadeForYouPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangesToMediaItemCouldNotBeSavedText() As String
            Get
                Return ResourceManager.GetString("ChangesToMediaItemCouldNotBeSavedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeTheVolumeOfTheSectionTooltip() As String
            Get
                Return ResourceManager.GetString("ChangeTheVolumeOfTheSectionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeToAutoEndingTooltip() As String
            Get
                Return ResourceManager.GetString("ChangeToAutoEndingTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeToPlayAsSweptTooltip() As String
            Get
                Return ResourceManager.GetString("ChangeToPlayAsSweptTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeWhichColumnsAreVisibleText() As String
            Get
                Return ResourceManager.GetString("ChangeWhichColumnsAreVisibleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangingLengthOfAudioByMoreThan5PercentOddResultsText() As String
            Get
                Return ResourceManager.GetString("ChangingLengthOfAudioByMoreThan5PercentOddResultsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangingLogHourModeToValueText() As String
            Get
                Return ResourceManager.GetString("ChangingLogHourModeToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangingPasswordForContactValueText() As String
            Get
                Return ResourceManager.GetString("ChangingPasswordForContactValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CharacteristicsColonText() As String
            Get
                Return ResourceManager.GetString("CharacteristicsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckDatabaseStationText() As String
            Get
                Return ResourceManager.GetString("CheckDatabaseStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckForAnyUpdatedSongFactsText() As String
            Get
                Return ResourceManager.GetString("CheckForAnyUpdatedSongFactsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingAnywhereSyncEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingAnywhereSyncEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingBoundInformationForSongMediaIdText() As String
            Get
                Return ResourceManager.GetString("CheckingBoundInformationForSongMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingCommandLineStationValueExistsEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingCommandLineStationValueExistsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingCreatingMediaItemPreviewFilesText() As String
            Get
                Return ResourceManager.GetString("CheckingCreatingMediaItemPreviewFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingDecksForStationValueText() As String
            Get
                Return ResourceManager.GetString("CheckingDecksForStationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingExternalReferencesOnMediaItemsEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingExternalReferencesOnMediaItemsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingForChangesToRemoteArtistGroupsText() As String
            Get
                Return ResourceManager.GetString("CheckingForChangesToRemoteArtistGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingForChangesToRemoteClocksAssignmentsStationRulesText() As String
            Get
                Return ResourceManager.GetString("CheckingForChangesToRemoteClocksAssignmentsStationRulesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingForDatabaseText() As String
            Get
                Return ResourceManager.GetString("CheckingForDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingForPendingPlaylogsOnRemoteEngine0EllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingForPendingPlaylogsOnRemoteEngine0EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingLicenseEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingLicenseEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingMasterKeyFailedValueText() As String
            Get
                Return ResourceManager.GetString("CheckingMasterKeyFailedValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingMediaIdsText() As String
            Get
                Return ResourceManager.GetString("CheckingMediaIdsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingPreviousDatabase0ExistsEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingPreviousDatabase0ExistsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingReplicatingArtistGroupsText() As String
            Get
                Return ResourceManager.GetString("CheckingReplicatingArtistGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingReplicatingClockAssignmentsText() As String
            Get
                Return ResourceManager.GetString("CheckingReplicatingClockAssignmentsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingReplicatingClocksText() As String
            Get
                Return ResourceManager.GetString("CheckingReplicatingClocksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingReplicatingSecurityCategoriesText() As String
            Get
                Return ResourceManager.GetString("CheckingReplicatingSecurityCategoriesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingReplicatingSecurityGroupsText() As String
            Get
                Return ResourceManager.GetString("CheckingReplicatingSecurityGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingReplicatingStationAttributesForStationText() As String
            Get
                Return ResourceManager.GetString("CheckingReplicatingStationAttributesForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingReplicatingStationAttributesText() As String
            Get
                Return ResourceManager.GetString("CheckingReplicatingStationAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingReplicatingStationRulesText() As String
            Get
                Return ResourceManager.GetString("CheckingReplicatingStationRulesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingSecurityCategoriesText() As String
            Get
                Return ResourceManager.GetString("CheckingSecurityCategoriesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingSecurityGroupsText() As String
            Get
                Return ResourceManager.GetString("CheckingSecurityGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingStartupDatabaseValueExistsEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingStartupDatabaseValueExistsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingStationAttributesText() As String
            Get
                Return ResourceManager.GetString("CheckingStationAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingStationsText() As String
            Get
                Return ResourceManager.GetString("CheckingStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingSyncingWithMyriadPublicDataServiceText() As String
            Get
                Return ResourceManager.GetString("CheckingSyncingWithMyriadPublicDataServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingTheLocalCacheLocationValueText() As String
            Get
                Return ResourceManager.GetString("CheckingTheLocalCacheLocationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingUpdatesServerErrorText() As String
            Get
                Return ResourceManager.GetString("CheckingUpdatesServerErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChecksThatAllCategoryDecksContainCorrectItemsText() As String
            Get
                Return ResourceManager.GetString("ChecksThatAllCategoryDecksContainCorrectItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChecksThatContentsCategoryDeckSpreadEvenlyToKeepSchedulingFastEfficientText() As String
            Get
                Return ResourceManager.GetString("ChecksThatContentsCategoryDeckSpreadEvenlyToKeepSchedulingFastEfficientText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckThatAllDecksContainCorrectItemsText() As String
            Get
                Return ResourceManager.GetString("CheckThatAllDecksContainCorrectItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckValueMediaDeckIntegrityText() As String
            Get
                Return ResourceManager.GetString("CheckValueMediaDeckIntegrityText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
