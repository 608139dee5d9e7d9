Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property TaskCannotBeCancelledErrorText() As String
            Get
                Return ResourceManager.GetString("TaskCannotBeCancelledErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskNotFoundErrrorText() As String
            Get
                Return ResourceManager.GetString("TaskNotFoundErrrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TcpConnectionNotActiveText() As String
            Get
                Return ResourceManager.GetString("TcpConnectionNotActiveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TcpConnectionNotConnectedText() As String
            Get
                Return ResourceManager.GetString("TcpConnectionNotConnectedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TcpPortColonText() As String
            Get
                Return ResourceManager.GetString("TcpPortColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TelephoneEllipsisText() As String
            Get
                Return ResourceManager.GetString("TelephoneEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TelephoneFilterText() As String
            Get
                Return ResourceManager.GetString("TelephoneFilterText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TestingConnectionToRemoteSystemErrorText() As String
            Get
                Return ResourceManager.GetString("TestingConnectionToRemoteSystemErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TestingConnectionToRemoteSystemText() As String
            Get
                Return ResourceManager.GetString("TestingConnectionToRemoteSystemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TestingConnectionToTheDatabaseServerEllipsisText() As String
            Get
                Return ResourceManager.GetString("TestingConnectionToTheDatabaseServerEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThatFileDoesNotContainAnyAudioToBeImportedText() As String
            Get
                Return ResourceManager.GetString("ThatFileDoesNotContainAnyAudioToBeImportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThatOpusBasedFileDoesNotContainValidAudioToBeImportedText() As String
            Get
                Return ResourceManager.GetString("ThatOpusBasedFileDoesNotContainValidAudioToBeImportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property The0DeckHasBeenShuffledAndUpdatedText() As String
            Get
                Return ResourceManager.GetString("The0DeckHasBeenShuffledAndUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property The0DeckHasBeenSquashedAndUpdatedText() As String
            Get
                Return ResourceManager.GetString("The0DeckHasBeenSquashedAndUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property The0SelectedMediaItemsCannotBeCopiedToMediawallStartingAtAsMaximumMediaIdIsText() As String
            Get
                Return ResourceManager.GetString("The0SelectedMediaItemsCannotBeCopiedToMediawallStartingAtAsMaximumMediaIdIsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property The0SelectedMediaItemsCannotBeMovedToMediawallStartingAtAsMaximumMediaIdIsText() As String
            Get
                Return ResourceManager.GetString("The0SelectedMediaItemsCannotBeMovedToMediawallStartingAtAsMaximumMediaIdIsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TheDataNotAccessibleByOtherComputersNotEasilyMigratedExpandYourSetupText() As String
            Get
                Return ResourceManager.GetString("TheDataNotAccessibleByOtherComputersNotEasilyMigratedExpandYourSetupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TheDateRangeForValueOverlapsWithValueText() As String
            Get
                Return ResourceManager.GetString("TheDateRangeForValueOverlapsWithValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAlreadyFavouritesSetCalled0DoYouWantToOverwriteItQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAlreadyFavouritesSetCalled0DoYouWantToOverwriteItQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAlreadyLayoutFile0DoYouWantToOverwriteItQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAlreadyLayoutFile0DoYouWantToOverwriteItQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAlreadyLayoutWithFilename0DoYouWantToOverwriteItQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAlreadyLayoutWithFilename0DoYouWantToOverwriteItQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAlreadyPresetCalled0AreYouSureYouWantToOverwriteItQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAlreadyPresetCalled0AreYouSureYouWantToOverwriteItQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAlreadySomethingInItem01AreYouSureWantToOverwriteItQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAlreadySomethingInItem01AreYouSureWantToOverwriteItQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAre0ItemsThatYouDoNotHavePermissionToEditDeleteTheseWillNotBeChangedDoYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAre0ItemsThatYouDoNotHavePermissionToEditDeleteTheseWillNotBeChangedDoYouWant" &
                        "ToContinueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAre0ItemsThatYouDoNotHavePermissionToEditDeleteTheseWillNotBeProcessedDoYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAre0ItemsThatYouDoNotHavePermissionToEditDeleteTheseWillNotBeProcessedDoYouWan" &
                        "tToContinueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAre0ItemsThatYouDoNotHavePermissionToEditDeleteWillNotBeDeletedDoYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAre0ItemsThatYouDoNotHavePermissionToEditDeleteWillNotBeDeletedDoYouWantToCont" &
                        "inueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAre0ItemsThatYouDoNotHavePermissionToEditTheseWillNotBeChangedDoYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAre0ItemsThatYouDoNotHavePermissionToEditTheseWillNotBeChangedDoYouWantToConti" &
                        "nueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAre0ItemsThatYouDoNotHavePermissionToEditTheseWillNotBeUpdatedDoYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAre0ItemsThatYouDoNotHavePermissionToEditTheseWillNotBeUpdatedDoYouWantToContin" &
                        "ueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoArtistGroupsToImportText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoArtistGroupsToImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoArtistNamesInSelectedItemsThatCanBeSplitText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoArtistNamesInSelectedItemsThatCanBeSplitText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoAvailableMediaIdsAvailableInVoiceLinkRangesDefinedInStationDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoAvailableMediaIdsAvailableInVoiceLinkRangesDefinedInStationDatabaseSettingsT" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoCategoryAttributesAvailableToCopyToDestinationStationsText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoCategoryAttributesAvailableToCopyToDestinationStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoEmptyPlayersAvailableToUseText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoEmptyPlayersAvailableToUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoItemsAvailableInLogToExportText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoItemsAvailableInLogToExportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoItemsSelectedToDownloadText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoItemsSelectedToDownloadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoItemsTo0InCurrentSelectionText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoItemsTo0InCurrentSelectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoMediaItemsInUseInThatRangeText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoMediaItemsInUseInThatRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoNewArtistGroupsThatYouDontAlreadyHaveInYourDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoNewArtistGroupsThatYouDontAlreadyHaveInYourDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoSelectedArtistGroupsToExportText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoSelectedArtistGroupsToExportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNot0EmptyMediaItemsInContinuousSequenceStartingAt122DoYouWantToCopyMediaItemsAnywayQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAreNot0EmptyMediaItemsInContinuousSequenceStartingAt122DoYouWantToCopyMediaItem" &
                        "sAnywayQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNot0EmptyMediaItemsInContinuousSequenceStartingAt122DoYouWantToMoveMediaItemsAnywayQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAreNot0EmptyMediaItemsInContinuousSequenceStartingAt122DoYouWantToMoveMediaItem" &
                        "sAnywayQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoWikipediaPagesListedTryEnteringDifferentSearchTermAndClickingSearchButtonText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoWikipediaPagesListedTryEnteringDifferentSearchTermAndClickingSearchButtonT" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreSomeOverlappingItemsReviewScheduleText() As String
            Get
                Return ResourceManager.GetString("ThereAreSomeOverlappingItemsReviewScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereCurrentlyNoOpenStationLogText() As String
            Get
                Return ResourceManager.GetString("ThereCurrentlyNoOpenStationLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereIsAlreadyMappingForRemote012Text() As String
            Get
                Return ResourceManager.GetString("ThereIsAlreadyMappingForRemote012Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereIsAMenuItemOnFileMenuToDownloadDemoPackText() As String
            Get
                Return ResourceManager.GetString("ThereIsAMenuItemOnFileMenuToDownloadDemoPackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereIsNoMediaToExportText() As String
            Get
                Return ResourceManager.GetString("ThereIsNoMediaToExportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereIsNoOpenStationLogText() As String
            Get
                Return ResourceManager.GetString("ThereIsNoOpenStationLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereNotEnoughTimeLeftOnCurrentItemToStartTransferText() As String
            Get
                Return ResourceManager.GetString("ThereNotEnoughTimeLeftOnCurrentItemToStartTransferText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereNothingInLogForSpecifiedPeriodText() As String
            Get
                Return ResourceManager.GetString("ThereNothingInLogForSpecifiedPeriodText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereNothingOnClipboardToPasteText() As String
            Get
                Return ResourceManager.GetString("ThereNothingOnClipboardToPasteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereWasAnProblemExportingMediaItemsToFile0ItemsCouldNotBeWrittenErrorsAreShownBelow22Text() As String
            Get
                Return ResourceManager.GetString("ThereWasAnProblemExportingMediaItemsToFile0ItemsCouldNotBeWrittenErrorsAreShownBelow" &
                        "22Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereWasAnProblemExportingMediaItemsToFile0ItemsCouldNotBeWrittenFirstErrorsAreShownBelow33Text() As String
            Get
                Return ResourceManager.GetString("ThereWasAnProblemExportingMediaItemsToFile0ItemsCouldNotBeWrittenFirstErrorsAreShown" &
                        "Below33Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereWasAnProblemExportingResultsToFile0ItemsCouldNotBeWrittenErrorsAreShownBelow22Text() As String
            Get
                Return ResourceManager.GetString("ThereWasAnProblemExportingResultsToFile0ItemsCouldNotBeWrittenErrorsAreShownBelow22T" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereWasAnProblemExportingResultsToFile0ItemsCouldNotBeWrittenFirstErrorsAreShownBelow33Text() As String
            Get
                Return ResourceManager.GetString("ThereWasAnProblemExportingResultsToFile0ItemsCouldNotBeWrittenFirstErrorsAreShownBel" &
                        "ow33Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereWasProblemUpdatingAdvertInfoForMediaItem0DoYouWantToContinueText() As String
            Get
                Return ResourceManager.GetString("ThereWasProblemUpdatingAdvertInfoForMediaItem0DoYouWantToContinueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereWasProblemUpdatingMediaItem0DoYouWantToContinueText() As String
            Get
                Return ResourceManager.GetString("ThereWasProblemUpdatingMediaItem0DoYouWantToContinueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereWasProblemUpdatingMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("ThereWasProblemUpdatingMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereWereNoArtistGroupsToImportText() As String
            Get
                Return ResourceManager.GetString("ThereWereNoArtistGroupsToImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisFileContainsTitlingInfoDoYouWantThisImportedFromFileOverwritingAnyExistingInfoQuestionText() As String
            Get
                Return ResourceManager.GetString("ThisFileContainsTitlingInfoDoYouWantThisImportedFromFileOverwritingAnyExistingInfoQue" &
                        "stionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisHourWillPlaybackInAutofadeModeText() As String
            Get
                Return ResourceManager.GetString("ThisHourWillPlaybackInAutofadeModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisHourWillPlaybackInAutoModeText() As String
            Get
                Return ResourceManager.GetString("ThisHourWillPlaybackInAutoModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisHourWillPlaybackInLiveModeTooltip() As String
            Get
                Return ResourceManager.GetString("ThisHourWillPlaybackInLiveModeTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisItemCanBeReplacedWithAListenerRequestText() As String
            Get
                Return ResourceManager.GetString("ThisItemCanBeReplacedWithAListenerRequestText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisItemClashesWithAnotherTooltip() As String
            Get
                Return ResourceManager.GetString("ThisItemClashesWithAnotherTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisItemGroupCannotBeChangedAsAnItemWithinCurrentlyPlayingText() As String
            Get
                Return ResourceManager.GetString("ThisItemGroupCannotBeChangedAsAnItemWithinCurrentlyPlayingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisItemIsAListenerRequestText() As String
            Get
                Return ResourceManager.GetString("ThisItemIsAListenerRequestText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisItemIsTheNextOneToPlayTooltip() As String
            Get
                Return ResourceManager.GetString("ThisItemIsTheNextOneToPlayTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisItemMustBeSavedBeforeEntireFileCanBeRmsNormalisedText() As String
            Get
                Return ResourceManager.GetString("ThisItemMustBeSavedBeforeEntireFileCanBeRmsNormalisedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisItemOutsideItsAllowedDateRangeSoWillNotBePlayedText() As String
            Get
                Return ResourceManager.GetString("ThisItemOutsideItsAllowedDateRangeSoWillNotBePlayedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisItemOutsideItsAllowedDateRangeTooltip() As String
            Get
                Return ResourceManager.GetString("ThisItemOutsideItsAllowedDateRangeTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisItemPlayingTooltip() As String
            Get
                Return ResourceManager.GetString("ThisItemPlayingTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisLogHourAlreadyExistsInDestinationStation0Text() As String
            Get
                Return ResourceManager.GetString("ThisLogHourAlreadyExistsInDestinationStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisMediaEngineTypeDoesNotSupportReloadingItsSettingsDynamicallyText() As String
            Get
                Return ResourceManager.GetString("ThisMediaEngineTypeDoesNotSupportReloadingItsSettingsDynamicallyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisMediaEngineTypeDoesNotSupportRequestingConnectionsToLiveEngineText() As String
            Get
                Return ResourceManager.GetString("ThisMediaEngineTypeDoesNotSupportRequestingConnectionsToLiveEngineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisMixerDoesNotSupportQueryingChannelOnOffStateText() As String
            Get
                Return ResourceManager.GetString("ThisMixerDoesNotSupportQueryingChannelOnOffStateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisMixerDoesNotSupportQueryingChannelPflStateText() As String
            Get
                Return ResourceManager.GetString("ThisMixerDoesNotSupportQueryingChannelPflStateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisMixerDoesNotSupportQueryingFaderPositionText() As String
            Get
                Return ResourceManager.GetString("ThisMixerDoesNotSupportQueryingFaderPositionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisMixerDoesNotSupportSettingChannelOnOffStateText() As String
            Get
                Return ResourceManager.GetString("ThisMixerDoesNotSupportSettingChannelOnOffStateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisMixerDoesNotSupportSettingChannelPflStateText() As String
            Get
                Return ResourceManager.GetString("ThisMixerDoesNotSupportSettingChannelPflStateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisMixerDoesNotSupportSettingFaderPositionText() As String
            Get
                Return ResourceManager.GetString("ThisMixerDoesNotSupportSettingFaderPositionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisMixerDoesNotSupportSettingMicChannelOnOffStateText() As String
            Get
                Return ResourceManager.GetString("ThisMixerDoesNotSupportSettingMicChannelOnOffStateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisMixerDoesNotSupportSettingMicChannelPflStateText() As String
            Get
                Return ResourceManager.GetString("ThisMixerDoesNotSupportSettingMicChannelPflStateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisMixerDoesNotSupportSettingMyriadChannelOnOffStateText() As String
            Get
                Return ResourceManager.GetString("ThisMixerDoesNotSupportSettingMyriadChannelOnOffStateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisMixerDoesNotSupportSettingMyriadChannelPflStateText() As String
            Get
                Return ResourceManager.GetString("ThisMixerDoesNotSupportSettingMyriadChannelPflStateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisPlaylistHasBeenEditedDoYouWantToSaveChangesQuestionText() As String
            Get
                Return ResourceManager.GetString("ThisPlaylistHasBeenEditedDoYouWantToSaveChangesQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisReportWillOnlyShowHistoryFromMyriadV65HigherLimitedToLast6MonthsText() As String
            Get
                Return ResourceManager.GetString("ThisReportWillOnlyShowHistoryFromMyriadV65HigherLimitedToLast6MonthsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisReportWillOnlyShowOnAirPlayLogsFromLast6MonthsText() As String
            Get
                Return ResourceManager.GetString("ThisReportWillOnlyShowOnAirPlayLogsFromLast6MonthsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisSegueHasBeenEditedDoYouWantToSaveItQuestionText() As String
            Get
                Return ResourceManager.GetString("ThisSegueHasBeenEditedDoYouWantToSaveItQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisSplitNotEnabledForSplitBreakPlayoutText() As String
            Get
                Return ResourceManager.GetString("ThisSplitNotEnabledForSplitBreakPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisStationDoesNotAllowManualSettingNowPlayingInformationText() As String
            Get
                Return ResourceManager.GetString("ThisStationDoesNotAllowManualSettingNowPlayingInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisStationDoesNotHaveCorrectEnablerCodeToEnableRemoteConnectionsViaRemoteEditServerText() As String
            Get
                Return ResourceManager.GetString("ThisStationDoesNotHaveCorrectEnablerCodeToEnableRemoteConnectionsViaRemoteEditServerT" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisStationIsNotEnabledForAIVoiceLinksText() As String
            Get
                Return ResourceManager.GetString("ThisStationIsNotEnabledForAIVoiceLinksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisStationNotEnabledForScheduleProSoNotAbleToShowCategoryAnalysisInformationText() As String
            Get
                Return ResourceManager.GetString("ThisStationNotEnabledForScheduleProSoNotAbleToShowCategoryAnalysisInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisStationNotEnabledForScheduleProSoNotAbleToShowLogAnalysisText() As String
            Get
                Return ResourceManager.GetString("ThisStationNotEnabledForScheduleProSoNotAbleToShowLogAnalysisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisStationNotEnabledForScheduleProSoNotAbleToShowResearchInformationText() As String
            Get
                Return ResourceManager.GetString("ThisStationNotEnabledForScheduleProSoNotAbleToShowResearchInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisStationNotScheduleProEnabledText() As String
            Get
                Return ResourceManager.GetString("ThisStationNotScheduleProEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisTileNotAvailableText() As String
            Get
                Return ResourceManager.GetString("ThisTileNotAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisUsesAutomaticExtroDetectionThresholdSetInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("ThisUsesAutomaticExtroDetectionThresholdSetInDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisWillPermanentlyRemoveAllMediaAssociatedInformationText() As String
            Get
                Return ResourceManager.GetString("ThisWillPermanentlyRemoveAllMediaAssociatedInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisWillReplicateAllDatabaseSettingsExceptForFollowingDeliberatelyExcludedSettingsColonText() As String
            Get
                Return ResourceManager.GetString("ThisWillReplicateAllDatabaseSettingsExceptForFollowingDeliberatelyExcludedSettingsCol" &
                        "onText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisWillReplicateAllSecurityDatabaseSettingsExceptForFollowingDeliberatelyExcludedSettingsColonText() As String
            Get
                Return ResourceManager.GetString("ThisWillReplicateAllSecurityDatabaseSettingsExceptForFollowingDeliberatelyExcludedSet" &
                        "tingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisWillReplicateAllStationSettingsExceptForFollowingDeliberatelyExcludedSettingsColonText() As String
            Get
                Return ResourceManager.GetString("ThisWillReplicateAllStationSettingsExceptForFollowingDeliberatelyExcludedSettingsColon" &
                        "Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThrowDepthColonText() As String
            Get
                Return ResourceManager.GetString("ThrowDepthColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TileText() As String
            Get
                Return ResourceManager.GetString("TileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TimeRemainingInCurrentHourText() As String
            Get
                Return ResourceManager.GetString("TimeRemainingInCurrentHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TimesPerHourText() As String
            Get
                Return ResourceManager.GetString("TimesPerHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TimeStretchColonText() As String
            Get
                Return ResourceManager.GetString("TimeStretchColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TimeStretchingEllipsisText() As String
            Get
                Return ResourceManager.GetString("TimeStretchingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TimeStretchOptionsColonText() As String
            Get
                Return ResourceManager.GetString("TimeStretchOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TimingHasBeenFixedOn0MediaItemsText() As String
            Get
                Return ResourceManager.GetString("TimingHasBeenFixedOn0MediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TimingText() As String
            Get
                Return ResourceManager.GetString("TimingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TipCtrlPagedownScrollsBy1000Tooltip() As String
            Get
                Return ResourceManager.GetString("TipCtrlPagedownScrollsBy1000Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TipCtrlPageupScrollsBy1000Tooltip() As String
            Get
                Return ResourceManager.GetString("TipCtrlPageupScrollsBy1000Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Title0CouldNotBeUpdated1Text() As String
            Get
                Return ResourceManager.GetString("Title0CouldNotBeUpdated1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TitleAmpArtistText() As String
            Get
                Return ResourceManager.GetString("TitleAmpArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TitleCaseText() As String
            Get
                Return ResourceManager.GetString("TitleCaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TitleContainsText() As String
            Get
                Return ResourceManager.GetString("TitleContainsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TitlesHaveBeenTitleCasedTitlesWereUpdatedText() As String
            Get
                Return ResourceManager.GetString("TitlesHaveBeenTitleCasedTitlesWereUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TitleWatermarkText() As String
            Get
                Return ResourceManager.GetString("TitleWatermarkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TitlingColonText() As String
            Get
                Return ResourceManager.GetString("TitlingColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TitlingText() As String
            Get
                Return ResourceManager.GetString("TitlingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TodaysScheduleText() As String
            Get
                Return ResourceManager.GetString("TodaysScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToggleAdvancedSearchModeText() As String
            Get
                Return ResourceManager.GetString("ToggleAdvancedSearchModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToggleBasicAdvancedSearchModeText() As String
            Get
                Return ResourceManager.GetString("ToggleBasicAdvancedSearchModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToggleLogPlaybackModePausebreakTooltip() As String
            Get
                Return ResourceManager.GetString("ToggleLogPlaybackModePausebreakTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToggleLogPlaybackModePauseKeyText() As String
            Get
                Return ResourceManager.GetString("ToggleLogPlaybackModePauseKeyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToggleQAEItemChainTypeSuccessText() As String
            Get
                Return ResourceManager.GetString("ToggleQAEItemChainTypeSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TokenNotSuppliedNoneFoundInStationSettingsText() As String
            Get
                Return ResourceManager.GetString("TokenNotSuppliedNoneFoundInStationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TokenOrNotSuppliedFailedToReadStationSettingsText() As String
            Get
                Return ResourceManager.GetString("TokenOrNotSuppliedFailedToReadStationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TokenOrPageIdNotSuppliedFailedToReadStationSettingsText() As String
            Get
                Return ResourceManager.GetString("TokenOrPageIdNotSuppliedFailedToReadStationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TombstoningContactValueText() As String
            Get
                Return ResourceManager.GetString("TombstoningContactValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TooManyLoginAttemptsWaitAShortWhileBeforeTryingAgainText() As String
            Get
                Return ResourceManager.GetString("TooManyLoginAttemptsWaitAShortWhileBeforeTryingAgainText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TooManyUsersLoggedIntoMyriadNewsText() As String
            Get
                Return ResourceManager.GetString("TooManyUsersLoggedIntoMyriadNewsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TopRuleFailsForThisHourLinksMenuText() As String
            Get
                Return ResourceManager.GetString("TopRuleFailsForThisHourLinksMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TopRuleFailsForThisHourSongsMenuText() As String
            Get
                Return ResourceManager.GetString("TopRuleFailsForThisHourSongsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TopRuleFailsPerHourLinksMenuText() As String
            Get
                Return ResourceManager.GetString("TopRuleFailsPerHourLinksMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TopRuleFailsPerHourSongsMenuText() As String
            Get
                Return ResourceManager.GetString("TopRuleFailsPerHourSongsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToReplicateSettingsMustSelectEitherDownloadOnlyOrUploadOnlyText() As String
            Get
                Return ResourceManager.GetString("ToReplicateSettingsMustSelectEitherDownloadOnlyOrUploadOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToReplicateUsersContactsSecurityDatabaseSettingToStoreAdditionalInformationToAllowReplicationToOtherLocationsOptionMustBeTurnedBeTurnedOnText() As String
            Get
                Return ResourceManager.GetString("ToReplicateUsersContactsSecurityDatabaseSettingToStoreAdditionalInformationToAllowRe" &
                        "plicationToOtherLocationsOptionMustBeTurnedBeTurnedOnText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToSeeItemsConsideredTurnOnTestedButRejectedSettingText() As String
            Get
                Return ResourceManager.GetString("ToSeeItemsConsideredTurnOnTestedButRejectedSettingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TotallengthFieldCannotBeModifiedInDatabaseThatConfiguredToWorkWithMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("TotallengthFieldCannotBeModifiedInDatabaseThatConfiguredToWorkWithMyriadPlayoutText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
