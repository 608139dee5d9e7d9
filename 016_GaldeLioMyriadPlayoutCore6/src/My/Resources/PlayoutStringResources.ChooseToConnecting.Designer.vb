Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property ChooseFirstScreenMyriadPlayoutWillUseColonText() As String
            Get
                Return ResourceManager.GetString("ChooseFirstScreenMyriadPlayoutWillUseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChorusText() As String
            Get
                Return ResourceManager.GetString("ChorusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChosenFadeDurationsLongerThanTimeSelectedText() As String
            Get
                Return ResourceManager.GetString("ChosenFadeDurationsLongerThanTimeSelectedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CleaningUpAnyLeftOverDiagnosticFilesEllipsisText() As String
            Get
                Return ResourceManager.GetString("CleaningUpAnyLeftOverDiagnosticFilesEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearAnyPlayedInformationForAllItemsInThisHourInLogMenuText() As String
            Get
                Return ResourceManager.GetString("ClearAnyPlayedInformationForAllItemsInThisHourInLogMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearAnyPlayedTicksMarkersInformationFromAllItemsInThisHourTooltip() As String
            Get
                Return ResourceManager.GetString("ClearAnyPlayedTicksMarkersInformationFromAllItemsInThisHourTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearClipboardText() As String
            Get
                Return ResourceManager.GetString("ClearClipboardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearingOTPInformationForContactValueText() As String
            Get
                Return ResourceManager.GetString("ClearingOTPInformationForContactValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearingPlayCountForItemInCategoryForStationText() As String
            Get
                Return ResourceManager.GetString("ClearingPlayCountForItemInCategoryForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearingTheListOfPreviouslyDownloadedItemsForImporterGroupValueText() As String
            Get
                Return ResourceManager.GetString("ClearingTheListOfPreviouslyDownloadedItemsForImporterGroupValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearListInPlayerText() As String
            Get
                Return ResourceManager.GetString("ClearListInPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearPlaybackVolumeGainText() As String
            Get
                Return ResourceManager.GetString("ClearPlaybackVolumeGainText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearResearchDisplayText() As String
            Get
                Return ResourceManager.GetString("ClearResearchDisplayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearsContentsMyriadClipboardText() As String
            Get
                Return ResourceManager.GetString("ClearsContentsMyriadClipboardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearSelectionMenuText() As String
            Get
                Return ResourceManager.GetString("ClearSelectionMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearTheDeleteDateTooltip() As String
            Get
                Return ResourceManager.GetString("ClearTheDeleteDateTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearTheEndDateTooltip() As String
            Get
                Return ResourceManager.GetString("ClearTheEndDateTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearTheSelectionLeavingSilenceTooltip() As String
            Get
                Return ResourceManager.GetString("ClearTheSelectionLeavingSilenceTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearTheStartDateTooltip() As String
            Get
                Return ResourceManager.GetString("ClearTheStartDateTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickHereToSeeLogFileFromLastReplicationText() As String
            Get
                Return ResourceManager.GetString("ClickHereToSeeLogFileFromLastReplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickPlayToStartText() As String
            Get
                Return ResourceManager.GetString("ClickPlayToStartText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickSearchToSeeResultsText() As String
            Get
                Return ResourceManager.GetString("ClickSearchToSeeResultsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickToConnectToRunningComputerToSeeCurrentStatusText() As String
            Get
                Return ResourceManager.GetString("ClickToConnectToRunningComputerToSeeCurrentStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickToRemoveThisAutoplayItemTooltip() As String
            Get
                Return ResourceManager.GetString("ClickToRemoveThisAutoplayItemTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickToSetAsTheNextOneToPlayTooltip() As String
            Get
                Return ResourceManager.GetString("ClickToSetAsTheNextOneToPlayTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickToStartLogRunningInAutofadeModeOrChangeIntoAutofadeModeItsAlreadyRunningText() As String
            Get
                Return ResourceManager.GetString("ClickToStartLogRunningInAutofadeModeOrChangeIntoAutofadeModeItsAlreadyRunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickToStartLogRunningInLiveModeOrChangeIntoLiveModeItsAlreadyRunningTooltip() As String
            Get
                Return ResourceManager.GetString("ClickToStartLogRunningInLiveModeOrChangeIntoLiveModeItsAlreadyRunningTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickToStartLogRunningOrStopAlreadyRunningText() As String
            Get
                Return ResourceManager.GetString("ClickToStartLogRunningOrStopAlreadyRunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClipFrom0sText() As String
            Get
                Return ResourceManager.GetString("ClipFrom0sText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClipFromStartText() As String
            Get
                Return ResourceManager.GetString("ClipFromStartText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClipFromStartValueText() As String
            Get
                Return ResourceManager.GetString("ClipFromStartValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClipFromValueSecondsTitleText() As String
            Get
                Return ResourceManager.GetString("ClipFromValueSecondsTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClipOfValueText() As String
            Get
                Return ResourceManager.GetString("ClipOfValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClipToEndText() As String
            Get
                Return ResourceManager.GetString("ClipToEndText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClipToEndValueText() As String
            Get
                Return ResourceManager.GetString("ClipToEndValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClockAssignmentInformationForStationCouldNotBeReadFromRemoteStationReasonGivenWasText() As String
            Get
                Return ResourceManager.GetString("ClockAssignmentInformationForStationCouldNotBeReadFromRemoteStationReasonGivenWasText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClockInformationForStationCouldNotBeReadFromRemoteStationReasonGivenWasText() As String
            Get
                Return ResourceManager.GetString("ClockInformationForStationCouldNotBeReadFromRemoteStationReasonGivenWasText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClockModeTooltip() As String
            Get
                Return ResourceManager.GetString("ClockModeTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClocksAndRulesText() As String
            Get
                Return ResourceManager.GetString("ClocksAndRulesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClockText() As String
            Get
                Return ResourceManager.GetString("ClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CloseEjectBehaviourColonText() As String
            Get
                Return ResourceManager.GetString("CloseEjectBehaviourColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CloseMyriadSchedulePromptText() As String
            Get
                Return ResourceManager.GetString("CloseMyriadSchedulePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClosePlayerValueSuccessText() As String
            Get
                Return ResourceManager.GetString("ClosePlayerValueSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CloseStationMenuText() As String
            Get
                Return ResourceManager.GetString("CloseStationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CloseStationWillNotStopAudioPlayingButLogWillStopText() As String
            Get
                Return ResourceManager.GetString("CloseStationWillNotStopAudioPlayingButLogWillStopText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CloseThisWindowTooltip() As String
            Get
                Return ResourceManager.GetString("CloseThisWindowTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CodeCannotBeVerifiedToCompleteEnrollmentForOTPAuthErrorText() As String
            Get
                Return ResourceManager.GetString("CodeCannotBeVerifiedToCompleteEnrollmentForOTPAuthErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CollapseResearchPaneText() As String
            Get
                Return ResourceManager.GetString("CollapseResearchPaneText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColourOptionsColonText() As String
            Get
                Return ResourceManager.GetString("ColourOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColoursColonText() As String
            Get
                Return ResourceManager.GetString("ColoursColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColoursText() As String
            Get
                Return ResourceManager.GetString("ColoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColsColonValueText() As String
            Get
                Return ResourceManager.GetString("ColsColonValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColsValueText() As String
            Get
                Return ResourceManager.GetString("ColsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnPrefixValueText() As String
            Get
                Return ResourceManager.GetString("ColumnPrefixValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnsText() As String
            Get
                Return ResourceManager.GetString("ColumnsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommaLastModifiedColonText() As String
            Get
                Return ResourceManager.GetString("CommaLastModifiedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandColonText() As String
            Get
                Return ResourceManager.GetString("CommandColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandExampleMediaImportFileComment1() As String
            Get
                Return ResourceManager.GetString("CommandExampleMediaImportFileComment1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandExampleMediaImportFileComment3() As String
            Get
                Return ResourceManager.GetString("CommandExampleMediaImportFileComment3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandExampleMediaImportFileComment4() As String
            Get
                Return ResourceManager.GetString("CommandExampleMediaImportFileComment4", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandExamplesText() As String
            Get
                Return ResourceManager.GetString("CommandExamplesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandIndexIfPlayerIndex0ThenLooksForMediaItemAlreadyInAnyPlayerText() As String
            Get
                Return ResourceManager.GetString("CommandIndexIfPlayerIndex0ThenLooksForMediaItemAlreadyInAnyPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandLanguageText() As String
            Get
                Return ResourceManager.GetString("CommandLanguageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandLineValueText() As String
            Get
                Return ResourceManager.GetString("CommandLineValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteBreakDate() As String
            Get
                Return ResourceManager.GetString("CommandNoteBreakDate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteCannotBeUsedInMultiStationModeText() As String
            Get
                Return ResourceManager.GetString("CommandNoteCannotBeUsedInMultiStationModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteCurrentItem1NextToPlay2SoOnText() As String
            Get
                Return ResourceManager.GetString("CommandNoteCurrentItem1NextToPlay2SoOnText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteDateTimeLinks() As String
            Get
                Return ResourceManager.GetString("CommandNoteDateTimeLinks", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteDaysAreNumbered0To6WithSundayBeing0Text() As String
            Get
                Return ResourceManager.GetString("CommandNoteDaysAreNumbered0To6WithSundayBeing0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteFadeDurationMsecNumberMillisecondsText() As String
            Get
                Return ResourceManager.GetString("CommandNoteFadeDurationMsecNumberMillisecondsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteHardwareExampleComment1() As String
            Get
                Return ResourceManager.GetString("CommandNoteHardwareExampleComment1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteHardwareExampleComment2() As String
            Get
                Return ResourceManager.GetString("CommandNoteHardwareExampleComment2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteHookModeMustBeEitherTrueOrFalse() As String
            Get
                Return ResourceManager.GetString("CommandNoteHookModeMustBeEitherTrueOrFalse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteIfPlayerIndex0ThenLooksForMediaItemAlreadyInAnyPlayerFadedurationmsecNumberMillisecondsText() As String
            Get
                Return ResourceManager.GetString("CommandNoteIfPlayerIndex0ThenLooksForMediaItemAlreadyInAnyPlayerFadedurationmsecNumberMillise" & _
                        "condsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteIfPlayerIndex0ThenLooksForMediaItemAlreadyInAnyPlayerOrFirstAvailablePlayerNotFoundText() As String
            Get
                Return ResourceManager.GetString("CommandNoteIfPlayerIndex0ThenLooksForMediaItemAlreadyInAnyPlayerOrFirstAvailablePlayerNotFound" & _
                        "Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteIfStationIdMinusOneThenReturnsNameCurrentlyOpenedStationText() As String
            Get
                Return ResourceManager.GetString("CommandNoteIfStationIdMinusOneThenReturnsNameCurrentlyOpenedStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteIfStationIdSetToMinusOneThenReturnsLocationIdForControllerCurrentlyOpenedStationText() As String
            Get
                Return ResourceManager.GetString("CommandNoteIfStationIdSetToMinusOneThenReturnsLocationIdForControllerCurrentlyOpenedStationText" & _
                        "", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteIfStationIdSetToMinusOneThenReturnsNetworkNameForControllerCurrentlyOpenedStationText() As String
            Get
                Return ResourceManager.GetString("CommandNoteIfStationIdSetToMinusOneThenReturnsNetworkNameForControllerCurrentlyOpenedStationTe" & _
                        "xt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteLogExampleComment1() As String
            Get
                Return ResourceManager.GetString("CommandNoteLogExampleComment1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteLogExampleComment2() As String
            Get
                Return ResourceManager.GetString("CommandNoteLogExampleComment2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteNewPositionValueDependsOnMixer() As String
            Get
                Return ResourceManager.GetString("CommandNoteNewPositionValueDependsOnMixer", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteNewStateShouldBeTrueOrFalse() As String
            Get
                Return ResourceManager.GetString("CommandNoteNewStateShouldBeTrueOrFalse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteOnAirSetNowPlayingPlain() As String
            Get
                Return ResourceManager.GetString("CommandNoteOnAirSetNowPlayingPlain", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteOnAirSetNowPlayingSimple() As String
            Get
                Return ResourceManager.GetString("CommandNoteOnAirSetNowPlayingSimple", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteOnAirSetShowInformation() As String
            Get
                Return ResourceManager.GetString("CommandNoteOnAirSetShowInformation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteOnlyCompatibleWithV6BasedSplitsHostedLocallyText() As String
            Get
                Return ResourceManager.GetString("CommandNoteOnlyCompatibleWithV6BasedSplitsHostedLocallyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteOnlyWorksWhenStationConnectedToEncoder() As String
            Get
                Return ResourceManager.GetString("CommandNoteOnlyWorksWhenStationConnectedToEncoder", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteOnlyWorksWhenStationConnectedToEncoders() As String
            Get
                Return ResourceManager.GetString("CommandNoteOnlyWorksWhenStationConnectedToEncoders", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotePadViewSetAllPlayerDucking() As String
            Get
                Return ResourceManager.GetString("CommandNotePadViewSetAllPlayerDucking", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotePlayerIndexRequired1ToNumberPlayersText() As String
            Get
                Return ResourceManager.GetString("CommandNotePlayerIndexRequired1ToNumberPlayersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteQaeChangeMode() As String
            Get
                Return ResourceManager.GetString("CommandNoteQaeChangeMode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteQaeExampleComment1() As String
            Get
                Return ResourceManager.GetString("CommandNoteQaeExampleComment1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteQaeExampleComment2() As String
            Get
                Return ResourceManager.GetString("CommandNoteQaeExampleComment2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteQaeExampleComment3() As String
            Get
                Return ResourceManager.GetString("CommandNoteQaeExampleComment3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteQaeExampleComment4() As String
            Get
                Return ResourceManager.GetString("CommandNoteQaeExampleComment4", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteQaeExampleComment5() As String
            Get
                Return ResourceManager.GetString("CommandNoteQaeExampleComment5", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteQaeExampleComment6() As String
            Get
                Return ResourceManager.GetString("CommandNoteQaeExampleComment6", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteQaeFadeAllCompletingItems() As String
            Get
                Return ResourceManager.GetString("CommandNoteQaeFadeAllCompletingItems", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteQaeRequestTransferTo() As String
            Get
                Return ResourceManager.GetString("CommandNoteQaeRequestTransferTo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRecorderExampleComment1() As String
            Get
                Return ResourceManager.GetString("CommandNoteRecorderExampleComment1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRecorderExampleComment2() As String
            Get
                Return ResourceManager.GetString("CommandNoteRecorderExampleComment2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRecorderExampleComment3() As String
            Get
                Return ResourceManager.GetString("CommandNoteRecorderExampleComment3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRecorderIndexRequired1ToNumberRecordersText() As String
            Get
                Return ResourceManager.GetString("CommandNoteRecorderIndexRequired1ToNumberRecordersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRemoteExampleComment1() As String
            Get
                Return ResourceManager.GetString("CommandNoteRemoteExampleComment1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRemoteExampleComment2() As String
            Get
                Return ResourceManager.GetString("CommandNoteRemoteExampleComment2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRemoteExampleComment3() As String
            Get
                Return ResourceManager.GetString("CommandNoteRemoteExampleComment3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRemoteExampleComment4() As String
            Get
                Return ResourceManager.GetString("CommandNoteRemoteExampleComment4", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRemoteExampleComment5() As String
            Get
                Return ResourceManager.GetString("CommandNoteRemoteExampleComment5", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRemoteExampleComment6() As String
            Get
                Return ResourceManager.GetString("CommandNoteRemoteExampleComment6", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRemoteExampleComment7() As String
            Get
                Return ResourceManager.GetString("CommandNoteRemoteExampleComment7", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRemoteExampleFile() As String
            Get
                Return ResourceManager.GetString("CommandNoteRemoteExampleFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRemoteExampleNewsFile() As String
            Get
                Return ResourceManager.GetString("CommandNoteRemoteExampleNewsFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteRemoteExampleNewsLink() As String
            Get
                Return ResourceManager.GetString("CommandNoteRemoteExampleNewsLink", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteReturnsMinusOneIfNoStationOpen() As String
            Get
                Return ResourceManager.GetString("CommandNoteReturnsMinusOneIfNoStationOpen", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteReturnValueDependsOnMixer() As String
            Get
                Return ResourceManager.GetString("CommandNoteReturnValueDependsOnMixer", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteReturnValueTrueOrFalse() As String
            Get
                Return ResourceManager.GetString("CommandNoteReturnValueTrueOrFalse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesAiCreateAiVoiceLinkMediaItem() As String
            Get
                Return ResourceManager.GetString("CommandNotesAiCreateAiVoiceLinkMediaItem", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesAiGetAvailableVoices() As String
            Get
                Return ResourceManager.GetString("CommandNotesAiGetAvailableVoices", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesAiGetDefaultVoiceInformation() As String
            Get
                Return ResourceManager.GetString("CommandNotesAiGetDefaultVoiceInformation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesCommandsWait() As String
            Get
                Return ResourceManager.GetString("CommandNotesCommandsWait", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesExternalOpen() As String
            Get
                Return ResourceManager.GetString("CommandNotesExternalOpen", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesExternalOpenWithStyle() As String
            Get
                Return ResourceManager.GetString("CommandNotesExternalOpenWithStyle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesFavouritePlayItem() As String
            Get
                Return ResourceManager.GetString("CommandNotesFavouritePlayItem", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesIfPlayerIndexZeroThenFirstAvailablePlayerUsedText() As String
            Get
                Return ResourceManager.GetString("CommandNotesIfPlayerIndexZeroThenFirstAvailablePlayerUsedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesLogAutoSchedule() As String
            Get
                Return ResourceManager.GetString("CommandNotesLogAutoSchedule", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesLogCopyHour() As String
            Get
                Return ResourceManager.GetString("CommandNotesLogCopyHour", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesLogSetAllItemsChainType() As String
            Get
                Return ResourceManager.GetString("CommandNotesLogSetAllItemsChainType", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesLogViewItemChangeEnding() As String
            Get
                Return ResourceManager.GetString("CommandNotesLogViewItemChangeEnding", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesLogViewJumpToNearestHour() As String
            Get
                Return ResourceManager.GetString("CommandNotesLogViewJumpToNearestHour", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesLogViewJumpToTime() As String
            Get
                Return ResourceManager.GetString("CommandNotesLogViewJumpToTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesLoopModeMustBeEitherTrueOrFalse() As String
            Get
                Return ResourceManager.GetString("CommandNotesLoopModeMustBeEitherTrueOrFalse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesMediaWriteFirstNote() As String
            Get
                Return ResourceManager.GetString("CommandNotesMediaWriteFirstNote", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesNoteTypeMustBeOneOf0Text() As String
            Get
                Return ResourceManager.GetString("CommandNotesNoteTypeMustBeOneOf0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesOnlyWhenUserLoggedIn() As String
            Get
                Return ResourceManager.GetString("CommandNotesOnlyWhenUserLoggedIn", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesPadViewClear() As String
            Get
                Return ResourceManager.GetString("CommandNotesPadViewClear", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesRewriteScriptWithGpt() As String
            Get
                Return ResourceManager.GetString("CommandNotesRewriteScriptWithGpt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNotesStationIdNotUsed() As String
            Get
                Return ResourceManager.GetString("CommandNotesStationIdNotUsed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteStartModeMustBeOneOfColonText() As String
            Get
                Return ResourceManager.GetString("CommandNoteStartModeMustBeOneOfColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteStringsCanBeUrlEncoded() As String
            Get
                Return ResourceManager.GetString("CommandNoteStringsCanBeUrlEncoded", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteStringsCanBeUrlEncodedBroadlySameAsSendTcpMessage() As String
            Get
                Return ResourceManager.GetString("CommandNoteStringsCanBeUrlEncodedBroadlySameAsSendTcpMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteSystemTriggerCustomNotification() As String
            Get
                Return ResourceManager.GetString("CommandNoteSystemTriggerCustomNotification", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteUrlCanBeEncodedToEnableSendingSpecialCharacters() As String
            Get
                Return ResourceManager.GetString("CommandNoteUrlCanBeEncodedToEnableSendingSpecialCharacters", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteUrlMustStartWithEitherHttpOrHttpsYouCanJustLeaveUsernamePasswordFieldsEmptyText() As String
            Get
                Return ResourceManager.GetString("CommandNoteUrlMustStartWithEitherHttpOrHttpsYouCanJustLeaveUsernamePasswordFieldsEmptyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandNoteValidStatusResponsesAre0Text() As String
            Get
                Return ResourceManager.GetString("CommandNoteValidStatusResponsesAre0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandToExecuteWhenLineClearedColonText() As String
            Get
                Return ResourceManager.GetString("CommandToExecuteWhenLineClearedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandToExecuteWhenLineSetColonText() As String
            Get
                Return ResourceManager.GetString("CommandToExecuteWhenLineSetColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommaOriginalFileColonText() As String
            Get
                Return ResourceManager.GetString("CommaOriginalFileColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommunicatingWithMyriadPublicDataServiceText() As String
            Get
                Return ResourceManager.GetString("CommunicatingWithMyriadPublicDataServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompressAudioByColonText() As String
            Get
                Return ResourceManager.GetString("CompressAudioByColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompressingEllipsisText() As String
            Get
                Return ResourceManager.GetString("CompressingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompressingToOpusEllipsisText() As String
            Get
                Return ResourceManager.GetString("CompressingToOpusEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompressionThresholdColonText() As String
            Get
                Return ResourceManager.GetString("CompressionThresholdColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConfigurationTemplateFileAlreadyExistsText() As String
            Get
                Return ResourceManager.GetString("ConfigurationTemplateFileAlreadyExistsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConfigurationTemplateFileNotFoundText() As String
            Get
                Return ResourceManager.GetString("ConfigurationTemplateFileNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConfigureAutomaticShufflesKicksScheduleProOnlyText() As String
            Get
                Return ResourceManager.GetString("ConfigureAutomaticShufflesKicksScheduleProOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConfigureAutomaticShufflesKicksText() As String
            Get
                Return ResourceManager.GetString("ConfigureAutomaticShufflesKicksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectedTo0Text() As String
            Get
                Return ResourceManager.GetString("ConnectedTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectedToColonText() As String
            Get
                Return ResourceManager.GetString("ConnectedToColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingApplicationHasNotReportedItsApplicationTypeText() As String
            Get
                Return ResourceManager.GetString("ConnectingApplicationHasNotReportedItsApplicationTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToCalrecConsole0Text() As String
            Get
                Return ResourceManager.GetString("ConnectingToCalrecConsole0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToConsoleToReadChannelsListText() As String
            Get
                Return ResourceManager.GetString("ConnectingToConsoleToReadChannelsListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToDatabaseOnAirComputerText() As String
            Get
                Return ResourceManager.GetString("ConnectingToDatabaseOnAirComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToDhdConsole0Text() As String
            Get
                Return ResourceManager.GetString("ConnectingToDhdConsole0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToDrauronConsoleToReadChannelsListText() As String
            Get
                Return ResourceManager.GetString("ConnectingToDrauronConsoleToReadChannelsListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToDRAuronMixer0Text() As String
            Get
                Return ResourceManager.GetString("ConnectingToDRAuronMixer0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToHardwareLine0BecauseDeviceConnection1NotConfiguredText() As String
            Get
                Return ResourceManager.GetString("ConnectingToHardwareLine0BecauseDeviceConnection1NotConfiguredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToHardwareServer0Device1Text() As String
            Get
                Return ResourceManager.GetString("ConnectingToHardwareServer0Device1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToOnairMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("ConnectingToOnairMyriadPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToRemoteDatabaseEllipsisText() As String
            Get
                Return ResourceManager.GetString("ConnectingToRemoteDatabaseEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToRemoteDatabaseViaValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("ConnectingToRemoteDatabaseViaValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToStationValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("ConnectingToStationValueEllipsisText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
