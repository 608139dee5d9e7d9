Option Strict On
Option Explicit On


Namespace My.Resources
    
    Partial Public Class DatabaseResources
        
        Public Shared ReadOnly Property AreYouSureYouWantToCopyAllNamesOtherInfoFromStationValueThisWillOverwriteNamesColoursEtcText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCopyAllNamesOtherInfoFromStationValueThisWillOverwriteNamesCo" & _ 
                        "loursEtcText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDelete0Text() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDelete0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeleteClockValueItIsReferredToInTheseClocksText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteClockValueItIsReferredToInTheseClocksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeleteItemValueQuestion() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteItemValueQuestion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeletePresetValueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeletePresetValueQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeleteTaskValueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteTaskValueQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeleteTheMediaItemForThisVoiceLinkQuestion() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteTheMediaItemForThisVoiceLinkQuestion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeleteThePresetValueQuestion() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteThePresetValueQuestion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeleteThisStationLogoQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteThisStationLogoQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeleteThisStationQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteThisStationQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeleteValueFutureMoveQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteValueFutureMoveQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeleteValueSelectedClocksQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteValueSelectedClocksQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToFillAnyEmptyAssignmentsWithItemQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToFillAnyEmptyAssignmentsWithItemQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToImportAllNamesFromColonText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportAllNamesFromColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToImportAttributeNamesIECategoryStyleCharacteristicEtcNamesFromColonText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportAttributeNamesIECategoryStyleCharacteristicEtcNamesFromCo" & _ 
                        "lonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToImportClocksFromValueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportClocksFromValueQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToImportSettingsFromValueText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportSettingsFromValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToImportWeightingsEtcFromValueText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportWeightingsEtcFromValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToMakeThisTheDefaultValueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToMakeThisTheDefaultValueQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToRemoveAllAdvertsFromUnplayedBreaksForSpecifiedHoursQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveAllAdvertsFromUnplayedBreaksForSpecifiedHoursQuestionText" & _ 
                        "", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToRemoveScheduleFromStartToEndQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveScheduleFromStartToEndQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToRemoveThisWeekThisWillRemoveTheAssignmentsForEachHourOfWeekQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveThisWeekThisWillRemoveTheAssignmentsForEachHourOfWeekQues" & _ 
                        "tionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToResetDateRangeFor0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToResetDateRangeFor0QuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToRestoreValueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRestoreValueQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToSaveTheseSettingsAsDefaultPromptText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToSaveTheseSettingsAsDefaultPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToSwitchToLiveReadScriptValueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToSwitchToLiveReadScriptValueQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToUpdateAllTitlingCategorisationInfoInLogFromTheirMediaItemsForSpecifiedHoursQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToUpdateAllTitlingCategorisationInfoInLogFromTheirMediaItemsForSp" & _ 
                        "ecifiedHoursQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ArtistCannotBeDeletedBecause0Text() As String
            Get
                Return ResourceManager.GetString("ArtistCannotBeDeletedBecause0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ArtistGroupHasGroupMemberScheduledColon0Text() As String
            Get
                Return ResourceManager.GetString("ArtistGroupHasGroupMemberScheduledColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ArtistGroupsRequiresScheduleProText() As String
            Get
                Return ResourceManager.GetString("ArtistGroupsRequiresScheduleProText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ArtistGroupsText() As String
            Get
                Return ResourceManager.GetString("ArtistGroupsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AskChevronsText() As String
            Get
                Return ResourceManager.GetString("AskChevronsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AskingTheServiceToStartTheMyriadTaskErrorText() As String
            Get
                Return ResourceManager.GetString("AskingTheServiceToStartTheMyriadTaskErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AskingUserToSelectDatabaseEllipsisText() As String
            Get
                Return ResourceManager.GetString("AskingUserToSelectDatabaseEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AssignmentSetCurrentlyEmptySoThereIsNothingToExportText() As String
            Get
                Return ResourceManager.GetString("AssignmentSetCurrentlyEmptySoThereIsNothingToExportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AssignmentSetText() As String
            Get
                Return ResourceManager.GetString("AssignmentSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AssignmentSetWasSuccesfullyExportedToValueText() As String
            Get
                Return ResourceManager.GetString("AssignmentSetWasSuccesfullyExportedToValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AssignmentsText() As String
            Get
                Return ResourceManager.GetString("AssignmentsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AssignmentText() As String
            Get
                Return ResourceManager.GetString("AssignmentText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AssignThisClockToSelectedHoursTooltip() As String
            Get
                Return ResourceManager.GetString("AssignThisClockToSelectedHoursTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AsWellAsBuiltInMediaEditorAlsoAllowAnExternalAudioEditorColonText() As String
            Get
                Return ResourceManager.GetString("AsWellAsBuiltInMediaEditorAlsoAllowAnExternalAudioEditorColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AttributesToAddText() As String
            Get
                Return ResourceManager.GetString("AttributesToAddText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AttributesToAddToThisItemColonText() As String
            Get
                Return ResourceManager.GetString("AttributesToAddToThisItemColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AttributesToRemoveFromThisItemColonText() As String
            Get
                Return ResourceManager.GetString("AttributesToRemoveFromThisItemColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AttributesToRemoveText() As String
            Get
                Return ResourceManager.GetString("AttributesToRemoveText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioCouldNotBeCreatedReasonWasValueText() As String
            Get
                Return ResourceManager.GetString("AudioCouldNotBeCreatedReasonWasValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioFilesIncludingMetadataFromThirdPartyPlayoutSystemText() As String
            Get
                Return ResourceManager.GetString("AudioFilesIncludingMetadataFromThirdPartyPlayoutSystemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioFileText() As String
            Get
                Return ResourceManager.GetString("AudioFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioFileValueIsZeroLengthText() As String
            Get
                Return ResourceManager.GetString("AudioFileValueIsZeroLengthText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioFileValueNotFoundText() As String
            Get
                Return ResourceManager.GetString("AudioFileValueNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioForMediaItemInFormatThatNotSupportedByThisMultitrackSessionText() As String
            Get
                Return ResourceManager.GetString("AudioForMediaItemInFormatThatNotSupportedByThisMultitrackSessionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioItemsInThisMultitrackSessionExceedSpecifiedMaximumDurationOfValueText() As String
            Get
                Return ResourceManager.GetString("AudioItemsInThisMultitrackSessionExceedSpecifiedMaximumDurationOfValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioMonitorVUDisplayColonText() As String
            Get
                Return ResourceManager.GetString("AudioMonitorVUDisplayColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioOptionsText() As String
            Get
                Return ResourceManager.GetString("AudioOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthenticateFailedText() As String
            Get
                Return ResourceManager.GetString("AuthenticateFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthenticatingWithMyriadText() As String
            Get
                Return ResourceManager.GetString("AuthenticatingWithMyriadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthenticatingWithRemoteMyriadServer0Text() As String
            Get
                Return ResourceManager.GetString("AuthenticatingWithRemoteMyriadServer0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthoriseText() As String
            Get
                Return ResourceManager.GetString("AuthoriseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutofadeModeText() As String
            Get
                Return ResourceManager.GetString("AutofadeModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutofadeText() As String
            Get
                Return ResourceManager.GetString("AutofadeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImportFailedLtAutoimportFilenameGtIntoMediaIdText() As String
            Get
                Return ResourceManager.GetString("AutoImportFailedLtAutoimportFilenameGtIntoMediaIdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImportOkLtAutoimportFilenameGtIntoMediaIdText() As String
            Get
                Return ResourceManager.GetString("AutoImportOkLtAutoimportFilenameGtIntoMediaIdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImportRetryLtAutoimportFilenameGtIntoMediaIdText() As String
            Get
                Return ResourceManager.GetString("AutoImportRetryLtAutoimportFilenameGtIntoMediaIdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyCheckTrackHasAlreadyBeenImportedText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyCheckTrackHasAlreadyBeenImportedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyChooseItemsBasedOnGoalsText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyChooseItemsBasedOnGoalsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyChooseLinkEveryColonText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyChooseLinkEveryColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyChooseMediaIdFromItemTypeText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyChooseMediaIdFromItemTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyDownloadItemInformationFromTheInternetText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyDownloadItemInformationFromTheInternetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyGeneratedHourText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyGeneratedHourText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyPlayNextItemTooltip() As String
            Get
                Return ResourceManager.GetString("AutomaticallyPlayNextItemTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallySetExtroUsingThresholdSettingInMyriadDatabaseText() As String
            Get
                Return ResourceManager.GetString("AutomaticallySetExtroUsingThresholdSettingInMyriadDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyStartTheLogPlayingText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyStartTheLogPlayingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyTrimSilenceFromStartAudioTopText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyTrimSilenceFromStartAudioTopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticSetupText() As String
            Get
                Return ResourceManager.GetString("AutomaticSetupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoplayerFeaturesEnabledText() As String
            Get
                Return ResourceManager.GetString("AutoplayerFeaturesEnabledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoSchedule0HoursText() As String
            Get
                Return ResourceManager.GetString("AutoSchedule0HoursText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoScheduleFallbackWithBracketsText() As String
            Get
                Return ResourceManager.GetString("AutoScheduleFallbackWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoTopText() As String
            Get
                Return ResourceManager.GetString("AutoTopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AvailableLoopsTooltip() As String
            Get
                Return ResourceManager.GetString("AvailableLoopsTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AverageCharacteristicScoreInWindowColonText() As String
            Get
                Return ResourceManager.GetString("AverageCharacteristicScoreInWindowColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AverageTimeBetweenPlaysText() As String
            Get
                Return ResourceManager.GetString("AverageTimeBetweenPlaysText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AvgLenText() As String
            Get
                Return ResourceManager.GetString("AvgLenText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AzureDoesNotSupportVoiceModelsText() As String
            Get
                Return ResourceManager.GetString("AzureDoesNotSupportVoiceModelsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AzureSettingsChangedReloadingSettingsText() As String
            Get
                Return ResourceManager.GetString("AzureSettingsChangedReloadingSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BackColourText() As String
            Get
                Return ResourceManager.GetString("BackColourText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BackgroundColourForMediaItemText() As String
            Get
                Return ResourceManager.GetString("BackgroundColourForMediaItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BasedOnColon0Text() As String
            Get
                Return ResourceManager.GetString("BasedOnColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BasedOnWeightingsSetInThisClockWithBracketsText() As String
            Get
                Return ResourceManager.GetString("BasedOnWeightingsSetInThisClockWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BasicOptionsColonText() As String
            Get
                Return ResourceManager.GetString("BasicOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BecauseThisStationISAChildGetsItsAttributesFromThatStationDoYouWantToContinueEditAttributesQuestionText() As String
            Get
                Return ResourceManager.GetString("BecauseThisStationISAChildGetsItsAttributesFromThatStationDoYouWantToContinueEditAt" & _ 
                        "tributesQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BeginImportingValueItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("BeginImportingValueItemsQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BeginUpdatingValueItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("BeginUpdatingValueItemsQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BidirectionalText() As String
            Get
                Return ResourceManager.GetString("BidirectionalText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BlankHourText() As String
            Get
                Return ResourceManager.GetString("BlankHourText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BreaksFullStopText() As String
            Get
                Return ResourceManager.GetString("BreaksFullStopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BreaksText() As String
            Get
                Return ResourceManager.GetString("BreaksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BroadcastDotRadioPortalText() As String
            Get
                Return ResourceManager.GetString("BroadcastDotRadioPortalText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GaldeLioDbComponentNotLicensedText() As String
            Get
                Return ResourceManager.GetString("GaldeLioDbComponentNotLicensedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GaldeLioDetailsAreSetInStationDetailsWindowAccessibleOnDatabaseSettingsWindowText() As String
            Get
                Return ResourceManager.GetString("GaldeLioDetailsAreSetInStationDetailsWindowAccessibleOnDatabaseSettingsWindow" & _ 
                        "Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GaldeLioStationAPIKeyColonText() As String
            Get
                Return ResourceManager.GetString("GaldeLioStationAPIKeyColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GaldeLioStationPlayoutAPIKeyForThisStationPromptText() As String
            Get
                Return ResourceManager.GetString("GaldeLioStationPlayoutAPIKeyForThisStationPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseForAPathText() As String
            Get
                Return ResourceManager.GetString("BrowseForAPathText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseForDestinationFileTooltip() As String
            Get
                Return ResourceManager.GetString("BrowseForDestinationFileTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseForListFileTooltip() As String
            Get
                Return ResourceManager.GetString("BrowseForListFileTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseForMediaItemText() As String
            Get
                Return ResourceManager.GetString("BrowseForMediaItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseForMediaTooltip() As String
            Get
                Return ResourceManager.GetString("BrowseForMediaTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseForMusic1DatabaseTooltip() As String
            Get
                Return ResourceManager.GetString("BrowseForMusic1DatabaseTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseForIxdeLinDatabaseTooltip() As String
            Get
                Return ResourceManager.GetString("BrowseForIxdeLinDatabaseTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseForRcsSelectorV15DatabaseTooltip() As String
            Get
                Return ResourceManager.GetString("BrowseForRcsSelectorV15DatabaseTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseForScriptOrProgramTooltip() As String
            Get
                Return ResourceManager.GetString("BrowseForScriptOrProgramTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowserWillNowTakeYouToDropboxLoginProcessCodeWillBeDisplayedNeedsToBeEnteredIntoPromptWindowText() As String
            Get
                Return ResourceManager.GetString("BrowserWillNowTakeYouToDropboxLoginProcessCodeWillBeDisplayedNeedsToBeEnteredIntoP" & _ 
                        "romptWindowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BuffersizeShouldBeGreaterThanEqualTo4096Text() As String
            Get
                Return ResourceManager.GetString("BuffersizeShouldBeGreaterThanEqualTo4096Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ByDefaultFadeOutNonSongItemsThatPrecedeVoiceLinkWhenNextItemStartsText() As String
            Get
                Return ResourceManager.GetString("ByDefaultFadeOutNonSongItemsThatPrecedeVoiceLinkWhenNextItemStartsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ByDefaultFadeOutSongsThatPrecedeVoiceLinkWhenNextItemStartsText() As String
            Get
                Return ResourceManager.GetString("ByDefaultFadeOutSongsThatPrecedeVoiceLinkWhenNextItemStartsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CallingGetitemsqlreaderAsPassedInObjectWasNeitherConnectionNorTransactionObjectText() As String
            Get
                Return ResourceManager.GetString("CallingGetitemsqlreaderAsPassedInObjectWasNeitherConnectionNorTransactionObjectText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanAccessMyriadDatabasesRemotelyUsingMyriadAnywhereText() As String
            Get
                Return ResourceManager.GetString("CanAccessMyriadDatabasesRemotelyUsingMyriadAnywhereText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanAddEditDeleteNewsStoriesText() As String
            Get
                Return ResourceManager.GetString("CanAddEditDeleteNewsStoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanAddEditRemoveIndividualScheduledLogItemsText() As String
            Get
                Return ResourceManager.GetString("CanAddEditRemoveIndividualScheduledLogItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanApproveStoriesEGEditorialApprovalText() As String
            Get
                Return ResourceManager.GetString("CanApproveStoriesEGEditorialApprovalText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelledAfterAdvertScheduleText() As String
            Get
                Return ResourceManager.GetString("CancelledAfterAdvertScheduleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelledBeforeAnyCountsWereReadText() As String
            Get
                Return ResourceManager.GetString("CancelledBeforeAnyCountsWereReadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelledDuringAdvertScheduleText() As String
            Get
                Return ResourceManager.GetString("CancelledDuringAdvertScheduleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelLoadingTooltip() As String
            Get
                Return ResourceManager.GetString("CancelLoadingTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelsTheReportRefreshingTooltip() As String
            Get
                Return ResourceManager.GetString("CancelsTheReportRefreshingTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanConnectToMyriadPlayoutRemotelyUsingMyriadPlayoutRemoteOrMyriadAnywhereStudioControlText() As String
            Get
                Return ResourceManager.GetString("CanConnectToMyriadPlayoutRemotelyUsingMyriadPlayoutRemoteOrMyriadAnywhereStudioCont" & _ 
                        "rolText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanConnectUsingMyriadAnywhereAndBRLiveToBroadcastLiveAudioViaTheirWebBrowserText() As String
            Get
                Return ResourceManager.GetString("CanConnectUsingMyriadAnywhereAndBRLiveToBroadcastLiveAudioViaTheirWebBrowserText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditApplicationSettingsText() As String
            Get
                Return ResourceManager.GetString("CanEditApplicationSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditLiveReadScriptsText() As String
            Get
                Return ResourceManager.GetString("CanEditLiveReadScriptsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditLocalJumpButtonsText() As String
            Get
                Return ResourceManager.GetString("CanEditLocalJumpButtonsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditMyriadDatabaseSettingsAlsoAllowsEditingAttributesAndScheduleSettingsText() As String
            Get
                Return ResourceManager.GetString("CanEditMyriadDatabaseSettingsAlsoAllowsEditingAttributesAndScheduleSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditMyriadNewsSettingsDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("CanEditMyriadNewsSettingsDatabaseSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditPersonalFavouriteSetsText() As String
            Get
                Return ResourceManager.GetString("CanEditPersonalFavouriteSetsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditPersonalJumpButtonsText() As String
            Get
                Return ResourceManager.GetString("CanEditPersonalJumpButtonsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditScheduleSettingsClocksText() As String
            Get
                Return ResourceManager.GetString("CanEditScheduleSettingsClocksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditSharedFavouriteSetsText() As String
            Get
                Return ResourceManager.GetString("CanEditSharedFavouriteSetsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditSharedJumpButtonsText() As String
            Get
                Return ResourceManager.GetString("CanEditSharedJumpButtonsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditStationAttributesEGCategoriesText() As String
            Get
                Return ResourceManager.GetString("CanEditStationAttributesEGCategoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditTheCommandScriptInCommandMediaItemsText() As String
            Get
                Return ResourceManager.GetString("CanEditTheCommandScriptInCommandMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditTheOnAirHourAnywhereEGFromAnOffAirStudioWorkstationOrViaRemoteText() As String
            Get
                Return ResourceManager.GetString("CanEditTheOnAirHourAnywhereEGFromAnOffAirStudioWorkstationOrViaRemoteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanEditTheStreamDetailsInStreamMediaItemsText() As String
            Get
                Return ResourceManager.GetString("CanEditTheStreamDetailsInStreamMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanExportMediaItemsRemotelyText() As String
            Get
                Return ResourceManager.GetString("CanExportMediaItemsRemotelyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanExportMediaItemsText() As String
            Get
                Return ResourceManager.GetString("CanExportMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanExportPersonalMediaItemsRemotelyText() As String
            Get
                Return ResourceManager.GetString("CanExportPersonalMediaItemsRemotelyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanImportMediaItemsRemotelyText() As String
            Get
                Return ResourceManager.GetString("CanImportMediaItemsRemotelyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanImportMediaPacksRegardlessOfEditMediaRangePermissionsText() As String
            Get
                Return ResourceManager.GetString("CanImportMediaPacksRegardlessOfEditMediaRangePermissionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanLockUnlockIndividualScheduledLogItemsText() As String
            Get
                Return ResourceManager.GetString("CanLockUnlockIndividualScheduledLogItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanManuallyUpdateNowPlayingInformationToSendToEncodersOCPEtcText() As String
            Get
                Return ResourceManager.GetString("CanManuallyUpdateNowPlayingInformationToSendToEncodersOCPEtcText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanMassEditTheScheduledLogAsAboveButRemotelyViaMyriadAnywhereText() As String
            Get
                Return ResourceManager.GetString("CanMassEditTheScheduledLogAsAboveButRemotelyViaMyriadAnywhereText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanMassEditTheScheduledLogLocallyEGScheduleImportRemoveLogHoursAndMergeAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("CanMassEditTheScheduledLogLocallyEGScheduleImportRemoveLogHoursAndMergeAdvertBreaks" & _ 
                        "Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotApplyBoundItemMediaIdValueAsInListItemsToMassChangeText() As String
            Get
                Return ResourceManager.GetString("CannotApplyBoundItemMediaIdValueAsInListItemsToMassChangeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotConnectToValueErrorText() As String
            Get
                Return ResourceManager.GetString("CannotConnectToValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotCopyLogHourOverItselfText() As String
            Get
                Return ResourceManager.GetString("CannotCopyLogHourOverItselfText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotEditAutoPlayerScheduleHereBecauseThisStationIsAChildYouWillNeedToChangeToThatStationToEditClockAssignmentsText() As String
            Get
                Return ResourceManager.GetString("CannotEditAutoPlayerScheduleHereBecauseThisStationIsAChildYouWillNeedToChangeToTha" & _ 
                        "tStationToEditClockAssignmentsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotExportMultitrackSessionWithoutProviderText() As String
            Get
                Return ResourceManager.GetString("CannotExportMultitrackSessionWithoutProviderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotImportAudioInfoEgDurationCannotBeReadMayHelpToReExportFromYourAudioEditorIn16BitLinearWavFormatText() As String
            Get
                Return ResourceManager.GetString("CannotImportAudioInfoEgDurationCannotBeReadMayHelpToReExportFromYourAudioEditorIn16" & _ 
                        "BitLinearWavFormatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotMixdownMoreThan0HoursOfLogText() As String
            Get
                Return ResourceManager.GetString("CannotMixdownMoreThan0HoursOfLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotScheduleAdvertsAsNoAdvertsCouldBeFoundThatAreNotInHeldCategoryText() As String
            Get
                Return ResourceManager.GetString("CannotScheduleAdvertsAsNoAdvertsCouldBeFoundThatAreNotInHeldCategoryText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
