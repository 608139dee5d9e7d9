Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property AreYouSureYouWantToCloseCurrentStationToOpenNewOneThisWillNotStopAudioPlayingLogWillNotContinueToPlayRunningText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCloseCurrentStationToOpenNewOneThisWillNotStopAudioPlayin" & _
                        "gLogWillNotContinueToPlayRunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToCloseThisStationThisWillNotStopAudioPlayingLogNotWillContinueToPlayRunningText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCloseThisStationThisWillNotStopAudioPlayingLogNotWillCont" & _
                        "inueToPlayRunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToCloseThisWillNotStopAudioPlayingLogNotWillContinueToPlayRunningText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCloseThisWillNotStopAudioPlayingLogNotWillContinueToPlayRu" & _
                        "nningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDelete0SelectedMediaItemsText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDelete0SelectedMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeleteAll0ItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteAll0ItemsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeleteArtistGroup0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteArtistGroup0QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeleteItem01QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteItem01QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeleteItem01Text() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteItem01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeletePacket0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeletePacket0QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeletePlaylist0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeletePlaylist0QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeletePreset0Text() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeletePreset0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeleteSelectedArtistSQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteSelectedArtistSQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeleteSelectedItemTitlesQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteSelectedItemTitlesQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeleteThese0ItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteThese0ItemsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeleteThese0ItemsThisWillDeleteAllItemsNotJustDuplicatesText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteThese0ItemsThisWillDeleteAllItemsNotJustDuplicatesT" & _
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeleteThisItem0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteThisItem0QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeleteThisLayout0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteThisLayout0QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDownloadItemsToYourLocalMediawallImportantAttributesCategoryTagsEtcWillOnlyBeDownloadedTheyMatchViaAttrbuteMappingText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDownloadItemsToYourLocalMediawallImportantAttributesCatego" & _
                        "ryTagsEtcWillOnlyBeDownloadedTheyMatchViaAttrbuteMappingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToImportSelectedInfoFromAdvertManagerToMediaItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportSelectedInfoFromAdvertManagerToMediaItemsQuestionTex" & _
                        "t", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToImportSelectedInfoFromAutotrackTo0MediaItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportSelectedInfoFromAutotrackTo0MediaItemsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToMergeAllOtherSelectedArtistsIntoDisusedArtistsWillThenBeAutomaticallyRemovedQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToMergeAllOtherSelectedArtistsIntoDisusedArtistsWillThenBeAut" & _
                        "omaticallyRemovedQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToMergeAllOtherSelectedItemtitlesIntoThisDisusedTitlesWillBeRemovedFromDatabaseQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToMergeAllOtherSelectedItemtitlesIntoThisDisusedTitlesWillBeR" & _
                        "emovedFromDatabaseQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToOverwrite0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToOverwrite0QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToOverwrite0Text() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToOverwrite0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToPermanentlyDeleteHourFromLogQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToPermanentlyDeleteHourFromLogQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRemove0FromArtistGroup1Text() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemove0FromArtistGroup1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRemove0SelectedAttributeMappingsQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemove0SelectedAttributeMappingsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRemove0SelectedAttributesQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemove0SelectedAttributesQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRemove0SelectedItemSFromListQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemove0SelectedItemSFromListQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRemoveAllArtistsNotInUseNotInArtistGroupQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveAllArtistsNotInUseNotInArtistGroupQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRemoveAllItemTitlesThatAreNotInUseOnMediaItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveAllItemTitlesThatAreNotInUseOnMediaItemsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRemoveItem0FromThisPacketReturnToCategoryDeckToScheduleNormallyQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveItem0FromThisPacketReturnToCategoryDeckToScheduleNorm" & _
                        "allyQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRemoveJumpButton0Text() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveJumpButton0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRemoveThisJumpButtonQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveThisJumpButtonQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRemoveTileQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveTileQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRenameThisLayoutFile0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRenameThisLayoutFile0QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToReplaceAudioFor0WithAudioFrom1QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToReplaceAudioFor0WithAudioFrom1QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToResetCurrentTotalPlayCountFor0BackToZeroThisNumberUsedByPlayCountBasedFutureMovesToDetermineWhenTheyShouldTriggerText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToResetCurrentTotalPlayCountFor0BackToZeroThisNumberUsedByPl" & _
                        "ayCountBasedFutureMovesToDetermineWhenTheyShouldTriggerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRestartConnectionToAnyXKeysDevicesQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRestartConnectionToAnyXKeysDevicesQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRestoreArtistGroup0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRestoreArtistGroup0QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToSaveChangesToLayoutCannotBeUndoneText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToSaveChangesToLayoutCannotBeUndoneText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToShuffle0DeckQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToShuffle0DeckQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToSquashContentsOf0DeckChecksContentsQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToSquashContentsOf0DeckChecksContentsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToStartNewListQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToStartNewListQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToStopEncoderQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToStopEncoderQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToTransferLogPlaybackTo0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToTransferLogPlaybackTo0QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToUpdateTheseArtistsToTitleCaseWithExampleQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToUpdateTheseArtistsToTitleCaseWithExampleQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToUpdateTheseTitlesToTitleCaseYouShouldNotRunThisOnAnyTitlesThatMayRequireSeparateCapitalisationForExample3AmText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToUpdateTheseTitlesToTitleCaseYouShouldNotRunThisOnAnyTitles" & _
                        "ThatMayRequireSeparateCapitalisationForExample3AmText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Artist0AlreadyInThisArtistGroupText() As String
            Get
                Return ResourceManager.GetString("Artist0AlreadyInThisArtistGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Artist0CouldNotBeUpdated1Text() As String
            Get
                Return ResourceManager.GetString("Artist0CouldNotBeUpdated1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Artist0NotCurrentlyInDatabaseDoYouWantThemToBeAddedNowQuestionText() As String
            Get
                Return ResourceManager.GetString("Artist0NotCurrentlyInDatabaseDoYouWantThemToBeAddedNowQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Artist3ColonText() As String
            Get
                Return ResourceManager.GetString("Artist3ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistGroup0DoesNotCurrentlyExistDoYouWantToBeCreatedQuestionText() As String
            Get
                Return ResourceManager.GetString("ArtistGroup0DoesNotCurrentlyExistDoYouWantToBeCreatedQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistGroupColonText() As String
            Get
                Return ResourceManager.GetString("ArtistGroupColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistGroupNameText() As String
            Get
                Return ResourceManager.GetString("ArtistGroupNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistHistoryText() As String
            Get
                Return ResourceManager.GetString("ArtistHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistNameColonText() As String
            Get
                Return ResourceManager.GetString("ArtistNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistNamesForMediaItemsHaveBeenSplitOriginalArtistInfoHasBeenMovedToDisplayByField112Item3FailedToSaveText() As String
            Get
                Return ResourceManager.GetString("ArtistNamesForMediaItemsHaveBeenSplitOriginalArtistInfoHasBeenMovedToDisplayB" & _
                        "yField112Item3FailedToSaveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistNamesForMediaItemsHaveBeenSplitOriginalArtistInfoHasBeenMovedToDisplayByFieldText() As String
            Get
                Return ResourceManager.GetString("ArtistNamesForMediaItemsHaveBeenSplitOriginalArtistInfoHasBeenMovedToDisplayB" & _
                        "yFieldText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistOrArtistsText() As String
            Get
                Return ResourceManager.GetString("ArtistOrArtistsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistsHaveBeenMergedMediaItemSWereUpdatedText() As String
            Get
                Return ResourceManager.GetString("ArtistsHaveBeenMergedMediaItemSWereUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistsHaveBeenTitleCased0ArtistsWereUpdatedText() As String
            Get
                Return ResourceManager.GetString("ArtistsHaveBeenTitleCased0ArtistsWereUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistsInGroupText() As String
            Get
                Return ResourceManager.GetString("ArtistsInGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistsInSongsText() As String
            Get
                Return ResourceManager.GetString("ArtistsInSongsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistsInUseText() As String
            Get
                Return ResourceManager.GetString("ArtistsInUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistsNotInUseText() As String
            Get
                Return ResourceManager.GetString("ArtistsNotInUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistsOnePerLineParenthesesWatermarkText() As String
            Get
                Return ResourceManager.GetString("ArtistsOnePerLineParenthesesWatermarkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistValueText() As String
            Get
                Return ResourceManager.GetString("ArtistValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AskedToImportValueFilesStartingAtMediaIdSomeAlreadyInUseOverwritePromptText() As String
            Get
                Return ResourceManager.GetString("AskedToImportValueFilesStartingAtMediaIdSomeAlreadyInUseOverwritePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AskUserWhichStationToOpenWhenOpeningDatabaseText() As String
            Get
                Return ResourceManager.GetString("AskUserWhichStationToOpenWhenOpeningDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AssignmentTypeColonText() As String
            Get
                Return ResourceManager.GetString("AssignmentTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AtEndItemLogPlaybackWillAutomaticallyStartNextItemText() As String
            Get
                Return ResourceManager.GetString("AtEndItemLogPlaybackWillAutomaticallyStartNextItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AtEndItemLogPlaybackWillStopText() As String
            Get
                Return ResourceManager.GetString("AtEndItemLogPlaybackWillStopText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AttemptingToValueText() As String
            Get
                Return ResourceManager.GetString("AttemptingToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AttributeColonText() As String
            Get
                Return ResourceManager.GetString("AttributeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AttributeHistoryText() As String
            Get
                Return ResourceManager.GetString("AttributeHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AttributesToAddDuringImportCanOverrideMatchesAboveColonText() As String
            Get
                Return ResourceManager.GetString("AttributesToAddDuringImportCanOverrideMatchesAboveColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AttributeText() As String
            Get
                Return ResourceManager.GetString("AttributeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AttributeValueCouldNotBeWrittenToTheDatabaseText() As String
            Get
                Return ResourceManager.GetString("AttributeValueCouldNotBeWrittenToTheDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudiblyCompressTheAudioTooltip() As String
            Get
                Return ResourceManager.GetString("AudiblyCompressTheAudioTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioBeCompletelyErasedInfoLostContinuePromptText() As String
            Get
                Return ResourceManager.GetString("AudioBeCompletelyErasedInfoLostContinuePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioDetailsText() As String
            Get
                Return ResourceManager.GetString("AudioDetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioDurationColonText() As String
            Get
                Return ResourceManager.GetString("AudioDurationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioEditorChosenNotFoundEditorHasBeenFoundUseItPromptText() As String
            Get
                Return ResourceManager.GetString("AudioEditorChosenNotFoundEditorHasBeenFoundUseItPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioFileCouldNotBeOpenedCorruptOrUnsupportedText() As String
            Get
                Return ResourceManager.GetString("AudioFileCouldNotBeOpenedCorruptOrUnsupportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioFormatCouldNotBeReadFromFileText() As String
            Get
                Return ResourceManager.GetString("AudioFormatCouldNotBeReadFromFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioformatFieldCannotBeModifiedText() As String
            Get
                Return ResourceManager.GetString("AudioformatFieldCannotBeModifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioFormatSettingsBulletText() As String
            Get
                Return ResourceManager.GetString("AudioFormatSettingsBulletText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioForMediaItemWasSuccessfullyReplacedText() As String
            Get
                Return ResourceManager.GetString("AudioForMediaItemWasSuccessfullyReplacedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioForThisItemlBeErasedAndReplacedContinuePromptText() As String
            Get
                Return ResourceManager.GetString("AudioForThisItemlBeErasedAndReplacedContinuePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioInputMonitorText() As String
            Get
                Return ResourceManager.GetString("AudioInputMonitorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioScannedLevelInfoUpdatedButNoMediaRangeNoNormAppliedText() As String
            Get
                Return ResourceManager.GetString("AudioScannedLevelInfoUpdatedButNoMediaRangeNoNormAppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioStreamText() As String
            Get
                Return ResourceManager.GetString("AudioStreamText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AuthenticationNotAllowedUseRESLoginMethodCallText() As String
            Get
                Return ResourceManager.GetString("AuthenticationNotAllowedUseRESLoginMethodCallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoAssignAnyMissingExternalReferencesText() As String
            Get
                Return ResourceManager.GetString("AutoAssignAnyMissingExternalReferencesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoDetectingVoiceDurationEllipsisText() As String
            Get
                Return ResourceManager.GetString("AutoDetectingVoiceDurationEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoDetectText() As String
            Get
                Return ResourceManager.GetString("AutoDetectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoExtroText() As String
            Get
                Return ResourceManager.GetString("AutoExtroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutofadeMenuText() As String
            Get
                Return ResourceManager.GetString("AutofadeMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoFadeMenuText2() As String
            Get
                Return ResourceManager.GetString("AutoFadeMenuText2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutofillingLogWith0UpTo1Text() As String
            Get
                Return ResourceManager.GetString("AutofillingLogWith0UpTo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyAllowConnectionsThisComputerLocationEnabledForSmarttransferOrRemoteControlText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyAllowConnectionsThisComputerLocationEnabledForSmarttransferOrRemo" & _
                        "teControlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyCloseStationLogNotRunningWhenUserLogsOutMyriadText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyCloseStationLogNotRunningWhenUserLogsOutMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyDetectMatchingAttributesAddAsMappingsText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyDetectMatchingAttributesAddAsMappingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyEjectSongsFromPlayersWhenTheyFinishText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyEjectSongsFromPlayersWhenTheyFinishText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyJumpHomeAfterColonText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyJumpHomeAfterColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyJumpToMostRecentRecordingMenuText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyJumpToMostRecentRecordingMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallySetExtroMarkAtEndRecordingText() As String
            Get
                Return ResourceManager.GetString("AutomaticallySetExtroMarkAtEndRecordingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyShowHighlitItemInSmartinfoText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyShowHighlitItemInSmartinfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyStartNextItemMenuText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyStartNextItemMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyStartPlayingBackAfterAdjustingSegueTooltip() As String
            Get
                Return ResourceManager.GetString("AutomaticallyStartPlayingBackAfterAdjustingSegueTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyStartPlayingPreviewedMediaItemsText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyStartPlayingPreviewedMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyUpdatesNameSelectedArtistsSettingFirstLetterEachWordToUpperCaseText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyUpdatesNameSelectedArtistsSettingFirstLetterEachWordToUpperCaseTe" & _
                        "xt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyUpdatesNameSelectedTitleSettingFirstLetterEachWordToUpperCaseText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyUpdatesNameSelectedTitleSettingFirstLetterEachWordToUpperCaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticLogRestartText() As String
            Get
                Return ResourceManager.GetString("AutomaticLogRestartText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomationMenuText() As String
            Get
                Return ResourceManager.GetString("AutomationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoModeText() As String
            Get
                Return ResourceManager.GetString("AutoModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoPlayAfterAdjustingSegueItemsPositionText() As String
            Get
                Return ResourceManager.GetString("AutoPlayAfterAdjustingSegueItemsPositionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoplayColonText() As String
            Get
                Return ResourceManager.GetString("AutoplayColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoplayerManagementMenuText() As String
            Get
                Return ResourceManager.GetString("AutoplayerManagementMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoplayerPlayerText() As String
            Get
                Return ResourceManager.GetString("AutoplayerPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoplayerviewText() As String
            Get
                Return ResourceManager.GetString("AutoplayerviewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoProcessingEllipsisText() As String
            Get
                Return ResourceManager.GetString("AutoProcessingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoProcessSettingsText() As String
            Get
                Return ResourceManager.GetString("AutoProcessSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoScheduleCancellingEllipsisText() As String
            Get
                Return ResourceManager.GetString("AutoScheduleCancellingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoScheduleValueHoursText() As String
            Get
                Return ResourceManager.GetString("AutoScheduleValueHoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoschedulingLogsAboutToBeginClickToCancelText() As String
            Get
                Return ResourceManager.GetString("AutoschedulingLogsAboutToBeginClickToCancelText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoschedulingLogsAboutToBeginClickToSeeProgressText() As String
            Get
                Return ResourceManager.GetString("AutoschedulingLogsAboutToBeginClickToSeeProgressText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoSelectMainWindowTabsWhenDragAnItemOverTabHeaderText() As String
            Get
                Return ResourceManager.GetString("AutoSelectMainWindowTabsWhenDragAnItemOverTabHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoStartRecordingWhenLevelAboveColonTooltip() As String
            Get
                Return ResourceManager.GetString("AutoStartRecordingWhenLevelAboveColonTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoTailEllipsisText() As String
            Get
                Return ResourceManager.GetString("AutoTailEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoText() As String
            Get
                Return ResourceManager.GetString("AutoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoTopEllipsisText() As String
            Get
                Return ResourceManager.GetString("AutoTopEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutotrackV4SeText() As String
            Get
                Return ResourceManager.GetString("AutotrackV4SeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutotrimmingFadeToTimeText() As String
            Get
                Return ResourceManager.GetString("AutotrimmingFadeToTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutotrimmingStretchShrinkAmpFadeToTimeText() As String
            Get
                Return ResourceManager.GetString("AutotrimmingStretchShrinkAmpFadeToTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutotrimmingStretchShrinkToTimeText() As String
            Get
                Return ResourceManager.GetString("AutotrimmingStretchShrinkToTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AvailableDatabasesColonText() As String
            Get
                Return ResourceManager.GetString("AvailableDatabasesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AvailableLayoutsMenuText() As String
            Get
                Return ResourceManager.GetString("AvailableLayoutsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AvailablePacketsText() As String
            Get
                Return ResourceManager.GetString("AvailablePacketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AvailableScriptsColonText() As String
            Get
                Return ResourceManager.GetString("AvailableScriptsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AvailableScriptsMenuText() As String
            Get
                Return ResourceManager.GetString("AvailableScriptsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AvailableScriptsText() As String
            Get
                Return ResourceManager.GetString("AvailableScriptsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AvailableStationsAreValueText() As String
            Get
                Return ResourceManager.GetString("AvailableStationsAreValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AvgPerHourText() As String
            Get
                Return ResourceManager.GetString("AvgPerHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AvgPlaysPerWeekText() As String
            Get
                Return ResourceManager.GetString("AvgPlaysPerWeekText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AvgTestText() As String
            Get
                Return ResourceManager.GetString("AvgTestText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AzurePlayoutSettingsDoesNotContainValidDataErrorText() As String
            Get
                Return ResourceManager.GetString("AzurePlayoutSettingsDoesNotContainValidDataErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackgroundColourText() As String
            Get
                Return ResourceManager.GetString("BackgroundColourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BasedOnNormalisationTarget0SuggestedAdjustmentWouldBe1DbThisWouldLeadToDistortionSoHasBeenLimitedTo2DbText() As String
            Get
                Return ResourceManager.GetString("BasedOnNormalisationTarget0SuggestedAdjustmentWouldBe1DbThisWouldLeadToDistorti" & _
                        "onSoHasBeenLimitedTo2DbText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BasedOnWCColonText() As String
            Get
                Return ResourceManager.GetString("BasedOnWCColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BasicAdvertDetailsColonText() As String
            Get
                Return ResourceManager.GetString("BasicAdvertDetailsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BasicDisplayOptionsColonText() As String
            Get
                Return ResourceManager.GetString("BasicDisplayOptionsColonText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
