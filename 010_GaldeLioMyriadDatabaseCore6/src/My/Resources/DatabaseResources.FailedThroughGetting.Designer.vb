Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    Partial Public Class DatabaseResources

        Public Shared ReadOnly Property FailedToLoadSharedSettings0From1Text() As String
            Get
                Return ResourceManager.GetString("FailedToLoadSharedSettings0From1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToMergedAdvertsFor0UtcText() As String
            Get
                Return ResourceManager.GetString("FailedToMergedAdvertsFor0UtcText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToOpenMyriadDatabase0Text() As String
            Get
                Return ResourceManager.GetString("FailedToOpenMyriadDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToOpenMyriadDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToOpenMyriadDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToOpenStartupStationText() As String
            Get
                Return ResourceManager.GetString("FailedToOpenStartupStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToPrepareMyriadtask01Text() As String
            Get
                Return ResourceManager.GetString("FailedToPrepareMyriadtask01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadExistingLocationsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadExistingLocationsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadMyriadTasksFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadMyriadTasksFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadPacketText() As String
            Get
                Return ResourceManager.GetString("FailedToReadPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadPodcastValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToReadPodcastValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToRebuildIndex0OnTable1Text() As String
            Get
                Return ResourceManager.GetString("FailedToRebuildIndex0OnTable1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToRegisterLocationInMyriadDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("FailedToRegisterLocationInMyriadDatabaseValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToRegisterText() As String
            Get
                Return ResourceManager.GetString("FailedToRegisterText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToRemove0ItemsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToRemove0ItemsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToRemoveAdvertsText() As String
            Get
                Return ResourceManager.GetString("FailedToRemoveAdvertsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToRemoveAnyPreviousAdvertsText() As String
            Get
                Return ResourceManager.GetString("FailedToRemoveAnyPreviousAdvertsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReorganiseIndex0OnTable1Text() As String
            Get
                Return ResourceManager.GetString("FailedToReorganiseIndex0OnTable1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToRequestReportCloseViaRestText() As String
            Get
                Return ResourceManager.GetString("FailedToRequestReportCloseViaRestText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToRetrieveNewReferenceAfterInsertingMediaItemFutureMoveText() As String
            Get
                Return ResourceManager.GetString("FailedToRetrieveNewReferenceAfterInsertingMediaItemFutureMoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSaveChangesToDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToSaveChangesToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendMessageToValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToSendMessageToValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToShutDownTaskManagerText() As String
            Get
                Return ResourceManager.GetString("FailedToShutDownTaskManagerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToStart01Text() As String
            Get
                Return ResourceManager.GetString("FailedToStart01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToUpdateMediaItemAttributesText() As String
            Get
                Return ResourceManager.GetString("FailedToUpdateMediaItemAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToUpdateMediaItemText() As String
            Get
                Return ResourceManager.GetString("FailedToUpdateMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToUpdatePacketText() As String
            Get
                Return ResourceManager.GetString("FailedToUpdatePacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToUploadFile0ToDropbox1ColonText() As String
            Get
                Return ResourceManager.GetString("FailedToUploadFile0ToDropbox1ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToUploadFileToDropboxText() As String
            Get
                Return ResourceManager.GetString("FailedToUploadFileToDropboxText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToUploadFileToFtpServerText() As String
            Get
                Return ResourceManager.GetString("FailedToUploadFileToFtpServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToValidateDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToValidateDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToValidateValueText() As String
            Get
                Return ResourceManager.GetString("FailedToValidateValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteAdvertValueInBreakToDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteAdvertValueInBreakToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteChangesToDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteChangesToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteContentsToLocalStagingFile0ColonText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteContentsToLocalStagingFile0ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteDatabaseSettingsColon0Text() As String
            Get
                Return ResourceManager.GetString("FailedToWriteDatabaseSettingsColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteHourToScheduledLogText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteHourToScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteInitialStationSettingsColon0Text() As String
            Get
                Return ResourceManager.GetString("FailedToWriteInitialStationSettingsColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteItemToDatabase0Text() As String
            Get
                Return ResourceManager.GetString("FailedToWriteItemToDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteMediaItemToDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteMediaItemToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteSettingsTo0Text() As String
            Get
                Return ResourceManager.GetString("FailedToWriteSettingsTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteToDestinationItemText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteToDestinationItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedUpperText() As String
            Get
                Return ResourceManager.GetString("FailedUpperText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedWhileCheckingEnablerCodeColon0Text() As String
            Get
                Return ResourceManager.GetString("FailedWhileCheckingEnablerCodeColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedWhileCheckingForAnyMyriadDatabasesAt0Text() As String
            Get
                Return ResourceManager.GetString("FailedWhileCheckingForAnyMyriadDatabasesAt0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedWhileRemovingAdvertBreaksItemsText() As String
            Get
                Return ResourceManager.GetString("FailedWhileRemovingAdvertBreaksItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedWhileRemovingLogItems0Text() As String
            Get
                Return ResourceManager.GetString("FailedWhileRemovingLogItems0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedWhileRemovingLogNotes0Text() As String
            Get
                Return ResourceManager.GetString("FailedWhileRemovingLogNotes0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedWhileRemovingLogRejecteditems0Text() As String
            Get
                Return ResourceManager.GetString("FailedWhileRemovingLogRejecteditems0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FavouritesPermissionsColonText() As String
            Get
                Return ResourceManager.GetString("FavouritesPermissionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FeaturesColonText() As String
            Get
                Return ResourceManager.GetString("FeaturesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FemaleWithBracketsText() As String
            Get
                Return ResourceManager.GetString("FemaleWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FieldnameForColumnDefinition0UndefinedText() As String
            Get
                Return ResourceManager.GetString("FieldnameForColumnDefinition0UndefinedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FieldsourceForColumnDefinition0UndefinedText() As String
            Get
                Return ResourceManager.GetString("FieldsourceForColumnDefinition0UndefinedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FifteenMinuteWindowStartColonText() As String
            Get
                Return ResourceManager.GetString("FifteenMinuteWindowStartColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property File0CannotBeImportedBecause1Text() As String
            Get
                Return ResourceManager.GetString("File0CannotBeImportedBecause1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property File0CannotBeImportedIntoMediaId1BecauseFileCannotBeFoundText() As String
            Get
                Return ResourceManager.GetString("File0CannotBeImportedIntoMediaId1BecauseFileCannotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property File0CannotBeImportedIntoMediaId1BecauseThatNotValidMediaIdText() As String
            Get
                Return ResourceManager.GetString("File0CannotBeImportedIntoMediaId1BecauseThatNotValidMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property File0CannotBeImportedIntoMediaIdBecauseThatItemAlreadyInUseCouldNotBeDeletedText() As String
            Get
                Return ResourceManager.GetString("File0CannotBeImportedIntoMediaIdBecauseThatItemAlreadyInUseCouldNotBeDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property File0CannotBeImportedIntoMediaIdBecauseThatItemAlreadyInUseText() As String
            Get
                Return ResourceManager.GetString("File0CannotBeImportedIntoMediaIdBecauseThatItemAlreadyInUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAlreadyExistsCouldntBeDeletedText() As String
            Get
                Return ResourceManager.GetString("FileAlreadyExistsCouldntBeDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileLocationsCouldNotBeSavedText() As String
            Get
                Return ResourceManager.GetString("FileLocationsCouldNotBeSavedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FilenameContainsDestinationMediaIdText() As String
            Get
                Return ResourceManager.GetString("FilenameContainsDestinationMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FilenameOptionalColonText() As String
            Get
                Return ResourceManager.GetString("FilenameOptionalColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileType0WithBracketsText() As String
            Get
                Return ResourceManager.GetString("FileType0WithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillAllEmptyAssignmentsWithSelectedClockTooltip() As String
            Get
                Return ResourceManager.GetString("FillAllEmptyAssignmentsWithSelectedClockTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillClockLinesWithColourText() As String
            Get
                Return ResourceManager.GetString("FillClockLinesWithColourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillEmptyText() As String
            Get
                Return ResourceManager.GetString("FillEmptyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillEntireBackgroundMediaItemWithColorText() As String
            Get
                Return ResourceManager.GetString("FillEntireBackgroundMediaItemWithColorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillFromMediaItemText() As String
            Get
                Return ResourceManager.GetString("FillFromMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Filling0InLogText() As String
            Get
                Return ResourceManager.GetString("Filling0InLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillThisHourText() As String
            Get
                Return ResourceManager.GetString("FillThisHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillTooltip() As String
            Get
                Return ResourceManager.GetString("FillTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FilteredByColonText() As String
            Get
                Return ResourceManager.GetString("FilteredByColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FilteringText() As String
            Get
                Return ResourceManager.GetString("FilteringText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FilterMinMaxItemCaptionText() As String
            Get
                Return ResourceManager.GetString("FilterMinMaxItemCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FilterThisListText() As String
            Get
                Return ResourceManager.GetString("FilterThisListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindingDatabaseCreationScriptResource0Text() As String
            Get
                Return ResourceManager.GetString("FindingDatabaseCreationScriptResource0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindingDatabaseCreationScriptResourceToCreateLogForStation0Text() As String
            Get
                Return ResourceManager.GetString("FindingDatabaseCreationScriptResourceToCreateLogForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindingDatabaseCreationScriptResourceToCreateLognotesForStation0Text() As String
            Get
                Return ResourceManager.GetString("FindingDatabaseCreationScriptResourceToCreateLognotesForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindingDatabaseCreationScriptResourceToCreateTimingStoredProcedureForStation0Text() As String
            Get
                Return ResourceManager.GetString("FindingDatabaseCreationScriptResourceToCreateTimingStoredProcedureForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindingDatabaseEngineEllipsisText() As String
            Get
                Return ResourceManager.GetString("FindingDatabaseEngineEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindingDataLocationEllipsisText() As String
            Get
                Return ResourceManager.GetString("FindingDataLocationEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindingDuplicateValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("FindingDuplicateValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindMediaIdsUsingExternalReferenceValueText() As String
            Get
                Return ResourceManager.GetString("FindMediaIdsUsingExternalReferenceValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindsFirstAvailableMediaItemInRangeAndOpensMediaEditorTooltip() As String
            Get
                Return ResourceManager.GetString("FindsFirstAvailableMediaItemInRangeAndOpensMediaEditorTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FinishWithColonText() As String
            Get
                Return ResourceManager.GetString("FinishWithColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirewallConfigurationColonText() As String
            Get
                Return ResourceManager.GetString("FirewallConfigurationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirstErrorsAreShownBelowValueValueText() As String
            Get
                Return ResourceManager.GetString("FirstErrorsAreShownBelowValueValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirstItemText() As String
            Get
                Return ResourceManager.GetString("FirstItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirstStationStation0CannotBeDeletedText() As String
            Get
                Return ResourceManager.GetString("FirstStationStation0CannotBeDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Folder0DoesNotExistWouldYouLikeItToBeCreatedQuestionText() As String
            Get
                Return ResourceManager.GetString("Folder0DoesNotExistWouldYouLikeItToBeCreatedQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FolderSettingsText() As String
            Get
                Return ResourceManager.GetString("FolderSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FollowedBy0Text() As String
            Get
                Return ResourceManager.GetString("FollowedBy0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FollowingClockAssignmentSetsDidNotImportValuesText() As String
            Get
                Return ResourceManager.GetString("FollowingClockAssignmentSetsDidNotImportValuesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FollowingClocksDidNotImportValuesText() As String
            Get
                Return ResourceManager.GetString("FollowingClocksDidNotImportValuesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FollowingFilesCouldNotBeAddedColonText() As String
            Get
                Return ResourceManager.GetString("FollowingFilesCouldNotBeAddedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FollowingFilesCouldNotBeAddedToImportList001Text() As String
            Get
                Return ResourceManager.GetString("FollowingFilesCouldNotBeAddedToImportList001Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FollowingLayoutsNotCompatibleWithThisVersionMyriadHaveBeenMovedToNoDefaultText() As String
            Get
                Return ResourceManager.GetString("FollowingLayoutsNotCompatibleWithThisVersionMyriadHaveBeenMovedToNoDefaultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FollowingLayoutsWereNotCompatibleWithThisVersionMyriadHaveBeenMovedToText() As String
            Get
                Return ResourceManager.GetString("FollowingLayoutsWereNotCompatibleWithThisVersionMyriadHaveBeenMovedToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FollowingStationExportsFailedValueText() As String
            Get
                Return ResourceManager.GetString("FollowingStationExportsFailedValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForceBreakRemovalText() As String
            Get
                Return ResourceManager.GetString("ForceBreakRemovalText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForceCategoryText() As String
            Get
                Return ResourceManager.GetString("ForceCategoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForceItemTypeText() As String
            Get
                Return ResourceManager.GetString("ForceItemTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForceSchedulingInhibitedText() As String
            Get
                Return ResourceManager.GetString("ForceSchedulingInhibitedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForceTheLogToAlwaysPlayInAutoFadeModeText() As String
            Get
                Return ResourceManager.GetString("ForceTheLogToAlwaysPlayInAutoFadeModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FormatAudioForMediaItemInvalidSupportedFormatsAreWavMp2Mp3OggText() As String
            Get
                Return ResourceManager.GetString("FormatAudioForMediaItemInvalidSupportedFormatsAreWavMp2Mp3OggText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FormatAudioForMediaItemInvalidSupportedFormatsAreWavMp2Mp3Text() As String
            Get
                Return ResourceManager.GetString("FormatAudioForMediaItemInvalidSupportedFormatsAreWavMp2Mp3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FormatOfTheAudioForMediaItemInvalidText() As String
            Get
                Return ResourceManager.GetString("FormatOfTheAudioForMediaItemInvalidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Found0ItemsFor1Text() As String
            Get
                Return ResourceManager.GetString("Found0ItemsFor1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FoundAzureDetailsInMachineEnvironmentVariablesText() As String
            Get
                Return ResourceManager.GetString("FoundAzureDetailsInMachineEnvironmentVariablesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FoundAzureDetailsInProcessEnvironmentVariablesText() As String
            Get
                Return ResourceManager.GetString("FoundAzureDetailsInProcessEnvironmentVariablesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FoundAzureDetailsInUserEnvironmentVariablesText() As String
            Get
                Return ResourceManager.GetString("FoundAzureDetailsInUserEnvironmentVariablesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FoundDatabase0Text() As String
            Get
                Return ResourceManager.GetString("FoundDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FoundStationValueText() As String
            Get
                Return ResourceManager.GetString("FoundStationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FoundValueBreaksForValueText() As String
            Get
                Return ResourceManager.GetString("FoundValueBreaksForValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FoundValueFilesEllipsisText() As String
            Get
                Return ResourceManager.GetString("FoundValueFilesEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FragmentationText() As String
            Get
                Return ResourceManager.GetString("FragmentationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property From0Via1Text() As String
            Get
                Return ResourceManager.GetString("From0Via1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property From0WithBracketsText() As String
            Get
                Return ResourceManager.GetString("From0WithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FromAnywhereCloudStatusPageYouCanSeeCurrentStatusByClickingOnManageAnywhereTunnelThenCopyApiKeyWindowsClipboardText() As String
            Get
                Return ResourceManager.GetString("FromAnywhereCloudStatusPageYouCanSeeCurrentStatusByClickingOnManageAnywhereTunnelThenC" &
                        "opyApiKeyWindowsClipboardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FromHereYouCanImportMediaFilesAndOrMetadataIntoMyriadFromVarietySourcesColonText() As String
            Get
                Return ResourceManager.GetString("FromHereYouCanImportMediaFilesAndOrMetadataIntoMyriadFromVarietySourcesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FromHereYouCanUpdateMediaFromVarietySourcesColonText() As String
            Get
                Return ResourceManager.GetString("FromHereYouCanUpdateMediaFromVarietySourcesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FromMediaIDColonText() As String
            Get
                Return ResourceManager.GetString("FromMediaIDColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FromText() As String
            Get
                Return ResourceManager.GetString("FromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FTPSettingsText() As String
            Get
                Return ResourceManager.GetString("FTPSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FullPathToListFileText() As String
            Get
                Return ResourceManager.GetString("FullPathToListFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FutureMoveCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("FutureMoveCouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FutureMoveDetailsText() As String
            Get
                Return ResourceManager.GetString("FutureMoveDetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FutureMoveNotFound0Text() As String
            Get
                Return ResourceManager.GetString("FutureMoveNotFound0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FutureMovesReportValueColonText() As String
            Get
                Return ResourceManager.GetString("FutureMovesReportValueColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FutureMovesText() As String
            Get
                Return ResourceManager.GetString("FutureMovesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FuturiServiceDidNotReturnRequestIdSoNoMoreInformationCouldBeFoundText() As String
            Get
                Return ResourceManager.GetString("FuturiServiceDidNotReturnRequestIdSoNoMoreInformationCouldBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FuturiServiceHadNotReturnedRequestIdSoNoMoreInformationCouldBeFoundText() As String
            Get
                Return ResourceManager.GetString("FuturiServiceHadNotReturnedRequestIdSoNoMoreInformationCouldBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FuturiServiceNotAvailableText() As String
            Get
                Return ResourceManager.GetString("FuturiServiceNotAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeneralAdvancedWithBracketsText() As String
            Get
                Return ResourceManager.GetString("GeneralAdvancedWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeneralClockNameText() As String
            Get
                Return ResourceManager.GetString("GeneralClockNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeneralPermissionsText() As String
            Get
                Return ResourceManager.GetString("GeneralPermissionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeneralSettingsColonText() As String
            Get
                Return ResourceManager.GetString("GeneralSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeneratesReportText() As String
            Get
                Return ResourceManager.GetString("GeneratesReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetFileFormatsFailedText() As String
            Get
                Return ResourceManager.GetString("GetFileFormatsFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetGenresFailedText() As String
            Get
                Return ResourceManager.GetString("GetGenresFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetHelpAndMoreInformationAboutSupportForThisExportTooltip() As String
            Get
                Return ResourceManager.GetString("GetHelpAndMoreInformationAboutSupportForThisExportTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetHelpMoreInformationAboutFutureMovesText() As String
            Get
                Return ResourceManager.GetString("GetHelpMoreInformationAboutFutureMovesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetReleasesFailedText() As String
            Get
                Return ResourceManager.GetString("GetReleasesFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingAnAsyncConectionToDatabaseToWriteAdvertlinesForMediaIdValueText() As String
            Get
                Return ResourceManager.GetString("GettingAnAsyncConectionToDatabaseToWriteAdvertlinesForMediaIdValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingAnAsynchronousConnectionToDatabaseToReadClock0Text() As String
            Get
                Return ResourceManager.GetString("GettingAnAsynchronousConnectionToDatabaseToReadClock0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingAnAsynchronousConnectionToDatabaseToReadClockText() As String
            Get
                Return ResourceManager.GetString("GettingAnAsynchronousConnectionToDatabaseToReadClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingAnAsynchronousConnectionToDatabaseToReadInstanttrackPresetText() As String
            Get
                Return ResourceManager.GetString("GettingAnAsynchronousConnectionToDatabaseToReadInstanttrackPresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingAnAsynchronousConnectionToDatabaseToReadScheduleAssignmentForText() As String
            Get
                Return ResourceManager.GetString("GettingAnAsynchronousConnectionToDatabaseToReadScheduleAssignmentForText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingCommandObjectToUpdateTimingsForHour0Text() As String
            Get
                Return ResourceManager.GetString("GettingCommandObjectToUpdateTimingsForHour0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseText() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToCheckAnArtistInUseText() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToCheckAnArtistInUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToCheckAnItemtitleInUseText() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToCheckAnItemtitleInUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToChooseClockItemsText() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToChooseClockItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToCopyMediaItemAttributesText() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToCopyMediaItemAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToDeleteClock0Text() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToDeleteClock0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToDeleteMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToDeleteMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToRead0NearestPlaysFor1Text() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToRead0NearestPlaysFor1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToReadClockAssignmentFor0Text() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToReadClockAssignmentFor0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToReadDatabaseFileInfoText() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToReadDatabaseFileInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToReadDatabaseStatisticsText() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToReadDatabaseStatisticsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToReadDefaultClockAssignmentSetForStation0Text() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToReadDefaultClockAssignmentSetForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToReadLocationForMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToReadLocationForMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToReadMediaItem0SchedulingInfoText() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToReadMediaItem0SchedulingInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToReadMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToReadMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToReadMediaItems0Text() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToReadMediaItems0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToReadMediaItems0To1Text() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToReadMediaItems0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToReadNotificationChannelsText() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToReadNotificationChannelsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToReadNotificationRecipientsText() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToReadNotificationRecipientsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingConnectionToDatabaseToReadPlayLogs0To1FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToReadPlayLogs0To1FromDatabaseText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
