Namespace My.Resources

    Partial Public Class DatabaseResources

        Public Shared ReadOnly Property YouCanAddStationEnablerCodeInDatabaseSettingsDoYouWantToDoThisNowQuestionText() As String
            Get
                Return ResourceManager.GetString("YouCanAddStationEnablerCodeInDatabaseSettingsDoYouWantToDoThisNowQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanAddStationEnablerCodeInDatabaseSettingsWindowOnStationsTabText() As String
            Get
                Return ResourceManager.GetString("YouCanAddStationEnablerCodeInDatabaseSettingsWindowOnStationsTabText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanCreateAdditionalPresetsViaScheduleLogWindowText() As String
            Get
                Return ResourceManager.GetString("YouCanCreateAdditionalPresetsViaScheduleLogWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanEnterYourLicenseDetailsHereOrContinueWithAnEvaluationLicenseText() As String
            Get
                Return ResourceManager.GetString("YouCanEnterYourLicenseDetailsHereOrContinueWithAnEvaluationLicenseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotAddAnyMoreAttributesToAddToItemText() As String
            Get
                Return ResourceManager.GetString("YouCannotAddAnyMoreAttributesToAddToItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotAddAnyMoreAttributesToRemoveFromItemText() As String
            Get
                Return ResourceManager.GetString("YouCannotAddAnyMoreAttributesToRemoveFromItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotAlter0BecauseCurrentlyPlayingText() As String
            Get
                Return ResourceManager.GetString("YouCannotAlter0BecauseCurrentlyPlayingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotAlter0BecauseLockedText() As String
            Get
                Return ResourceManager.GetString("YouCannotAlter0BecauseLockedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotAlterThisItemBecauseLockedText() As String
            Get
                Return ResourceManager.GetString("YouCannotAlterThisItemBecauseLockedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotCloseStationBecauseLogRunningChangeToStandbyThenTryAgainText() As String
            Get
                Return ResourceManager.GetString("YouCannotCloseStationBecauseLogRunningChangeToStandbyThenTryAgainText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotCopyFromThisStationToItselfText() As String
            Get
                Return ResourceManager.GetString("YouCannotCopyFromThisStationToItselfText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotCopyMediaItemOntoItselfText() As String
            Get
                Return ResourceManager.GetString("YouCannotCopyMediaItemOntoItselfText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotEditClockAssignmentsHereBecauseThisStationIsAChildYouWillNeedToChangeToThatStationToEditClockAssignmentsText() As String
            Get
                Return ResourceManager.GetString("YouCannotEditClockAssignmentsHereBecauseThisStationIsAChildYouWillNeedToChangeToThatS" &
                        "tationToEditClockAssignmentsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotEditSettingsForThisStationBecauseItsAChildStationSoSharessSettingsNeedToEditSettingsForThatStationInsteadText() As String
            Get
                Return ResourceManager.GetString("YouCannotEditSettingsForThisStationBecauseItsAChildStationSoSharessSettingsNeedToEdit" &
                        "SettingsForThatStationInsteadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotHaveOverlappingMediaIdRangesText() As String
            Get
                Return ResourceManager.GetString("YouCannotHaveOverlappingMediaIdRangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotInsertBefore0BecauseMyriadHasLockedForPlaybackText() As String
            Get
                Return ResourceManager.GetString("YouCannotInsertBefore0BecauseMyriadHasLockedForPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotInsertBeforeThisItemBecauseMyriadHasLockedForPlaybackText() As String
            Get
                Return ResourceManager.GetString("YouCannotInsertBeforeThisItemBecauseMyriadHasLockedForPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotMoveMediaItemOntoItselfText() As String
            Get
                Return ResourceManager.GetString("YouCannotMoveMediaItemOntoItselfText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotOpenDeletedItemsYouNeedToRestoreThemFirstOrCreateCopyThemText() As String
            Get
                Return ResourceManager.GetString("YouCannotOpenDeletedItemsYouNeedToRestoreThemFirstOrCreateCopyThemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotRemove0123FromDatabaseBecauseCurrentlyInUseByItemsText() As String
            Get
                Return ResourceManager.GetString("YouCannotRemove0123FromDatabaseBecauseCurrentlyInUseByItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotRemoveHourStartsFromLogText() As String
            Get
                Return ResourceManager.GetString("YouCannotRemoveHourStartsFromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotRemoveLastRangeText() As String
            Get
                Return ResourceManager.GetString("YouCannotRemoveLastRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotResetDatesForDefaultItemText() As String
            Get
                Return ResourceManager.GetString("YouCannotResetDatesForDefaultItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSelectAnyItemsThatAreMarkedAsNotCompatibleText() As String
            Get
                Return ResourceManager.GetString("YouCannotSelectAnyItemsThatAreMarkedAsNotCompatibleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetDatesForDefaultItemText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetDatesForDefaultItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetThisStationsIdToBeSameAsItsParentText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetThisStationsIdToBeSameAsItsParentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSoftDeleteVoiceLinksText() As String
            Get
                Return ResourceManager.GetString("YouCannotSoftDeleteVoiceLinksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSoftDeleteVoiceTracksText() As String
            Get
                Return ResourceManager.GetString("YouCannotSoftDeleteVoiceTracksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotUseValueAsParentStationBecauseHasParentStationSetText() As String
            Get
                Return ResourceManager.GetString("YouCannotUseValueAsParentStationBecauseHasParentStationSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlyAddAMaximumOf1ItemsPerStationText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlyAddAMaximumOf1ItemsPerStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlyAddAMaximumOf2CategoriesPerStationText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlyAddAMaximumOf2CategoriesPerStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlySetAMaximumOf2CategoriesPerStationText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlySetAMaximumOf2CategoriesPerStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOptionallySearchMyriadDatabaseForExistingItemsWithSameTitleArtistColonText() As String
            Get
                Return ResourceManager.GetString("YouCanOptionallySearchMyriadDatabaseForExistingItemsWithSameTitleArtistColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveAnyEmptyMediaItemsInYourPersonalArea0To1Text() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveAnyEmptyMediaItemsInYourPersonalArea0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveCorrectAccessRightsToCreateAnyNewMediaItemsInYourPersonalArea0To1Text() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveCorrectAccessRightsToCreateAnyNewMediaItemsInYourPersonalArea0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveCorrectPermissionsToEditMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveCorrectPermissionsToEditMediaItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHavePermissionsToWriteToMediaId0Text() As String
            Get
                Return ResourceManager.GetString("YouDoNotHavePermissionsToWriteToMediaId0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHavePermissionToEditLogHourInDatabase1Text() As String
            Get
                Return ResourceManager.GetString("YouDoNotHavePermissionToEditLogHourInDatabase1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHavePermissionToEditLogText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHavePermissionToEditLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDontHaveCorrectPermissionsToEditDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("YouDontHaveCorrectPermissionsToEditDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDontHaveCorrectPermissionsToEditMediaItemsSchedulingInformationSoCannotDeleteFutureMovesText() As String
            Get
                Return ResourceManager.GetString("YouDontHaveCorrectPermissionsToEditMediaItemsSchedulingInformationSoCannotDeleteFuture" &
                        "MovesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDontHaveCorrectPermissionsToEditMediaItemsSchedulingInformationSoCannotSetFutureMovesText() As String
            Get
                Return ResourceManager.GetString("YouDontHaveCorrectPermissionsToEditMediaItemsSchedulingInformationSoCannotSetFutureMove" &
                        "sText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDontHaveCorrectPermissionsToEditMediaItemsSchedulingInformationSoCannotUpdateFutureMovesText() As String
            Get
                Return ResourceManager.GetString("YouDontHaveCorrectPermissionsToEditMediaItemsSchedulingInformationSoCannotUpdateFuture" &
                        "MovesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDontHaveCorrectPermissionsToRefreshLogRemotelyText() As String
            Get
                Return ResourceManager.GetString("YouDontHaveCorrectPermissionsToRefreshLogRemotelyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouEitherNeedToAssignSomeClocksIntoClockAssignmentWindowOrEnableLogImportInDatabaseSettingsBeforeCanScheduleText() As String
            Get
                Return ResourceManager.GetString("YouEitherNeedToAssignSomeClocksIntoClockAssignmentWindowOrEnableLogImportInDatabaseSet" &
                        "tingsBeforeCanScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveMadeChangesToClockAreYouSureYouWantToCancelLoseTheseChangesQuestionText() As String
            Get
                Return ResourceManager.GetString("YouHaveMadeChangesToClockAreYouSureYouWantToCancelLoseTheseChangesQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveNotAssignedAnythingToAnyHoursAreYouSureYouWantToSaveThisEmptyAssignmentSet() As String
            Get
                Return ResourceManager.GetString("YouHaveNotAssignedAnythingToAnyHoursAreYouSureYouWantToSaveThisEmptyAssignmentSet", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveNotEnteredAnApiKeyForHereComInStationSettingsText() As String
            Get
                Return ResourceManager.GetString("YouHaveNotEnteredAnApiKeyForHereComInStationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveNotEnteredAStartMediaIdWarningText() As String
            Get
                Return ResourceManager.GetString("YouHaveNotEnteredAStartMediaIdWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveNotSelectedAnyLinkCategoriesToUseText() As String
            Get
                Return ResourceManager.GetString("YouHaveNotSelectedAnyLinkCategoriesToUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveSelectedToAddValueWithNoTextText() As String
            Get
                Return ResourceManager.GetString("YouHaveSelectedToAddValueWithNoTextText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveTurnedOnOptionForEachStationToHaveOwnCategoryTagsYouWantExistingAttributeNamesCopiedToAllStationsForEachMediaItemInEveryExistingStationAsWellQuestionText() As String
            Get
                Return ResourceManager.GetString("YouHaveTurnedOnOptionForEachStationToHaveOwnCategoryTagsYouWantExistingAttributeNamesC" &
                        "opiedToAllStationsForEachMediaItemInEveryExistingStationAsWellQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustAssignMediaItemToNewsMediaClockEntryText() As String
            Get
                Return ResourceManager.GetString("YouMustAssignMediaItemToNewsMediaClockEntryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustChooseValidValueBeforeYouCanImportFromItText() As String
            Get
                Return ResourceManager.GetString("YouMustChooseValidValueBeforeYouCanImportFromItText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustChooseWhichMediaItemToPlayText() As String
            Get
                Return ResourceManager.GetString("YouMustChooseWhichMediaItemToPlayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterAnFtpServerToExportLogFilesToText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAnFtpServerToExportLogFilesToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterAtLeastOneOfFilenamePrefixDateFormatOrFilenameSuffixText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAtLeastOneOfFilenamePrefixDateFormatOrFilenameSuffixText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterAValidEndMediaIdForEachRangeInTheUserCanEditRangesAndItMustBeMoreThanTheStartOfTheRangeText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAValidEndMediaIdForEachRangeInTheUserCanEditRangesAndItMustBeMoreThanTheS" &
                        "tartOfTheRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterAValidNameForTheNewPresetText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAValidNameForTheNewPresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterAValidStartMediaIdForEachRangeInTheUserCanEditRangesAndItMustBeLessThanTheEndOfTheRangeText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAValidStartMediaIdForEachRangeInTheUserCanEditRangesAndItMustBeLessThanThe" &
                        "EndOfTheRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterDescriptionForThisFutureMoveText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterDescriptionForThisFutureMoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterFtpHostUsernameToExportLogFilesToText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterFtpHostUsernameToExportLogFilesToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterIdInFormatAlbumidTracknumberForExample123451MeaningTrack1OnAlbum12345Text() As String
            Get
                Return ResourceManager.GetString("YouMustEnterIdInFormatAlbumidTracknumberForExample123451MeaningTrack1OnAlbum12345Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterLocationToExportLogFilesToText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterLocationToExportLogFilesToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterMessageToPostToSocialMediaNetworksText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterMessageToPostToSocialMediaNetworksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterNameArtistYouWantToAddText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNameArtistYouWantToAddText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterNameArtistYouWantToRemoveText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNameArtistYouWantToRemoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterNameForThisClockText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNameForThisClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterNewNameForThisClockAssignmentSetText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNewNameForThisClockAssignmentSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterNewNameForThisItemText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNewNameForThisItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterPathToExportLogFilesToText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterPathToExportLogFilesToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidFromMediaIdMustBeLessThanEndRangeText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidFromMediaIdMustBeLessThanEndRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidMediaIdForFinishWithItemText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidMediaIdForFinishWithItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidMediaIdForStartWithItemText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidMediaIdForStartWithItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidToMediaIdMustBeMoreThanStartRangeText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidToMediaIdMustBeMoreThanStartRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustFirstLoginToDropboxToSelectFolderToImportLogsFromText() As String
            Get
                Return ResourceManager.GetString("YouMustFirstLoginToDropboxToSelectFolderToImportLogsFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustLoginToDropboxToExportLogFilesToDropboxText() As String
            Get
                Return ResourceManager.GetString("YouMustLoginToDropboxToExportLogFilesToDropboxText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAnEnergyToApplyOrUntickEnergyOptionText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAnEnergyToApplyOrUntickEnergyOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAnEraToApplyOrUntickEraOptionText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAnEraToApplyOrUntickEraOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAnExistingClockToUseText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAnExistingClockToUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneCategoryAttributeToAddOrRemoveText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneCategoryAttributeToAddOrRemoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneGroupToAddOrUpdateFromListText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneGroupToAddOrUpdateFromListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneMoveTriggerDateOrPlaysText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneMoveTriggerDateOrPlaysText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneSocialMediaNetworkOrDestinationToPostThisMessageToText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneSocialMediaNetworkOrDestinationToPostThisMessageToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneStationOrChangeToAnyAllStationsText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneStationOrChangeToAnyAllStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneTagToAddOrDeSelectAddTagOptionText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneTagToAddOrDeSelectAddTagOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneTagToRemoveOrDeSelectRemoveTagOptionText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneTagToRemoveOrDeSelectRemoveTagOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastSongsOrLinksToImportText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastSongsOrLinksToImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectBurnoutToApplyOrUntickBurnoutOptionText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectBurnoutToApplyOrUntickBurnoutOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectCategoryToApplyOrUntickCategoryOptionText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectCategoryToApplyOrUntickCategoryOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectCopyrightReportTemplateToUseText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectCopyrightReportTemplateToUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectDropboxFolderToExportLogFilesToText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectDropboxFolderToExportLogFilesToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectGenderToApplyOrUntickGenderOptionText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectGenderToApplyOrUntickGenderOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectHardwareLineText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectHardwareLineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectMoodToApplyOrUntickMoodOptionText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectMoodToApplyOrUntickMoodOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectStationForThisFutureMoveText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectStationForThisFutureMoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectTempoToApplyOrUntickTempoOptionText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectTempoToApplyOrUntickTempoOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectTextureToApplyOrUntickTextureOptionText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectTextureToApplyOrUntickTextureOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectTypeToApplyOrUntickTypeOptionText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectTypeToApplyOrUntickTypeOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectValidPathForMediaFilesText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectValidPathForMediaFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSpecifyAdvertEndDateTimeText() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyAdvertEndDateTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSpecifyAdvertStartDateTimeText() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyAdvertStartDateTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSpecifyLogFileToExportToText() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyLogFileToExportToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSpecifyLogFileToImportFromText() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyLogFileToImportFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustWaitUntilTheDisplayHasFinishedLoadingBeforeYouCanSaveAnyChangesText() As String
            Get
                Return ResourceManager.GetString("YouMustWaitUntilTheDisplayHasFinishedLoadingBeforeYouCanSaveAnyChangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedAtLeast100MbAvailableDiskSpaceToDownloadMediaPackText() As String
            Get
                Return ResourceManager.GetString("YouNeedAtLeast100MbAvailableDiskSpaceToDownloadMediaPackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToAddMediaRangeFor0ToDatabaseSettingsBeforeAnAvailableMediaIdCanBeFoundText() As String
            Get
                Return ResourceManager.GetString("YouNeedToAddMediaRangeFor0ToDatabaseSettingsBeforeAnAvailableMediaIdCanBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToAuthoriseYourMixcloudAccountText() As String
            Get
                Return ResourceManager.GetString("YouNeedToAuthoriseYourMixcloudAccountText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToConfigureSqlServerConnectionText() As String
            Get
                Return ResourceManager.GetString("YouNeedToConfigureSqlServerConnectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToEnterNameForCustomUserSecurityDatabaseText() As String
            Get
                Return ResourceManager.GetString("YouNeedToEnterNameForCustomUserSecurityDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToGiveThisStationNameText() As String
            Get
                Return ResourceManager.GetString("YouNeedToGiveThisStationNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToSelectAtLeast1SourceCategoryToBeIncludedInVirtualCategoryText() As String
            Get
                Return ResourceManager.GetString("YouNeedToSelectAtLeast1SourceCategoryToBeIncludedInVirtualCategoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToSelectItemsYouWantToDownloadImportText() As String
            Get
                Return ResourceManager.GetString("YouNeedToSelectItemsYouWantToDownloadImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToSelectLocationToStoreMyriadDataFilesText() As String
            Get
                Return ResourceManager.GetString("YouNeedToSelectLocationToStoreMyriadDataFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourAdvertsHaveBeenRemovedUsingSelectedOptionsText() As String
            Get
                Return ResourceManager.GetString("YourAdvertsHaveBeenRemovedUsingSelectedOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourChangesMustBeSavedBeforeAutotrackClocksAssignmentsCanBeImportedAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("YourChangesMustBeSavedBeforeAutotrackClocksAssignmentsCanBeImportedAreYouSureYouWantT" &
                        "oContinueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourCSVFileHasBeenWrittenToValueText() As String
            Get
                Return ResourceManager.GetString("YourCSVFileHasBeenWrittenToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourCurrentLicenseWillExpireWithinNext0DaysMyriadWillContinueToTryRenewInBackgroundText() As String
            Get
                Return ResourceManager.GetString("YourCurrentLicenseWillExpireWithinNext0DaysMyriadWillContinueToTryRenewInBackgroundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourDeleteDateCannotBeBeforeYourEndDateText() As String
            Get
                Return ResourceManager.GetString("YourDeleteDateCannotBeBeforeYourEndDateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourDeleteDateCannotBeBeforeYourStartDateText() As String
            Get
                Return ResourceManager.GetString("YourDeleteDateCannotBeBeforeYourStartDateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourEndDateCannotBeBeforeYourStartDateText() As String
            Get
                Return ResourceManager.GetString("YourEndDateCannotBeBeforeYourStartDateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourHoursHaveBeenUnscheduledUsingSelectedOptionsText() As String
            Get
                Return ResourceManager.GetString("YourHoursHaveBeenUnscheduledUsingSelectedOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourLicenseDoesNotIncludeAccessToLogFeaturesForDaemonText() As String
            Get
                Return ResourceManager.GetString("YourLicenseDoesNotIncludeAccessToLogFeaturesForDaemonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourLicenseDoesNotIncludeAccessToLogFeaturesRequiredToUseMyriadScheduleText() As String
            Get
                Return ResourceManager.GetString("YourLicenseDoesNotIncludeAccessToLogFeaturesRequiredToUseMyriadScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourLogsHaveBeenSentUsingSelectedOptionsText() As String
            Get
                Return ResourceManager.GetString("YourLogsHaveBeenSentUsingSelectedOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourSelectedAttributesHaveBeenCopiedToSelectedDestinationsText() As String
            Get
                Return ResourceManager.GetString("YourSelectedAttributesHaveBeenCopiedToSelectedDestinationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourSysAdminHasPreventedMyriadV5FromBeingAbleToReadDataIn0Text() As String
            Get
                Return ResourceManager.GetString("YourSysAdminHasPreventedMyriadV5FromBeingAbleToReadDataIn0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourTaskHasBeenExportedToValueText() As String
            Get
                Return ResourceManager.GetString("YourTaskHasBeenExportedToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouWillNeedToAskYourSystemAdministratorToAddStationEnablerCodeToThisStationViaDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("YouWillNeedToAskYourSystemAdministratorToAddStationEnablerCodeToThisStationViaDatabaseS" &
                        "ettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZeroAllWeightingsText() As String
            Get
                Return ResourceManager.GetString("ZeroAllWeightingsText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
