Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property ExitDatabaseCouldNotBeOpenedText() As String
            Get
                Return ResourceManager.GetString("ExitDatabaseCouldNotBeOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitDatabaseSpecifiedValueCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("ExitDatabaseSpecifiedValueCouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitDirectoryDatabaseCouldNotBeOpenedErrorValueText() As String
            Get
                Return ResourceManager.GetString("ExitDirectoryDatabaseCouldNotBeOpenedErrorValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitDirectoryDatabaseCouldNotBeOpenedText() As String
            Get
                Return ResourceManager.GetString("ExitDirectoryDatabaseCouldNotBeOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitDirectoryDatabaseLocationNotSetUseMyriadPlayoutToCheckSettingsText() As String
            Get
                Return ResourceManager.GetString("ExitDirectoryDatabaseLocationNotSetUseMyriadPlayoutToCheckSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitDirectoryDatabaseProfileCouldNotBeReadErrorValueText() As String
            Get
                Return ResourceManager.GetString("ExitDirectoryDatabaseProfileCouldNotBeReadErrorValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitDirectoryDatabaseSettingsInfoCouldNotBeOpenedText() As String
            Get
                Return ResourceManager.GetString("ExitDirectoryDatabaseSettingsInfoCouldNotBeOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitExportPathDoesNotExistAndCouldntBeCreatedText() As String
            Get
                Return ResourceManager.GetString("ExitExportPathDoesNotExistAndCouldntBeCreatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitExportPathValueIsNotValidText() As String
            Get
                Return ResourceManager.GetString("ExitExportPathValueIsNotValidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitFileValueCannotBeFoundText() As String
            Get
                Return ResourceManager.GetString("ExitFileValueCannotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustEnterAMediaIdFrom1ToValueText() As String
            Get
                Return ResourceManager.GetString("ExitMustEnterAMediaIdFrom1ToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustEnterAnEndMediaIdFrom1ToValueText() As String
            Get
                Return ResourceManager.GetString("ExitMustEnterAnEndMediaIdFrom1ToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustEnterAStartMediaIdFrom1ToValueText() As String
            Get
                Return ResourceManager.GetString("ExitMustEnterAStartMediaIdFrom1ToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustSpecifyAFilenameWithExampleText() As String
            Get
                Return ResourceManager.GetString("ExitMustSpecifyAFilenameWithExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustSpecifyAMediaIdWithExampleText() As String
            Get
                Return ResourceManager.GetString("ExitMustSpecifyAMediaIdWithExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustSpecifyEitherAMediaIdOrExternalReferenceWithExampleText() As String
            Get
                Return ResourceManager.GetString("ExitMustSpecifyEitherAMediaIdOrExternalReferenceWithExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustSpecifyFilenameAndMediaIdWithExampleText() As String
            Get
                Return ResourceManager.GetString("ExitMustSpecifyFilenameAndMediaIdWithExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustSpecifyMediaIdRangeWithExampleText() As String
            Get
                Return ResourceManager.GetString("ExitMustSpecifyMediaIdRangeWithExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustSpecifyReplicationActionsToCarryOutWithExamplesText() As String
            Get
                Return ResourceManager.GetString("ExitMustSpecifyReplicationActionsToCarryOutWithExamplesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustSpecifyStartDateThatIsBeforeEndDateText() As String
            Get
                Return ResourceManager.GetString("ExitMustSpecifyStartDateThatIsBeforeEndDateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitNeedToManuallyDeleteExistingMediaItemInValueText() As String
            Get
                Return ResourceManager.GetString("ExitNeedToManuallyDeleteExistingMediaItemInValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitNeedToSpecifyStationToOpenUsingCommandLineStationIdText() As String
            Get
                Return ResourceManager.GetString("ExitNeedToSpecifyStationToOpenUsingCommandLineStationIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitNoFileLocationsSetupForAdvertLogImportInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("ExitNoFileLocationsSetupForAdvertLogImportInDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitNoFileLocationsSetupForMainLogImportInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("ExitNoFileLocationsSetupForMainLogImportInDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitNoMediaItemFoundWithExternalReferenceValueText() As String
            Get
                Return ResourceManager.GetString("ExitNoMediaItemFoundWithExternalReferenceValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitSharedSettingsCouldNotBeLoadedFromValueText() As String
            Get
                Return ResourceManager.GetString("ExitSharedSettingsCouldNotBeLoadedFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExpandAudioByColonText() As String
            Get
                Return ResourceManager.GetString("ExpandAudioByColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExpandGateTheAudioInTheSelectionText() As String
            Get
                Return ResourceManager.GetString("ExpandGateTheAudioInTheSelectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExpandingEllipsisText() As String
            Get
                Return ResourceManager.GetString("ExpandingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExpandResearchPaneText() As String
            Get
                Return ResourceManager.GetString("ExpandResearchPaneText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExpansionThresholdColonText() As String
            Get
                Return ResourceManager.GetString("ExpansionThresholdColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportAllFilesForSelectedMediaItemsIntoZipFileText() As String
            Get
                Return ResourceManager.GetString("ExportAllFilesForSelectedMediaItemsIntoZipFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EXportAsMediaFileMenuText() As String
            Get
                Return ResourceManager.GetString("EXportAsMediaFileMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EXportAsTransportFileMenuText() As String
            Get
                Return ResourceManager.GetString("EXportAsTransportFileMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportATransportFileText() As String
            Get
                Return ResourceManager.GetString("ExportATransportFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportAWavFileText() As String
            Get
                Return ResourceManager.GetString("ExportAWavFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportCtrlEText() As String
            Get
                Return ResourceManager.GetString("ExportCtrlEText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportedPadMixdownValueCannotBeFoundText() As String
            Get
                Return ResourceManager.GetString("ExportedPadMixdownValueCannotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportEntireHourAsMixdownMultitrackSessionMenuText() As String
            Get
                Return ResourceManager.GetString("ExportEntireHourAsMixdownMultitrackSessionMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportEntireHourToMultitrackSessionOrMixedDownToAnAudioFileText() As String
            Get
                Return ResourceManager.GetString("ExportEntireHourToMultitrackSessionOrMixedDownToAnAudioFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportHourAsMixedDownAudioFileMenuText() As String
            Get
                Return ResourceManager.GetString("ExportHourAsMixedDownAudioFileMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportHourAsMixedDownMediaItemMenuText() As String
            Get
                Return ResourceManager.GetString("ExportHourAsMixedDownMediaItemMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportHourText() As String
            Get
                Return ResourceManager.GetString("ExportHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportHourToScheduledLogfileMenuText() As String
            Get
                Return ResourceManager.GetString("ExportHourToScheduledLogfileMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportImportText() As String
            Get
                Return ResourceManager.GetString("ExportImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Exporting0Of1MediaItemsEllipsisText() As String
            Get
                Return ResourceManager.GetString("Exporting0Of1MediaItemsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Exporting0ToTransportFileText() As String
            Get
                Return ResourceManager.GetString("Exporting0ToTransportFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingAdvertRecFromValueToValueText() As String
            Get
                Return ResourceManager.GetString("ExportingAdvertRecFromValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingAnyItemsCreatedSinceValueText() As String
            Get
                Return ResourceManager.GetString("ExportingAnyItemsCreatedSinceValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingAnyItemsModifiedSinceValueText() As String
            Get
                Return ResourceManager.GetString("ExportingAnyItemsModifiedSinceValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingAudioSectionToAFileErrorText() As String
            Get
                Return ResourceManager.GetString("ExportingAudioSectionToAFileErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingEllipsisText() As String
            Get
                Return ResourceManager.GetString("ExportingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingFile0To1Text() As String
            Get
                Return ResourceManager.GetString("ExportingFile0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingFromValueToValueToValueText() As String
            Get
                Return ResourceManager.GetString("ExportingFromValueToValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingItem0Of1MediaItem2ToFileEllipsisText() As String
            Get
                Return ResourceManager.GetString("ExportingItem0Of1MediaItem2ToFileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingItem0Of1MediaItem2ToTransportFileEllipsisText() As String
            Get
                Return ResourceManager.GetString("ExportingItem0Of1MediaItem2ToTransportFileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingItem0Of1Text() As String
            Get
                Return ResourceManager.GetString("ExportingItem0Of1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingListArtistGroupsToFileText() As String
            Get
                Return ResourceManager.GetString("ExportingListArtistGroupsToFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingMediaItemsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ExportingMediaItemsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingMediaItemToValueErrorText() As String
            Get
                Return ResourceManager.GetString("ExportingMediaItemToValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingMediaItemValueToFileValueText() As String
            Get
                Return ResourceManager.GetString("ExportingMediaItemValueToFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingMediaListToTransportFilesText() As String
            Get
                Return ResourceManager.GetString("ExportingMediaListToTransportFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingResultsToFile0Text() As String
            Get
                Return ResourceManager.GetString("ExportingResultsToFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingSectionEllipsisText() As String
            Get
                Return ResourceManager.GetString("ExportingSectionEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingSectionMediaItemTo0Text() As String
            Get
                Return ResourceManager.GetString("ExportingSectionMediaItemTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingSectionOfMediaItemToFileValueErrorText() As String
            Get
                Return ResourceManager.GetString("ExportingSectionOfMediaItemToFileValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingSectionOfMediaToNewFilenameErrorText() As String
            Get
                Return ResourceManager.GetString("ExportingSectionOfMediaToNewFilenameErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingText() As String
            Get
                Return ResourceManager.GetString("ExportingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingToMyriadDatabaseNotYetSupportedText() As String
            Get
                Return ResourceManager.GetString("ExportingToMyriadDatabaseNotYetSupportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingValueOnlyText() As String
            Get
                Return ResourceManager.GetString("ExportingValueOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportItemsOnPadListToTransportFilesMenuText() As String
            Get
                Return ResourceManager.GetString("ExportItemsOnPadListToTransportFilesMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportLogToFileEllipsisText() As String
            Get
                Return ResourceManager.GetString("ExportLogToFileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportMediaFilesForSelectedMediaItemsInFileFormatYouSpecifyText() As String
            Get
                Return ResourceManager.GetString("ExportMediaFilesForSelectedMediaItemsInFileFormatYouSpecifyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportMediaFilesForSelectedMediaItemsInFormatStoredInOnMediawallText() As String
            Get
                Return ResourceManager.GetString("ExportMediaFilesForSelectedMediaItemsInFormatStoredInOnMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportMediaFilesText() As String
            Get
                Return ResourceManager.GetString("ExportMediaFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportMediaFileText() As String
            Get
                Return ResourceManager.GetString("ExportMediaFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportMediaItemToTransportFileText() As String
            Get
                Return ResourceManager.GetString("ExportMediaItemToTransportFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportMenuText() As String
            Get
                Return ResourceManager.GetString("ExportMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportPadToTransportFilesText() As String
            Get
                Return ResourceManager.GetString("ExportPadToTransportFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportProcessingResultsListToCsvFileText() As String
            Get
                Return ResourceManager.GetString("ExportProcessingResultsListToCsvFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EXportPublishReplicateMenuText() As String
            Get
                Return ResourceManager.GetString("EXportPublishReplicateMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportRemoveText() As String
            Get
                Return ResourceManager.GetString("ExportRemoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportReplicateCopyMenuText() As String
            Get
                Return ResourceManager.GetString("ExportReplicateCopyMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportResultsToCsvFileText() As String
            Get
                Return ResourceManager.GetString("ExportResultsToCsvFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportResultsToCsvText() As String
            Get
                Return ResourceManager.GetString("ExportResultsToCsvText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportsAllSelectedArtistGroupsToFileText() As String
            Get
                Return ResourceManager.GetString("ExportsAllSelectedArtistGroupsToFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportSelectedArtistGroupsText() As String
            Get
                Return ResourceManager.GetString("ExportSelectedArtistGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportSelectedItemsUsingFormatTheyAreStoredInText() As String
            Get
                Return ResourceManager.GetString("ExportSelectedItemsUsingFormatTheyAreStoredInText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportSelectionMixedDownToAnAudioFileMenuText() As String
            Get
                Return ResourceManager.GetString("ExportSelectionMixedDownToAnAudioFileMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportSelectionMixedDownToMediaItemMenuText() As String
            Get
                Return ResourceManager.GetString("ExportSelectionMixedDownToMediaItemMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportSelectionToAnotherMediaItemTooltip() As String
            Get
                Return ResourceManager.GetString("ExportSelectionToAnotherMediaItemTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportSelectionToMultitrackEditorSessionFileMenuText() As String
            Get
                Return ResourceManager.GetString("ExportSelectionToMultitrackEditorSessionFileMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportTheSelectionAsAClipOntoThePadTooltip() As String
            Get
                Return ResourceManager.GetString("ExportTheSelectionAsAClipOntoThePadTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportTheSelectionToAnotherMediaItemTooltip() As String
            Get
                Return ResourceManager.GetString("ExportTheSelectionToAnotherMediaItemTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportTheSelectionToAWAVFileTooltip() As String
            Get
                Return ResourceManager.GetString("ExportTheSelectionToAWAVFileTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportToCsvText() As String
            Get
                Return ResourceManager.GetString("ExportToCsvText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportToHindenburgMenuText() As String
            Get
                Return ResourceManager.GetString("ExportToHindenburgMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EXportToLogFileMultitrackEditorSessionFileMenuText() As String
            Get
                Return ResourceManager.GetString("EXportToLogFileMultitrackEditorSessionFileMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportTransportFilesText() As String
            Get
                Return ResourceManager.GetString("ExportTransportFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportTransportFileText() As String
            Get
                Return ResourceManager.GetString("ExportTransportFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalEditorOptionsColonText() As String
            Get
                Return ResourceManager.GetString("ExternalEditorOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalEditorRunningText() As String
            Get
                Return ResourceManager.GetString("ExternalEditorRunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalEditorText() As String
            Get
                Return ResourceManager.GetString("ExternalEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalOpenCommandsAreDisabledInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("ExternalOpenCommandsAreDisabledInDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalReference0AlreadyAssignedToMediaItems1DoYouWantReferenceToBeRemovedFromThoseItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("ExternalReference0AlreadyAssignedToMediaItems1DoYouWantReferenceToBeRemovedFromTh" & _
                        "oseItemsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalReference0AlreadyAssignedToMediaItemsText() As String
            Get
                Return ResourceManager.GetString("ExternalReference0AlreadyAssignedToMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalReferenceColonText() As String
            Get
                Return ResourceManager.GetString("ExternalReferenceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalReferenceTooltip() As String
            Get
                Return ResourceManager.GetString("ExternalReferenceTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExtReferenceColonText() As String
            Get
                Return ResourceManager.GetString("ExtReferenceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExtroCannotBeSetToNullText() As String
            Get
                Return ResourceManager.GetString("ExtroCannotBeSetToNullText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExtroColonText() As String
            Get
                Return ResourceManager.GetString("ExtroColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExtroLengthStringFormatText() As String
            Get
                Return ResourceManager.GetString("ExtroLengthStringFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Extrooffset0Text() As String
            Get
                Return ResourceManager.GetString("Extrooffset0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExtroStartMiddleEndTimesCannotBeLessThanZeroText() As String
            Get
                Return ResourceManager.GetString("ExtroStartMiddleEndTimesCannotBeLessThanZeroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExtroStartTimeCannotBeGreaterThanEndTimeText() As String
            Get
                Return ResourceManager.GetString("ExtroStartTimeCannotBeGreaterThanEndTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExtroWasAdjustedDueToSegeditText() As String
            Get
                Return ResourceManager.GetString("ExtroWasAdjustedDueToSegeditText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeAfterColonText() As String
            Get
                Return ResourceManager.GetString("FadeAfterColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeDownText() As String
            Get
                Return ResourceManager.GetString("FadeDownText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeInEllipsisText() As String
            Get
                Return ResourceManager.GetString("FadeInEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeInTheSelectionTooltip() As String
            Get
                Return ResourceManager.GetString("FadeInTheSelectionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeOutEllipsisText() As String
            Get
                Return ResourceManager.GetString("FadeOutEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeOutTheSelectionTooltip() As String
            Get
                Return ResourceManager.GetString("FadeOutTheSelectionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeUpText() As String
            Get
                Return ResourceManager.GetString("FadeUpText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedChangingPasswordForContactValueText() As String
            Get
                Return ResourceManager.GetString("FailedChangingPasswordForContactValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedClearingOTPInformationForContactValueText() As String
            Get
                Return ResourceManager.GetString("FailedClearingOTPInformationForContactValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedNoInfoAvailableInStationSettingsMediaEngineStorageText() As String
            Get
                Return ResourceManager.GetString("FailedNoInfoAvailableInStationSettingsMediaEngineStorageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedNoInfoAvailableInStationSettingsMediaEngineStorageValueText() As String
            Get
                Return ResourceManager.GetString("FailedNoInfoAvailableInStationSettingsMediaEngineStorageValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToAddHandleValueToListErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToAddHandleValueToListErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToAddItemTitleText() As String
            Get
                Return ResourceManager.GetString("FailedToAddItemTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToAuthWithBlueskyCheckCredentialsAndTryAgainText() As String
            Get
                Return ResourceManager.GetString("FailedToAuthWithBlueskyCheckCredentialsAndTryAgainText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToChangeQaeModeTo0Text() As String
            Get
                Return ResourceManager.GetString("FailedToChangeQaeModeTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToClearDownloadedItemsListForImporterGroupValueText() As String
            Get
                Return ResourceManager.GetString("FailedToClearDownloadedItemsListForImporterGroupValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToConvertLogItemsIntoAClockText() As String
            Get
                Return ResourceManager.GetString("FailedToConvertLogItemsIntoAClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToConvertText() As String
            Get
                Return ResourceManager.GetString("FailedToConvertText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateCopyrightReportFromPlayLogsText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateCopyrightReportFromPlayLogsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateLocalTransportFileForMediaId01Text() As String
            Get
                Return ResourceManager.GetString("FailedToCreateLocalTransportFileForMediaId01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateNewImporterGroupWithDefaultSettingsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateNewImporterGroupWithDefaultSettingsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateNewOutputValueText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateNewOutputValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateTempFolderToDownload0FromLocalMediawall1Text() As String
            Get
                Return ResourceManager.GetString("FailedToCreateTempFolderToDownload0FromLocalMediawall1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCueText() As String
            Get
                Return ResourceManager.GetString("FailedToCueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteContactValueText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteContactValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteImporterGroupValueText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteImporterGroupValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteLocalDirectoryUser01Text() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteLocalDirectoryUser01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteLocalScheduledLogFor1Text() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteLocalScheduledLogFor1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteMediaItem0FromRemoteMediawall1Text() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteMediaItem0FromRemoteMediawall1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteMediaItemFromLocalMediawallText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteMediaItemFromLocalMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteOCPOutputValueText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteOCPOutputValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteRemoteDirectoryUser01Text() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteRemoteDirectoryUser01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteRemoteScheduledLogFor1Text() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteRemoteScheduledLogFor1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteStationValueText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteStationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteValueMediaItemsText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteValueMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDownloadAllRemoteContactCategoriesToLocalDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("FailedToDownloadAllRemoteContactCategoriesToLocalDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDownloadAllRemoteSecurityGroupsToLocalDatabaseColon0Text() As String
            Get
                Return ResourceManager.GetString("FailedToDownloadAllRemoteSecurityGroupsToLocalDatabaseColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDownloadAllRemoteStationAttributesForStationToLocalDatabaseFromRemoteStation1ColonText() As String
            Get
                Return ResourceManager.GetString("FailedToDownloadAllRemoteStationAttributesForStationToLocalDatabaseFromRemoteStatio" & _
                        "n1ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDownloadArtistGroup0FromRemoteStationToLocalDatabaseColon1Text() As String
            Get
                Return ResourceManager.GetString("FailedToDownloadArtistGroup0FromRemoteStationToLocalDatabaseColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDownloadClock0FromRemoteStationToLocalDatabaseColon1Text() As String
            Get
                Return ResourceManager.GetString("FailedToDownloadClock0FromRemoteStationToLocalDatabaseColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDownloadClockAssignment0FromRemoteStationToLocalDatabaseColon1Text() As String
            Get
                Return ResourceManager.GetString("FailedToDownloadClockAssignment0FromRemoteStationToLocalDatabaseColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDownloadFilesForMediaId01Text() As String
            Get
                Return ResourceManager.GetString("FailedToDownloadFilesForMediaId01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDownloadStationRule0FromRemoteStationToLocalDatabaseColon1Text() As String
            Get
                Return ResourceManager.GetString("FailedToDownloadStationRule0FromRemoteStationToLocalDatabaseColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToFindMatchingRemoteStationIdForLocalStationIdText() As String
            Get
                Return ResourceManager.GetString("FailedToFindMatchingRemoteStationIdForLocalStationIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToGetExclusiveLockToSchedulingText() As String
            Get
                Return ResourceManager.GetString("FailedToGetExclusiveLockToSchedulingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToGetListAllLocalStationsText() As String
            Get
                Return ResourceManager.GetString("FailedToGetListAllLocalStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToGetListAllRemoteStationsText() As String
            Get
                Return ResourceManager.GetString("FailedToGetListAllRemoteStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToGetListsFromBlueskyValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToGetListsFromBlueskyValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToGetLocationIDFromTheMyriadDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("FailedToGetLocationIDFromTheMyriadDatabaseValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToImportFilesLocallyForMediaId01Text() As String
            Get
                Return ResourceManager.GetString("FailedToImportFilesLocallyForMediaId01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToInitialiseFavouritesErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToInitialiseFavouritesErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToOpenMyriadDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("FailedToOpenMyriadDatabaseValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToPlayInPlayerText() As String
            Get
                Return ResourceManager.GetString("FailedToPlayInPlayerText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
