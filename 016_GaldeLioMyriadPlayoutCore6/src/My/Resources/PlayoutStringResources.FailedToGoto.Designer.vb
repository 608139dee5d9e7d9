Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property FailedToReadAutoImporterStatusValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadAutoImporterStatusValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadDatabaseSettingsFromLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadDatabaseSettingsFromLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadDatabaseSettingsFromRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadDatabaseSettingsFromRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadDirectoryDatabaseSettingsFromLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadDirectoryDatabaseSettingsFromLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadDirectoryDatabaseSettingsFromRemoteDatabase0Text() As String
            Get
                Return ResourceManager.GetString("FailedToReadDirectoryDatabaseSettingsFromRemoteDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadImporterGroupsInfoText() As String
            Get
                Return ResourceManager.GetString("FailedToReadImporterGroupsInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadImporterGroupsLogItemsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadImporterGroupsLogItemsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadImporterGroupsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadImporterGroupsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadImporterGroupValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadImporterGroupValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadListStationsFromLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadListStationsFromLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadListStationsFromRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadListStationsFromRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadLocalScheduledLog0Text() As String
            Get
                Return ResourceManager.GetString("FailedToReadLocalScheduledLog0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadLocalScheduledLogFor1Text() As String
            Get
                Return ResourceManager.GetString("FailedToReadLocalScheduledLogFor1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadMediaItemForMediaId01Text() As String
            Get
                Return ResourceManager.GetString("FailedToReadMediaItemForMediaId01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadMediaItemFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadMediaItemFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadMediaItemText() As String
            Get
                Return ResourceManager.GetString("FailedToReadMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadMediaRangesFromLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadMediaRangesFromLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadMediaRangesFromRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadMediaRangesFromRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadOCPAvailableOutputTypesValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadOCPAvailableOutputTypesValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadOCPLogItemsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadOCPLogItemsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadOCPOutputInfosValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadOCPOutputInfosValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadOCPOutputSettingsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadOCPOutputSettingsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadOCPStationSettingsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadOCPStationSettingsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadOCPTagsListValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadOCPTagsListValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadRecLogItemsFromValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("FailedToReadRecLogItemsFromValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadRemoteDirectoryUsers0Text() As String
            Get
                Return ResourceManager.GetString("FailedToReadRemoteDirectoryUsers0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadRemoteEditSessionLogItemsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadRemoteEditSessionLogItemsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadRemoteEditSessionLogNamesValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadRemoteEditSessionLogNamesValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadRemoteScheduledLog0Text() As String
            Get
                Return ResourceManager.GetString("FailedToReadRemoteScheduledLog0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadRemoteScheduledLogFor1Text() As String
            Get
                Return ResourceManager.GetString("FailedToReadRemoteScheduledLogFor1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadStationInfoFromBroadcastDotRadioUsingAPIKeyValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadStationInfoFromBroadcastDotRadioUsingAPIKeyValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadStationInformationFromRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadStationInformationFromRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadStationSettingsFromLocalDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadStationSettingsFromLocalDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadStationSettingsFromRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadStationSettingsFromRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToRegisterAsSplitControllerTimeoutWaitingForLockText() As String
            Get
                Return ResourceManager.GetString("FailedToRegisterAsSplitControllerTimeoutWaitingForLockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToRemoveMediaImageFromValueText() As String
            Get
                Return ResourceManager.GetString("FailedToRemoveMediaImageFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToResetPasswordForContactValueText() As String
            Get
                Return ResourceManager.GetString("FailedToResetPasswordForContactValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSaveExtroText() As String
            Get
                Return ResourceManager.GetString("FailedToSaveExtroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSaveLocalDirectoryUser01Text() As String
            Get
                Return ResourceManager.GetString("FailedToSaveLocalDirectoryUser01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSaveNewContactErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToSaveNewContactErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSaveRemoteDirectoryUser01Text() As String
            Get
                Return ResourceManager.GetString("FailedToSaveRemoteDirectoryUser01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSaveResetThePasswordForTheContactErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToSaveResetThePasswordForTheContactErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToScanMediaFileErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToScanMediaFileErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendCommandToAutoImporterValueText() As String
            Get
                Return ResourceManager.GetString("FailedToSendCommandToAutoImporterValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendLocalArtistGroup0ToRemoteDatabaseColon1Text() As String
            Get
                Return ResourceManager.GetString("FailedToSendLocalArtistGroup0ToRemoteDatabaseColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendLocalClock0ToRemoteDatabaseColon1Text() As String
            Get
                Return ResourceManager.GetString("FailedToSendLocalClock0ToRemoteDatabaseColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendLocalClockAssignment0ToRemoteDatabaseColon1Text() As String
            Get
                Return ResourceManager.GetString("FailedToSendLocalClockAssignment0ToRemoteDatabaseColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendLocalContactCategoriesToRemoteDatabaseColon0Text() As String
            Get
                Return ResourceManager.GetString("FailedToSendLocalContactCategoriesToRemoteDatabaseColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendLocalSecurityGroupsToRemoteDatabaseColon0Text() As String
            Get
                Return ResourceManager.GetString("FailedToSendLocalSecurityGroupsToRemoteDatabaseColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendLocalStationAttributesForStationToRemoteStationColonText() As String
            Get
                Return ResourceManager.GetString("FailedToSendLocalStationAttributesForStationToRemoteStationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendLocalStationRule0ToRemoteDatabaseColon1Text() As String
            Get
                Return ResourceManager.GetString("FailedToSendLocalStationRule0ToRemoteDatabaseColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendMessageAsPreviousMessageStillInProgressText() As String
            Get
                Return ResourceManager.GetString("FailedToSendMessageAsPreviousMessageStillInProgressText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendNoticeToUpdateOutputsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToSendNoticeToUpdateOutputsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendNotificationToValueText() As String
            Get
                Return ResourceManager.GetString("FailedToSendNotificationToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendOurArtistGroup0ToRemoteDatabaseColon1Text() As String
            Get
                Return ResourceManager.GetString("FailedToSendOurArtistGroup0ToRemoteDatabaseColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendOurClock0ToRemoteDatabaseColon1Text() As String
            Get
                Return ResourceManager.GetString("FailedToSendOurClock0ToRemoteDatabaseColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendOurClockAssignment0ToRemoteDatabaseColon1Text() As String
            Get
                Return ResourceManager.GetString("FailedToSendOurClockAssignment0ToRemoteDatabaseColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendOurStationRule0ToRemoteDatabaseColon1Text() As String
            Get
                Return ResourceManager.GetString("FailedToSendOurStationRule0ToRemoteDatabaseColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendTransportFileForMediaId0ToRemoteSite1Text() As String
            Get
                Return ResourceManager.GetString("FailedToSendTransportFileForMediaId0ToRemoteSite1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendValueNotificationText() As String
            Get
                Return ResourceManager.GetString("FailedToSendValueNotificationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToStartMixerConnectionColonText() As String
            Get
                Return ResourceManager.GetString("FailedToStartMixerConnectionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToStartMyriadDatabaseHousekeepingText() As String
            Get
                Return ResourceManager.GetString("FailedToStartMyriadDatabaseHousekeepingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToStartSecurityDatabaseHousekeepingText() As String
            Get
                Return ResourceManager.GetString("FailedToStartSecurityDatabaseHousekeepingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToUnregisterAsSplitControllerTimeoutWaitingForLockText() As String
            Get
                Return ResourceManager.GetString("FailedToUnregisterAsSplitControllerTimeoutWaitingForLockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToValidateContactValueText() As String
            Get
                Return ResourceManager.GetString("FailedToValidateContactValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteAdvertlogsDropboxCredentialsForStation0Text() As String
            Get
                Return ResourceManager.GetString("FailedToWriteAdvertlogsDropboxCredentialsForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteContactValueText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteContactValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteImporterGroupValueText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteImporterGroupValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteMainlogsDropboxCredentialsForStation0Text() As String
            Get
                Return ResourceManager.GetString("FailedToWriteMainlogsDropboxCredentialsForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteNewDatabaseSettingsToRemoteDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteNewDatabaseSettingsToRemoteDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteNewDirectoryDatabaseSettingsToLocalDatabaseColon0Text() As String
            Get
                Return ResourceManager.GetString("FailedToWriteNewDirectoryDatabaseSettingsToLocalDatabaseColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteNewDirectoryDatabaseSettingsToRemoteDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteNewDirectoryDatabaseSettingsToRemoteDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteNewLocalDatabaseSettingsToDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteNewLocalDatabaseSettingsToDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteNewLocalScheduledLogFor1Text() As String
            Get
                Return ResourceManager.GetString("FailedToWriteNewLocalScheduledLogFor1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteNewLocalStationSettingsToDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteNewLocalStationSettingsToDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteNewLocalStationToDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteNewLocalStationToDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteNewMediaRangesToDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteNewMediaRangesToDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteNewRemoteScheduledLogFor1Text() As String
            Get
                Return ResourceManager.GetString("FailedToWriteNewRemoteScheduledLogFor1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteNewStationSettingsToRemoteDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteNewStationSettingsToRemoteDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteNewStationToRemoteDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteNewStationToRemoteDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteNotificationChannelsText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteNotificationChannelsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteOCPBlueskyCredentialsForStationValueText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteOCPBlueskyCredentialsForStationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteOcpFacebookCredentialsForStation0Text() As String
            Get
                Return ResourceManager.GetString("FailedToWriteOcpFacebookCredentialsForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteOCPOutputSettingsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteOCPOutputSettingsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteOCPStationSettingsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteOCPStationSettingsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteRecLogItemsToValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteRecLogItemsToValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteRemoteDatabaseCredentialsForConnectionText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteRemoteDatabaseCredentialsForConnectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteToFileText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteToFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteXmlForForMediaId0ReadyToImport1Text() As String
            Get
                Return ResourceManager.GetString("FailedToWriteXmlForForMediaId0ReadyToImport1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedWhileCheckingForExistingUserInDirectoryNoResultReturnedText() As String
            Get
                Return ResourceManager.GetString("FailedWhileCheckingForExistingUserInDirectoryNoResultReturnedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FaliedToWriteStationInfoValueText() As String
            Get
                Return ResourceManager.GetString("FaliedToWriteStationInfoValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FavouritesNewSetTitleNotSpecifiedText() As String
            Get
                Return ResourceManager.GetString("FavouritesNewSetTitleNotSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FavouritesSetTitleNotSpecifiedText() As String
            Get
                Return ResourceManager.GetString("FavouritesSetTitleNotSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property File0CouldNotBeFoundToImportText() As String
            Get
                Return ResourceManager.GetString("File0CouldNotBeFoundToImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property File0CouldNotBeReadErrorWasReportedAsDoYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("File0CouldNotBeReadErrorWasReportedAsDoYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property File0NotValidMyriadLayoutFileText() As String
            Get
                Return ResourceManager.GetString("File0NotValidMyriadLayoutFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileExportPreferencesColonText() As String
            Get
                Return ResourceManager.GetString("FileExportPreferencesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileHasBeenImportedInto0DoYouWantToSeeThisOnMediaGridViewQuestionText() As String
            Get
                Return ResourceManager.GetString("FileHasBeenImportedInto0DoYouWantToSeeThisOnMediaGridViewQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileWasNotFoundOrCouldNotBeReadText() As String
            Get
                Return ResourceManager.GetString("FileWasNotFoundOrCouldNotBeReadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileYouChoseValueCannotBeFoundText() As String
            Get
                Return ResourceManager.GetString("FileYouChoseValueCannotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillBackgroundOfMediaItemWithColorsText() As String
            Get
                Return ResourceManager.GetString("FillBackgroundOfMediaItemWithColorsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillPadWithSelectionItemsChosenUsingMyriadScheduleText() As String
            Get
                Return ResourceManager.GetString("FillPadWithSelectionItemsChosenUsingMyriadScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillPreviewWithColourText() As String
            Get
                Return ResourceManager.GetString("FillPreviewWithColourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillThisHourFromParentStationMenuText() As String
            Get
                Return ResourceManager.GetString("FillThisHourFromParentStationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillThisHourUsingMyriadScheduleMenuText() As String
            Get
                Return ResourceManager.GetString("FillThisHourUsingMyriadScheduleMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillUsingMyriadScheduleText() As String
            Get
                Return ResourceManager.GetString("FillUsingMyriadScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FillWithColourText() As String
            Get
                Return ResourceManager.GetString("FillWithColourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FilterColonText() As String
            Get
                Return ResourceManager.GetString("FilterColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FiltersText() As String
            Get
                Return ResourceManager.GetString("FiltersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindDuplicateDescriptionsText() As String
            Get
                Return ResourceManager.GetString("FindDuplicateDescriptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindDuplicateExternalReferencesText() As String
            Get
                Return ResourceManager.GetString("FindDuplicateExternalReferencesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindDuplicateTitlesArtistsText() As String
            Get
                Return ResourceManager.GetString("FindDuplicateTitlesArtistsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindDuplicateTitlesText() As String
            Get
                Return ResourceManager.GetString("FindDuplicateTitlesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindFirstAvailableMediaIdAfterValueText() As String
            Get
                Return ResourceManager.GetString("FindFirstAvailableMediaIdAfterValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindFirstAvailableMediaIdOfTypeValueText() As String
            Get
                Return ResourceManager.GetString("FindFirstAvailableMediaIdOfTypeValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindFirstAvailablePersanalMediaIdText() As String
            Get
                Return ResourceManager.GetString("FindFirstAvailablePersanalMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindFirstAvailablePersonalMediaIdText() As String
            Get
                Return ResourceManager.GetString("FindFirstAvailablePersonalMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindingExtroEllipsisText() As String
            Get
                Return ResourceManager.GetString("FindingExtroEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindingFirstStationsOfTypeValueText() As String
            Get
                Return ResourceManager.GetString("FindingFirstStationsOfTypeValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindingTimezoneId0FromClockviewSectionLayoutFileText() As String
            Get
                Return ResourceManager.GetString("FindingTimezoneId0FromClockviewSectionLayoutFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindNextEmptyItemText() As String
            Get
                Return ResourceManager.GetString("FindNextEmptyItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindNextEmptyMediaItemTooltip() As String
            Get
                Return ResourceManager.GetString("FindNextEmptyMediaItemTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirstArtistColonText() As String
            Get
                Return ResourceManager.GetString("FirstArtistColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirstItemInPacketNotSuitableMyriadScheduleCanDigIntoPacketUntilFindsSuitableItemText() As String
            Get
                Return ResourceManager.GetString("FirstItemInPacketNotSuitableMyriadScheduleCanDigIntoPacketUntilFindsSuitableItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirstReleaseYearColonText() As String
            Get
                Return ResourceManager.GetString("FirstReleaseYearColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirstTimeGroupHasBeenUsedNothingWillBeImportedItemsModifiedAfterNowWillBeImportedNextTimeText() As String
            Get
                Return ResourceManager.GetString("FirstTimeGroupHasBeenUsedNothingWillBeImportedItemsModifiedAfterNowWillBeImportedNextTimeT" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirstTimesGroupHasBeenUsedNothingWillBeImportedAnyNewItemsAddedAfterNowWillBeImportedTheNextTimeText() As String
            Get
                Return ResourceManager.GetString("FirstTimesGroupHasBeenUsedNothingWillBeImportedAnyNewItemsAddedAfterNowWillBeImportedTheNe" &
                        "xtTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirstTimeThisGroupHasBeenUsedNothingWillBeExportedThisTimeItemsModifiedAfterNowWillBeExportedNextTimeText() As String
            Get
                Return ResourceManager.GetString("FirstTimeThisGroupHasBeenUsedNothingWillBeExportedThisTimeItemsModifiedAfterNowWillBeExpor" &
                        "tedNextTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirstTimeThisGroupHasBeenUsedNothingWillBeExportedThisTimeNewItemsAddedAfterNowWillBeExportedNextText() As String
            Get
                Return ResourceManager.GetString("FirstTimeThisGroupHasBeenUsedNothingWillBeExportedThisTimeNewItemsAddedAfterNowWillBeExport" &
                        "edNextText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FixDurationDiscrepanciesSelectedMediaItemsText() As String
            Get
                Return ResourceManager.GetString("FixDurationDiscrepanciesSelectedMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FixTimingText() As String
            Get
                Return ResourceManager.GetString("FixTimingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FlangerText() As String
            Get
                Return ResourceManager.GetString("FlangerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FlangingEllipsisText() As String
            Get
                Return ResourceManager.GetString("FlangingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FollowingItemsAlreadyExistInRemoteMediaItemsListSoHaveBeenSkipped0Text() As String
            Get
                Return ResourceManager.GetString("FollowingItemsAlreadyExistInRemoteMediaItemsListSoHaveBeenSkipped0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FollowingKeyboardShortcutsAreAvailableColonText() As String
            Get
                Return ResourceManager.GetString("FollowingKeyboardShortcutsAreAvailableColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property For14DaysMenuText() As String
            Get
                Return ResourceManager.GetString("For14DaysMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property For2DaysMenuText() As String
            Get
                Return ResourceManager.GetString("For2DaysMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property For7DaysMenuText() As String
            Get
                Return ResourceManager.GetString("For7DaysMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForceDisconnectingSessionViaRemoteText() As String
            Get
                Return ResourceManager.GetString("ForceDisconnectingSessionViaRemoteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForceReDownloadExistingItemsColonText() As String
            Get
                Return ResourceManager.GetString("ForceReDownloadExistingItemsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForSpecificStationColonText() As String
            Get
                Return ResourceManager.GetString("ForSpecificStationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FoundExistingUpToDateTransportFile0Text() As String
            Get
                Return ResourceManager.GetString("FoundExistingUpToDateTransportFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrameText() As String
            Get
                Return ResourceManager.GetString("FrameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FromMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("FromMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FromMediaItemValueParenthesesText() As String
            Get
                Return ResourceManager.GetString("FromMediaItemValueParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FullScreenMenuText() As String
            Get
                Return ResourceManager.GetString("FullScreenMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FullyLoadTheMediaReadyForEditingText() As String
            Get
                Return ResourceManager.GetString("FullyLoadTheMediaReadyForEditingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeneratePeakFileText() As String
            Get
                Return ResourceManager.GetString("GeneratePeakFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeneratingAILinksFromValueToValueText() As String
            Get
                Return ResourceManager.GetString("GeneratingAILinksFromValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeneratingScriptText() As String
            Get
                Return ResourceManager.GetString("GeneratingScriptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetHelpMoreInformationAboutMediaPacketsTooltip() As String
            Get
                Return ResourceManager.GetString("GetHelpMoreInformationAboutMediaPacketsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetMediaItemFilenameForValueText() As String
            Get
                Return ResourceManager.GetString("GetMediaItemFilenameForValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingCurrentUserFromMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("GettingCurrentUserFromMyriadPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingListSelectedArtistGroupsText() As String
            Get
                Return ResourceManager.GetString("GettingListSelectedArtistGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingLogInsertSequenceText() As String
            Get
                Return ResourceManager.GetString("GettingLogInsertSequenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingLogItemSequenceText() As String
            Get
                Return ResourceManager.GetString("GettingLogItemSequenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingSettingsFromMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("GettingSettingsFromMyriadPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GoBackToPreviousLocationText() As String
            Get
                Return ResourceManager.GetString("GoBackToPreviousLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GoOnToNextItemInScheduledLogText() As String
            Get
                Return ResourceManager.GetString("GoOnToNextItemInScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GoPressedReasonColon0Text() As String
            Get
                Return ResourceManager.GetString("GoPressedReasonColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GotoHourTooltip() As String
            Get
                Return ResourceManager.GetString("GotoHourTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GoToInListViewText() As String
            Get
                Return ResourceManager.GetString("GoToInListViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GoToInTimeViewText() As String
            Get
                Return ResourceManager.GetString("GoToInTimeViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GotoText() As String
            Get
                Return ResourceManager.GetString("GotoText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
