Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property ConnectionAttemptToCalrecConsoleTimedOutText() As String
            Get
                Return ResourceManager.GetString("ConnectionAttemptToCalrecConsoleTimedOutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionAttemptToDhdConsoleTimedOutText() As String
            Get
                Return ResourceManager.GetString("ConnectionAttemptToDhdConsoleTimedOutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionAttemptToDRAuronMixerTimedOutText() As String
            Get
                Return ResourceManager.GetString("ConnectionAttemptToDRAuronMixerTimedOutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionInformationColonText() As String
            Get
                Return ResourceManager.GetString("ConnectionInformationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionNotFoundText() As String
            Get
                Return ResourceManager.GetString("ConnectionNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionsColonText() As String
            Get
                Return ResourceManager.GetString("ConnectionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionStatusColonText() As String
            Get
                Return ResourceManager.GetString("ConnectionStatusColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionStatusText() As String
            Get
                Return ResourceManager.GetString("ConnectionStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionStatusUpdateColon0Text() As String
            Get
                Return ResourceManager.GetString("ConnectionStatusUpdateColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionStringColonText() As String
            Get
                Return ResourceManager.GetString("ConnectionStringColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionToPlayoutLocationHasNotBeenOpenedText() As String
            Get
                Return ResourceManager.GetString("ConnectionToPlayoutLocationHasNotBeenOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionToRemoteComputerWasLostSoLogSmarttransferHasBeenCancelledText() As String
            Get
                Return ResourceManager.GetString("ConnectionToRemoteComputerWasLostSoLogSmarttransferHasBeenCancelledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionToRemoteServerTimedOutText() As String
            Get
                Return ResourceManager.GetString("ConnectionToRemoteServerTimedOutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionToRemoteSystemWasTestedSuccessfullyText() As String
            Get
                Return ResourceManager.GetString("ConnectionToRemoteSystemWasTestedSuccessfullyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionTypeColonText() As String
            Get
                Return ResourceManager.GetString("ConnectionTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectToCurrentOnAirComputerText() As String
            Get
                Return ResourceManager.GetString("ConnectToCurrentOnAirComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactColonText() As String
            Get
                Return ResourceManager.GetString("ContactColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactCouldNotBeFoundInTheDirectoryText() As String
            Get
                Return ResourceManager.GetString("ContactCouldNotBeFoundInTheDirectoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactCouldNotBeFoundToBeDeletedText() As String
            Get
                Return ResourceManager.GetString("ContactCouldNotBeFoundToBeDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactReferenceWasNotSuppliedText() As String
            Get
                Return ResourceManager.GetString("ContactReferenceWasNotSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContainerText() As String
            Get
                Return ResourceManager.GetString("ContainerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContainsColonText() As String
            Get
                Return ResourceManager.GetString("ContainsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContentDurationText() As String
            Get
                Return ResourceManager.GetString("ContentDurationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContentExistsNoTooltip() As String
            Get
                Return ResourceManager.GetString("ContentExistsNoTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContentExistsUnknownTooltip() As String
            Get
                Return ResourceManager.GetString("ContentExistsUnknownTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContentExistsYesTooltip() As String
            Get
                Return ResourceManager.GetString("ContentExistsYesTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContentTypeColonText() As String
            Get
                Return ResourceManager.GetString("ContentTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContentTypesColonText() As String
            Get
                Return ResourceManager.GetString("ContentTypesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ControlRequestedColonText() As String
            Get
                Return ResourceManager.GetString("ControlRequestedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConversionRequestNotFoundEitherRanToCompletionOrFailedText() As String
            Get
                Return ResourceManager.GetString("ConversionRequestNotFoundEitherRanToCompletionOrFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConvertedLogItemsIntoAClockValueText() As String
            Get
                Return ResourceManager.GetString("ConvertedLogItemsIntoAClockValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConvertFileFormatText() As String
            Get
                Return ResourceManager.GetString("ConvertFileFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConvertMediaFileFormatsToMediawallDefaultText() As String
            Get
                Return ResourceManager.GetString("ConvertMediaFileFormatsToMediawallDefaultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Copied0ItemsToClipboardText() As String
            Get
                Return ResourceManager.GetString("Copied0ItemsToClipboardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopiesCurrentlySelectedItemSOntoMyriadClipboardText() As String
            Get
                Return ResourceManager.GetString("CopiesCurrentlySelectedItemSOntoMyriadClipboardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyCategoryAttributeAssignmentsForEachSelectedItemToOtherStationsText() As String
            Get
                Return ResourceManager.GetString("CopyCategoryAttributeAssignmentsForEachSelectedItemToOtherStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyCtrlCText() As String
            Get
                Return ResourceManager.GetString("CopyCtrlCText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyFromFirstArtistTooltip() As String
            Get
                Return ResourceManager.GetString("CopyFromFirstArtistTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyFromItemTitleTooltip() As String
            Get
                Return ResourceManager.GetString("CopyFromItemTitleTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingCategoryAttributesFromStationToStationsForMediaItemsText() As String
            Get
                Return ResourceManager.GetString("CopyingCategoryAttributesFromStationToStationsForMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingCategoryAttributesFromStationToStationsForMediaItemText() As String
            Get
                Return ResourceManager.GetString("CopyingCategoryAttributesFromStationToStationsForMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingEllipsisText() As String
            Get
                Return ResourceManager.GetString("CopyingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingHourText() As String
            Get
                Return ResourceManager.GetString("CopyingHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingLogItemText() As String
            Get
                Return ResourceManager.GetString("CopyingLogItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingMediaItem0To1EllipsisText() As String
            Get
                Return ResourceManager.GetString("CopyingMediaItem0To1EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingMediaItem0To1Text() As String
            Get
                Return ResourceManager.GetString("CopyingMediaItem0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingMediaItemsEllipsisText() As String
            Get
                Return ResourceManager.GetString("CopyingMediaItemsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingTheProcessedFileToValueErrorText() As String
            Get
                Return ResourceManager.GetString("CopyingTheProcessedFileToValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyItemSCtrlCText() As String
            Get
                Return ResourceManager.GetString("CopyItemSCtrlCText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyItemsText() As String
            Get
                Return ResourceManager.GetString("CopyItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyMediaItemAttributesToOtherStationsText() As String
            Get
                Return ResourceManager.GetString("CopyMediaItemAttributesToOtherStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyMediaItemToAnotherItemText() As String
            Get
                Return ResourceManager.GetString("CopyMediaItemToAnotherItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyMediaItemValueToValueFailedText() As String
            Get
                Return ResourceManager.GetString("CopyMediaItemValueToValueFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyMediaItemValueToValueText() As String
            Get
                Return ResourceManager.GetString("CopyMediaItemValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyMoveReplaceText() As String
            Get
                Return ResourceManager.GetString("CopyMoveReplaceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyMoveText() As String
            Get
                Return ResourceManager.GetString("CopyMoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyrightDetailsAutotrackProOnlyColonText() As String
            Get
                Return ResourceManager.GetString("CopyrightDetailsAutotrackProOnlyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopySelectedMediaItemsToDifferentLocationOnMediawallText() As String
            Get
                Return ResourceManager.GetString("CopySelectedMediaItemsToDifferentLocationOnMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopySelectionToSmoothEditClipAreaTooltip() As String
            Get
                Return ResourceManager.GetString("CopySelectionToSmoothEditClipAreaTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyTheArtistSParenthesesTooltip() As String
            Get
                Return ResourceManager.GetString("CopyTheArtistSParenthesesTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyTheTitleTooltip() As String
            Get
                Return ResourceManager.GetString("CopyTheTitleTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyThisHourToAnotherHourInThisDifferentStationMenuText() As String
            Get
                Return ResourceManager.GetString("CopyThisHourToAnotherHourInThisDifferentStationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyThisLogHourText() As String
            Get
                Return ResourceManager.GetString("CopyThisLogHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyToClipEllipsisText() As String
            Get
                Return ResourceManager.GetString("CopyToClipEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyToClipText() As String
            Get
                Return ResourceManager.GetString("CopyToClipText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyToWindowsClipboardText() As String
            Get
                Return ResourceManager.GetString("CopyToWindowsClipboardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyValueText() As String
            Get
                Return ResourceManager.GetString("CopyValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotConnectToRemoteServer0FailedWithResponse1Text() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToRemoteServer0FailedWithResponse1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotConnectToRemoteSplitMasterColon0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToRemoteSplitMasterColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotConnectToRemoteSplitMasterText() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToRemoteSplitMasterText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotCopyConfigurationTemplateFileToDestinationValueText() As String
            Get
                Return ResourceManager.GetString("CouldNotCopyConfigurationTemplateFileToDestinationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotCreateStorageForPersonalMediaJumpsText() As String
            Get
                Return ResourceManager.GetString("CouldNotCreateStorageForPersonalMediaJumpsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotCreateTemporaryFolderForExportText() As String
            Get
                Return ResourceManager.GetString("CouldNotCreateTemporaryFolderForExportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDeleteTemporaryExportFolderText() As String
            Get
                Return ResourceManager.GetString("CouldNotDeleteTemporaryExportFolderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDetermineValidDestinationFilePathText() As String
            Get
                Return ResourceManager.GetString("CouldNotDetermineValidDestinationFilePathText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDownloadContactCategoriesAsRemoteDatabaseNotLicensedToAllowDownloadsText() As String
            Get
                Return ResourceManager.GetString("CouldNotDownloadContactCategoriesAsRemoteDatabaseNotLicensedToAllowDownloadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDownloadRemoteStationsHourToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText() As String
            Get
                Return ResourceManager.GetString("CouldNotDownloadRemoteStationsHourToLocalStationAsRemoteStationNotLicensedToAllowDo" &
                        "wnloadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDownloadSecurityGroupsAsRemoteDatabaseNotLicensedToAllowDownloadsText() As String
            Get
                Return ResourceManager.GetString("CouldNotDownloadSecurityGroupsAsRemoteDatabaseNotLicensedToAllowDownloadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDownloadStationAttributesForStationToLocalDatabaseAsRemoteStationNotLicensedToAllowDownloadsText() As String
            Get
                Return ResourceManager.GetString("CouldNotDownloadStationAttributesForStationToLocalDatabaseAsRemoteStationNotLicens" &
                        "edToAllowDownloadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotFindAnyAutoImporterApplicationsInTheMyriadDatabaseText() As String
            Get
                Return ResourceManager.GetString("CouldNotFindAnyAutoImporterApplicationsInTheMyriadDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotFindLocationInfoForAnyAutoImporterApplicationsText() As String
            Get
                Return ResourceManager.GetString("CouldNotFindLocationInfoForAnyAutoImporterApplicationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotFindStationText() As String
            Get
                Return ResourceManager.GetString("CouldNotFindStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotFindStationValueText() As String
            Get
                Return ResourceManager.GetString("CouldNotFindStationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotGetConversionStatusFromRemoteServerText() As String
            Get
                Return ResourceManager.GetString("CouldNotGetConversionStatusFromRemoteServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotOpenConnectionToDatabaseToFindFirstHourThatHasAdvertThatCouldBeRemovedText() As String
            Get
                Return ResourceManager.GetString("CouldNotOpenConnectionToDatabaseToFindFirstHourThatHasAdvertThatCouldBeRemovedText" &
                        "", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotOpenConnectionToDatabaseToFindFirstHourThatNeedsAdvertsMergingText() As String
            Get
                Return ResourceManager.GetString("CouldNotOpenConnectionToDatabaseToFindFirstHourThatNeedsAdvertsMergingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotOpenConnectionToDatabaseToFindFirstHourThatNeedsLogsImportingText() As String
            Get
                Return ResourceManager.GetString("CouldNotOpenConnectionToDatabaseToFindFirstHourThatNeedsLogsImportingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotOpenDatabaseAtRemoteLocationFailedWithResponse001Text() As String
            Get
                Return ResourceManager.GetString("CouldNotOpenDatabaseAtRemoteLocationFailedWithResponse001Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotOpenStationInRemoteDatabaseFailedWithResponse221Text() As String
            Get
                Return ResourceManager.GetString("CouldNotOpenStationInRemoteDatabaseFailedWithResponse221Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotPopulateTheAutoHookText() As String
            Get
                Return ResourceManager.GetString("CouldNotPopulateTheAutoHookText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadDestinationLogText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadDestinationLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadExportedLogFile0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotReadExportedLogFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadListArtistsFromRemoteDatabaseSoReplicationBeingSkippedText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadListArtistsFromRemoteDatabaseSoReplicationBeingSkippedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadOurOwnListArtistGroupsFromLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadOurOwnListArtistGroupsFromLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadOurOwnListArtistsFromLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadOurOwnListArtistsFromLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadOurOwnListClockAssignmentsForStation0InLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadOurOwnListClockAssignmentsForStation0InLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadOurOwnListClocksForStation0InLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadOurOwnListClocksForStation0InLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadOurOwnListStationrulesForStation0InLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadOurOwnListStationrulesForStation0InLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadSourceLogText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadSourceLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotRegisterLocationIntoDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("CouldNotRegisterLocationIntoDatabaseValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldnTFindTheValueOnBlueskyParenthesesText() As String
            Get
                Return ResourceManager.GetString("CouldnTFindTheValueOnBlueskyParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntFindUserConnectionToAddAnItemToMediaPacketText() As String
            Get
                Return ResourceManager.GetString("CouldntFindUserConnectionToAddAnItemToMediaPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntPostInviteRequestToBRLiveText() As String
            Get
                Return ResourceManager.GetString("CouldntPostInviteRequestToBRLiveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldnTPostValidationRequestToGaldeLioErrorText() As String
            Get
                Return ResourceManager.GetString("CouldnTPostValidationRequestToGaldeLioErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CountdownModeTooltip() As String
            Get
                Return ResourceManager.GetString("CountdownModeTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateAiVoicelink0Text() As String
            Get
                Return ResourceManager.GetString("CreateAiVoicelink0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateAnyMissingWaveformsPreviewsTooltip() As String
            Get
                Return ResourceManager.GetString("CreateAnyMissingWaveformsPreviewsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateAudioPeakFilesForMediaItemsText() As String
            Get
                Return ResourceManager.GetString("CreateAudioPeakFilesForMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedFromThePadText() As String
            Get
                Return ResourceManager.GetString("CreatedFromThePadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedNewStationValueText() As String
            Get
                Return ResourceManager.GetString("CreatedNewStationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateNewClockBasedOnThisHourMenuText() As String
            Get
                Return ResourceManager.GetString("CreateNewClockBasedOnThisHourMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateNewLocalStationText() As String
            Get
                Return ResourceManager.GetString("CreateNewLocalStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateNewMediaPacketText() As String
            Get
                Return ResourceManager.GetString("CreateNewMediaPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateNewRemoteStationText() As String
            Get
                Return ResourceManager.GetString("CreateNewRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatesNewMediaPacketAddsSelectedItemToPacketText() As String
            Get
                Return ResourceManager.GetString("CreatesNewMediaPacketAddsSelectedItemToPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatesNewMediaPacketText() As String
            Get
                Return ResourceManager.GetString("CreatesNewMediaPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingAudioText() As String
            Get
                Return ResourceManager.GetString("CreatingAudioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingCommandHandlerEllipsisText() As String
            Get
                Return ResourceManager.GetString("CreatingCommandHandlerEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingImportSummaryFailedErrorHexCodeText() As String
            Get
                Return ResourceManager.GetString("CreatingImportSummaryFailedErrorHexCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingInputMidiDeviceHandlerErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingInputMidiDeviceHandlerErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingInputMidiDeviceHandlerText() As String
            Get
                Return ResourceManager.GetString("CreatingInputMidiDeviceHandlerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingLocalStationText() As String
            Get
                Return ResourceManager.GetString("CreatingLocalStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingLocalUploadFileForMedia01Text() As String
            Get
                Return ResourceManager.GetString("CreatingLocalUploadFileForMedia01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingMixerInterfaceEllipsisText() As String
            Get
                Return ResourceManager.GetString("CreatingMixerInterfaceEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingNewLogItemFromMediaIdValueText() As String
            Get
                Return ResourceManager.GetString("CreatingNewLogItemFromMediaIdValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingNewLogItemFromMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("CreatingNewLogItemFromMediaItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingOutputMidiDeviceHandlerErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingOutputMidiDeviceHandlerErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingOutputMidiDeviceHandlerText() As String
            Get
                Return ResourceManager.GetString("CreatingOutputMidiDeviceHandlerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingRemoteStationText() As String
            Get
                Return ResourceManager.GetString("CreatingRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingTransportFilesEllipsisText() As String
            Get
                Return ResourceManager.GetString("CreatingTransportFilesEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingWaveformPreviewsText() As String
            Get
                Return ResourceManager.GetString("CreatingWaveformPreviewsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CredentialsFileNotFoundInStagingAreaText() As String
            Get
                Return ResourceManager.GetString("CredentialsFileNotFoundInStagingAreaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CueFavouriteMediaSuccessText() As String
            Get
                Return ResourceManager.GetString("CueFavouriteMediaSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CueFavouriteSplitGroupSuccessText() As String
            Get
                Return ResourceManager.GetString("CueFavouriteSplitGroupSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CueHookMenuText() As String
            Get
                Return ResourceManager.GetString("CueHookMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CueHookSelectedItemText() As String
            Get
                Return ResourceManager.GetString("CueHookSelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CueHookText() As String
            Get
                Return ResourceManager.GetString("CueHookText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CueItemInPlayerValueSuccessText() As String
            Get
                Return ResourceManager.GetString("CueItemInPlayerValueSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CueItemSegmentInPlayerValueSuccessText() As String
            Get
                Return ResourceManager.GetString("CueItemSegmentInPlayerValueSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CueListInPlayerValueSuccessText() As String
            Get
                Return ResourceManager.GetString("CueListInPlayerValueSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CueMenuText() As String
            Get
                Return ResourceManager.GetString("CueMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CueSelectedItemText() As String
            Get
                Return ResourceManager.GetString("CueSelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CuesPlaysCurrentItemInPreviewPlayerText() As String
            Get
                Return ResourceManager.GetString("CuesPlaysCurrentItemInPreviewPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CuesPlaysExtroCurrentItemInPreviewPlayerTooltip() As String
            Get
                Return ResourceManager.GetString("CuesPlaysExtroCurrentItemInPreviewPlayerTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CuesPlaysHookCurrentItemInPreviewPlayerTooltip() As String
            Get
                Return ResourceManager.GetString("CuesPlaysHookCurrentItemInPreviewPlayerTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentItemColonText() As String
            Get
                Return ResourceManager.GetString("CurrentItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentLengthOfTheAudioColonText() As String
            Get
                Return ResourceManager.GetString("CurrentLengthOfTheAudioColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentLicenseOnlyEnablesMyriadScheduleToUseMyriadPlayoutAppNeedNewLicenseText() As String
            Get
                Return ResourceManager.GetString("CurrentLicenseOnlyEnablesMyriadScheduleToUseMyriadPlayoutAppNeedNewLicenseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentlyAllSongsWithBracketsText() As String
            Get
                Return ResourceManager.GetString("CurrentlyAllSongsWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentlyInStandbyModeMustBeActivelyPlayingLogBeforeYouCanTransferLogPlaybackToAnotherComputerText() As String
            Get
                Return ResourceManager.GetString("CurrentlyInStandbyModeMustBeActivelyPlayingLogBeforeYouCanTransferLogPlaybackToAnoth" &
                        "erComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentlyOnAirOnColonText() As String
            Get
                Return ResourceManager.GetString("CurrentlyOnAirOnColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentlyRecordingSureYouWantToCloseMyriadPromptText() As String
            Get
                Return ResourceManager.GetString("CurrentlyRecordingSureYouWantToCloseMyriadPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentOnAirControllerColonText() As String
            Get
                Return ResourceManager.GetString("CurrentOnAirControllerColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUser0DoesNotHavePermissionDeleteLocalMediaItem1SoWillBeSkippedText() As String
            Get
                Return ResourceManager.GetString("CurrentUser0DoesNotHavePermissionDeleteLocalMediaItem1SoWillBeSkippedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadArtistGroupsText() As String
            Get
                Return ResourceManager.GetString("CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadArtistGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadClockAssignmentsText() As String
            Get
                Return ResourceManager.GetString("CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadClockAssignmentsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadClocksText() As String
            Get
                Return ResourceManager.GetString("CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadClocksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadStationRulesText() As String
            Get
                Return ResourceManager.GetString("CurrentUser0DoesNotHavePermissionEditClocksSoCannotDownloadStationRulesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUser0DoesNotHavePermissionEditStationAttributesSoCannotDownloadArtistGroupsText() As String
            Get
                Return ResourceManager.GetString("CurrentUser0DoesNotHavePermissionEditStationAttributesSoCannotDownloadArtistGroupsT" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUser0DoesNotHavePermissionToEditCurrentDatabaseSettingsSoCannotAlterLocalListStationsText() As String
            Get
                Return ResourceManager.GetString("CurrentUser0DoesNotHavePermissionToEditCurrentDatabaseSettingsSoCannotAlterLocalList" &
                        "StationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUser0DoesNotHavePermissionToEditCurrentDatabaseSettingsSoCannotUpdateLocalStationSettingsText() As String
            Get
                Return ResourceManager.GetString("CurrentUser0DoesNotHavePermissionToEditCurrentDatabaseSettingsSoCannotUpdateLocalStat" &
                        "ionSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUser0DoesNotHavePermissionToEditCurrentDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("CurrentUser0DoesNotHavePermissionToEditCurrentDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUser0DoesNotHavePermissionToEditLocalLogHourSoWillBeSkippedText() As String
            Get
                Return ResourceManager.GetString("CurrentUser0DoesNotHavePermissionToEditLocalLogHourSoWillBeSkippedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUser0DoesNotHavePermissionUpdateLocalMediaItem1SoWillBeSkippedText() As String
            Get
                Return ResourceManager.GetString("CurrentUser0DoesNotHavePermissionUpdateLocalMediaItem1SoWillBeSkippedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurTestText() As String
            Get
                Return ResourceManager.GetString("CurTestText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
