Namespace My.Resources
Partial Public Class DatabaseResources

    Public Shared ReadOnly Property GettingConnectionToDatabaseToSaveClock0Text() As String
        Get
            Return ResourceManager.GetString("GettingConnectionToDatabaseToSaveClock0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingConnectionToDatabaseToSearchItemsMatching0From1To2FromDatabaseErrorText() As String
        Get
            Return ResourceManager.GetString("GettingConnectionToDatabaseToSearchItemsMatching0From1To2FromDatabaseErrorText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingConnectionToDatabaseToSetNewDefaultClockAssignmentSetsForStation0Text() As String
        Get
            Return ResourceManager.GetString("GettingConnectionToDatabaseToSetNewDefaultClockAssignmentSetsForStation0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingConnectionToDatabaseToUpdateStationAttributesText() As String
        Get
            Return ResourceManager.GetString("GettingConnectionToDatabaseToUpdateStationAttributesText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingConnectionToDatabaseToWriteArtistGroupInfoText() As String
        Get
            Return ResourceManager.GetString("GettingConnectionToDatabaseToWriteArtistGroupInfoText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingConnectionToDatabaseToWriteMediaItem0Text() As String
        Get
            Return ResourceManager.GetString("GettingConnectionToDatabaseToWriteMediaItem0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingConnectionToMyriadDatabaseToReadStationSettingsText() As String
        Get
            Return ResourceManager.GetString("GettingConnectionToMyriadDatabaseToReadStationSettingsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingConnectionToReadStationSettingsForStationIdFromDatabaseText() As String
        Get
            Return ResourceManager.GetString("GettingConnectionToReadStationSettingsForStationIdFromDatabaseText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingDatabaseConnectionToCheckGuidsInTablesText() As String
        Get
            Return ResourceManager.GetString("GettingDatabaseConnectionToCheckGuidsInTablesText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingDatabaseConnectionToCreateDefaultStationAttributesEGCategoriesEtcText() As String
        Get
            Return ResourceManager.GetString("GettingDatabaseConnectionToCreateDefaultStationAttributesEGCategoriesEtcText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingDatabaseConnectionToDeleteNotificationSubscriptionsText() As String
        Get
            Return ResourceManager.GetString("GettingDatabaseConnectionToDeleteNotificationSubscriptionsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingDatabaseConnectionToDeleteStationAttribute0Text() As String
        Get
            Return ResourceManager.GetString("GettingDatabaseConnectionToDeleteStationAttribute0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingDatabaseConnectionToWriteNotificationChannelsText() As String
        Get
            Return ResourceManager.GetString("GettingDatabaseConnectionToWriteNotificationChannelsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingDatabaseConnectionToWriteNotificationSubscriptionsText() As String
        Get
            Return ResourceManager.GetString("GettingDatabaseConnectionToWriteNotificationSubscriptionsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingDatabaseConnectionToWriteSplitGroupsText() As String
        Get
            Return ResourceManager.GetString("GettingDatabaseConnectionToWriteSplitGroupsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingDatabaseConnectionToWriteStationAttribute0Text() As String
        Get
            Return ResourceManager.GetString("GettingDatabaseConnectionToWriteStationAttribute0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingDatabaseConnectionToWriteStationInfo0Text() As String
        Get
            Return ResourceManager.GetString("GettingDatabaseConnectionToWriteStationInfo0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingLogDatabaseReaderText() As String
        Get
            Return ResourceManager.GetString("GettingLogDatabaseReaderText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingLogSqlDatabaseReaderText() As String
        Get
            Return ResourceManager.GetString("GettingLogSqlDatabaseReaderText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GettingTransactionObjectToAddAnHourToLog0Text() As String
        Get
            Return ResourceManager.GetString("GettingTransactionObjectToAddAnHourToLog0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GetTrackDetailsFailedText() As String
        Get
            Return ResourceManager.GetString("GetTrackDetailsFailedText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GetTracksFailedText() As String
        Get
            Return ResourceManager.GetString("GetTracksFailedText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GoalBasedSimpleWithBracketsText() As String
        Get
            Return ResourceManager.GetString("GoalBasedSimpleWithBracketsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GoogleDoesNotSupportVoiceModelsText() As String
        Get
            Return ResourceManager.GetString("GoogleDoesNotSupportVoiceModelsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GoToThePlayoutIntegrationWebpageOnTheGaldeLioAdminPortalText() As String
        Get
            Return ResourceManager.GetString("GoToThePlayoutIntegrationWebpageOnTheGaldeLioAdminPortalText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GptLinksRequiresOpenAiOrAzureSubscriptionText() As String
        Get
            Return ResourceManager.GetString("GptLinksRequiresOpenAiOrAzureSubscriptionText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GridText() As String
        Get
            Return ResourceManager.GetString("GridText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GroupColon0Text() As String
        Get
            Return ResourceManager.GetString("GroupColon0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GroupNameText() As String
        Get
            Return DatabaseResources.ResourceManager.GetString("GroupNameText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GroupRangeTitleColonText() As String
        Get
            Return ResourceManager.GetString("GroupRangeTitleColonText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Groups0To1Text() As String
        Get
            Return ResourceManager.GetString("Groups0To1Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property GroupsText() As String
        Get
            Return ResourceManager.GetString("GroupsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HardwareAbbrEndText() As String
        Get
            Return ResourceManager.GetString("HardwareAbbrEndText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HardwareSettingsText() As String
        Get
            Return ResourceManager.GetString("HardwareSettingsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HardwareText() As String
        Get
            Return ResourceManager.GetString("HardwareText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HighlightHoursText() As String
        Get
            Return ResourceManager.GetString("HighlightHoursText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Hour0CouldNotBeImportedFromLogFilesDoYouWantToScheduleUsingMyriadScheduleInsteadQuestionText() As String
        Get
            Return ResourceManager.GetString("Hour0CouldNotBeImportedFromLogFilesDoYouWantToScheduleUsingMyriadScheduleInsteadQuestionText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HourAlreadyExistsInDestinationStation0Text() As String
        Get
            Return ResourceManager.GetString("HourAlreadyExistsInDestinationStation0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HourCompletedText() As String
        Get
            Return ResourceManager.GetString("HourCompletedText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HourCouldNotBeCopiedFromParentLog122ContinueImportingSchedulingTryUsingLogFileImportMyriadScheduleInsteadQuestionText() As String
        Get
            Return ResourceManager.GetString("HourCouldNotBeCopiedFromParentLog122ContinueImportingSchedulingTryUsingLogFileImportMyriadScheduleInsteadQuestionText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HourInformationText() As String
        Get
            Return ResourceManager.GetString("HourInformationText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HourlyScheduleText() As String
        Get
            Return ResourceManager.GetString("HourlyScheduleText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HourMissingFromScheduledLogText() As String
        Get
            Return ResourceManager.GetString("HourMissingFromScheduledLogText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HourNotFoundInLog0Text() As String
        Get
            Return ResourceManager.GetString("HourNotFoundInLog0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Hours0To1CouldNotBeImportedFromLogFilesDoYouWantToScheduleUsingMyriadScheduleInsteadQuestionText() As String
        Get
            Return ResourceManager.GetString("Hours0To1CouldNotBeImportedFromLogFilesDoYouWantToScheduleUsingMyriadScheduleInsteadQuestionText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HoursAlreadyInLogColon0Text() As String
        Get
            Return ResourceManager.GetString("HoursAlreadyInLogColon0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HourWasImportedText() As String
        Get
            Return ResourceManager.GetString("HourWasImportedText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HourWasScheduledText() As String
        Get
            Return ResourceManager.GetString("HourWasScheduledText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HourWhenRunText() As String
        Get
            Return ResourceManager.GetString("HourWhenRunText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HTTPServiceConnectionRequiredForMyriadPlayoutRemoteText() As String
        Get
            Return ResourceManager.GetString("HTTPServiceConnectionRequiredForMyriadPlayoutRemoteText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property HTTPServiceConnectionsOnTCPPortColonText() As String
        Get
            Return ResourceManager.GetString("HTTPServiceConnectionsOnTCPPortColonText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IdAlreadyInUseText() As String
        Get
            Return ResourceManager.GetString("IdAlreadyInUseText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IDNotFoundParenthesesText() As String
        Get
            Return ResourceManager.GetString("IDNotFoundParenthesesText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IfJustChangedSettingNeedToRestartMyriadText() As String
        Get
            Return ResourceManager.GetString("IfJustChangedSettingNeedToRestartMyriadText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IfYouDonTHaveAnEnablerCodeYetAndYouAreJustEvaluatingThenClickNextText() As String
        Get
            Return ResourceManager.GetString("IfYouDonTHaveAnEnablerCodeYetAndYouAreJustEvaluatingThenClickNextText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImageFileMustBeStoredWithinMyriadDataLocationValueText() As String
        Get
            Return ResourceManager.GetString("ImageFileMustBeStoredWithinMyriadDataLocationValueText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImageFilenameCannotContainAnyPathInformationMustBeStoredWithinMyriadDataLocationValueText() As String
        Get
            Return ResourceManager.GetString("ImageFilenameCannotContainAnyPathInformationMustBeStoredWithinMyriadDataLocationValueText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImageFilenameNoteImageMustBeStoredWithinMyriadDataLocationText() As String
        Get
            Return ResourceManager.GetString("ImageFilenameNoteImageMustBeStoredWithinMyriadDataLocationText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImageNotFoundText() As String
        Get
            Return ResourceManager.GetString("ImageNotFoundText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportAllCategoryCharacteristicEtcNamesFromAnRcsSelectorDatabaseText() As String
        Get
            Return ResourceManager.GetString("ImportAllCategoryCharacteristicEtcNamesFromAnRcsSelectorDatabaseText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportAllCategoryCharacteristicEtcNamesFromMusic1DatabaseText() As String
        Get
            Return ResourceManager.GetString("ImportAllCategoryCharacteristicEtcNamesFromMusic1DatabaseText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportAllCategoryCharacteristicEtcNamesFromMyriadV4SeText() As String
        Get
            Return ResourceManager.GetString("ImportAllCategoryCharacteristicEtcNamesFromMyriadV4SeText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportAllCategoryCharacteristicEtcNamesFromIxdeLinDatabaseText() As String
        Get
            Return ResourceManager.GetString("ImportAllCategoryCharacteristicEtcNamesFromIxdeLinDatabaseText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportAllClocksAndClockAssignmentSetsFromIxdeLinDatabaseText() As String
        Get
            Return ResourceManager.GetString("ImportAllClocksAndClockAssignmentSetsFromIxdeLinDatabaseText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportantScheduledMyriadTasksPerformedByMyriadManagementServiceThisMustBeInstalledRunningText() As String
        Get
            Return ResourceManager.GetString("ImportantScheduledMyriadTasksPerformedByMyriadManagementServiceThisMustBeInstalledRunningText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportantThisWillRemoveAnyExistingCategoryEtcAssignmentsOnMediaItemsThatYouHaveAlreadyDoneWithinThisStationResetThemToBeSameAsInStationYouCopyFromText() As String
        Get
            Return ResourceManager.GetString("ImportantThisWillRemoveAnyExistingCategoryEtcAssignmentsOnMediaItemsThatYouHaveAlreadyDoneWithinThisStationResetThemToBeSameAsInStationYouCopyFromText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportAudioFileIntoMediaFailedValueErrorText() As String
        Get
            Return ResourceManager.GetString("ImportAudioFileIntoMediaFailedValueErrorText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportCategoryCharacteristicEtcNamesFromAnExcelSpreadsheetText() As String
        Get
            Return ResourceManager.GetString("ImportCategoryCharacteristicEtcNamesFromAnExcelSpreadsheetText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportCategoryCharacteristicEtcNamesFromCsvOrTextFileText() As String
        Get
            Return ResourceManager.GetString("ImportCategoryCharacteristicEtcNamesFromCsvOrTextFileText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportCategoryText() As String
        Get
            Return ResourceManager.GetString("ImportCategoryText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportCategoryTypeStyleEtcNamesFromMyriadV4OrSeDatabaseText() As String
        Get
            Return ResourceManager.GetString("ImportCategoryTypeStyleEtcNamesFromMyriadV4OrSeDatabaseText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportClockAssignmentFromFileMenuText() As String
        Get
            Return ResourceManager.GetString("ImportClockAssignmentFromFileMenuText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportClockAssignmentGridTooltipTitle() As String
        Get
            Return ResourceManager.GetString("ImportClockAssignmentGridTooltipTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportClockFromFileMenuText() As String
        Get
            Return ResourceManager.GetString("ImportClockFromFileMenuText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportClockFromPreviouslyExportedFileTooltip() As String
        Get
            Return ResourceManager.GetString("ImportClockFromPreviouslyExportedFileTooltip", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportClocksAndClockAssignmentsText() As String
        Get
            Return ResourceManager.GetString("ImportClocksAndClockAssignmentsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportClocksAndText() As String
        Get
            Return ResourceManager.GetString("ImportClocksAndText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportClocksAssignmentsText() As String
        Get
            Return ResourceManager.GetString("ImportClocksAssignmentsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportClocksFromAutotrackV4Text() As String
        Get
            Return ResourceManager.GetString("ImportClocksFromAutotrackV4Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportClocksFromPlayitLiveDatabaseTooltip() As String
        Get
            Return ResourceManager.GetString("ImportClocksFromPlayitLiveDatabaseTooltip", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportClockTooltip() As String
        Get
            Return ResourceManager.GetString("ImportClockTooltip", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportedAudioCanBeNormalisedAutoExtroAutoTopText() As String
        Get
            Return ResourceManager.GetString("ImportedAudioCanBeNormalisedAutoExtroAutoTopText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportedFromLogFile0Text() As String
        Get
            Return ResourceManager.GetString("ImportedFromLogFile0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportedSettingsFromParentStationValueText() As String
        Get
            Return ResourceManager.GetString("ImportedSettingsFromParentStationValueText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportedText() As String
        Get
            Return ResourceManager.GetString("ImportedText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportedWrittenSuccessfullyText() As String
        Get
            Return ResourceManager.GetString("ImportedWrittenSuccessfullyText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportFilesUsingImportWizardText() As String
        Get
            Return ResourceManager.GetString("ImportFilesUsingImportWizardText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportFromAnRcsSelectorDatabaseText() As String
        Get
            Return ResourceManager.GetString("ImportFromAnRcsSelectorDatabaseText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportFromAutotrackAdvertManagerText() As String
        Get
            Return ResourceManager.GetString("ImportFromAutotrackAdvertManagerText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportFromAutotrackTooltipTitle() As String
        Get
            Return ResourceManager.GetString("ImportFromAutotrackTooltipTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportFromIlmText() As String
        Get
            Return ResourceManager.GetString("ImportFromIlmText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportFromMusic1DatabaseText() As String
        Get
            Return ResourceManager.GetString("ImportFromMusic1DatabaseText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportFromMyriadV4SeText() As String
        Get
            Return ResourceManager.GetString("ImportFromMyriadV4SeText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportFromIxdeLinDatabaseText() As String
        Get
            Return ResourceManager.GetString("ImportFromIxdeLinDatabaseText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportFromPlayitLiveText() As String
        Get
            Return ResourceManager.GetString("ImportFromPlayitLiveText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportFromRcsSelectorV15DatabaseText() As String
        Get
            Return ResourceManager.GetString("ImportFromRcsSelectorV15DatabaseText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportFromText() As String
        Get
            Return ResourceManager.GetString("ImportFromText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportFromThirdPartyText() As String
        Get
            Return ResourceManager.GetString("ImportFromThirdPartyText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Importing0EllipsisText() As String
        Get
            Return ResourceManager.GetString("Importing0EllipsisText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Importing0IntoMedia1Text() As String
        Get
            Return ResourceManager.GetString("Importing0IntoMedia1Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Importing0of1Text() As String
        Get
            Return ResourceManager.GetString("Importing0of1Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Importing0Text() As String
        Get
            Return ResourceManager.GetString("Importing0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingAnImageStreamInto0ForMediaIdText() As String
        Get
            Return ResourceManager.GetString("ImportingAnImageStreamInto0ForMediaIdText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingAttributesFromTheMAirListDatabaseText() As String
        Get
            Return ResourceManager.GetString("ImportingAttributesFromTheMAirListDatabaseText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingAudioFor0Text() As String
        Get
            Return ResourceManager.GetString("ImportingAudioFor0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingAudioMetadataText() As String
        Get
            Return ResourceManager.GetString("ImportingAudioMetadataText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingClocksFromPlayitLiveDatabaseErrorText() As String
        Get
            Return ResourceManager.GetString("ImportingClocksFromPlayitLiveDatabaseErrorText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingFilesText() As String
        Get
            Return ResourceManager.GetString("ImportingFilesText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingFromExcelText() As String
        Get
            Return ResourceManager.GetString("ImportingFromExcelText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingFromMediaPackItem0Of1Text() As String
        Get
            Return ResourceManager.GetString("ImportingFromMediaPackItem0Of1Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingImageFile0Into1ForMediaIdText() As String
        Get
            Return ResourceManager.GetString("ImportingImageFile0Into1ForMediaIdText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingImageFromHttpsGaldeLioText() As String
        Get
            Return ResourceManager.GetString("ImportingImageFromHttpsGaldeLioText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingImageValueText() As String
        Get
            Return ResourceManager.GetString("ImportingImageValueText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingMedia0EllipsisText() As String
        Get
            Return ResourceManager.GetString("ImportingMedia0EllipsisText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingMixdownText() As String
        Get
            Return ResourceManager.GetString("ImportingMixdownText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingPreviousVersionEllipsisText() As String
        Get
            Return ResourceManager.GetString("ImportingPreviousVersionEllipsisText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingRemoteText() As String
        Get
            Return ResourceManager.GetString("ImportingRemoteText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportingValueText() As String
        Get
            Return ResourceManager.GetString("ImportingValueText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportIntoMediaItemsSequentiallyText() As String
        Get
            Return ResourceManager.GetString("ImportIntoMediaItemsSequentiallyText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLayoutFromFileText() As String
        Get
            Return ResourceManager.GetString("ImportLayoutFromFileText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLinksText() As String
        Get
            Return ResourceManager.GetString("ImportLinksText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLinkText() As String
        Get
            Return ResourceManager.GetString("ImportLinkText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLogFromLogFilesText() As String
        Get
            Return ResourceManager.GetString("ImportLogFromLogFilesText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLogFromLogFileWithSimpleRulesToFallbackOnLogImportFileMissingTooltip() As String
        Get
            Return ResourceManager.GetString("ImportLogFromLogFileWithSimpleRulesToFallbackOnLogImportFileMissingTooltip", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportMediaFileOntoMediawallText() As String
        Get
            Return ResourceManager.GetString("ImportMediaFileOntoMediawallText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportMediaFilesText() As String
        Get
            Return ResourceManager.GetString("ImportMediaFilesText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportMediaPackText() As String
        Get
            Return ResourceManager.GetString("ImportMediaPackText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportMediaSummaryText() As String
        Get
            Return ResourceManager.GetString("ImportMediaSummaryText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportMediaText() As String
        Get
            Return ResourceManager.GetString("ImportMediaText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportMediaWizardText() As String
        Get
            Return ResourceManager.GetString("ImportMediaWizardText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportMyriadTaskText() As String
        Get
            Return ResourceManager.GetString("ImportMyriadTaskText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportNewAdvertText() As String
        Get
            Return ResourceManager.GetString("ImportNewAdvertText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportNewBasicMediaItemText() As String
        Get
            Return ResourceManager.GetString("ImportNewBasicMediaItemText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportNewPersonalMediaItemText() As String
        Get
            Return ResourceManager.GetString("ImportNewPersonalMediaItemText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportOnlyThe0NamesFromAutoTrackText() As String
        Get
            Return ResourceManager.GetString("ImportOnlyThe0NamesFromAutoTrackText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportOtherEllipsisText() As String
        Get
            Return ResourceManager.GetString("ImportOtherEllipsisText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportParseErrorsText() As String
        Get
            Return ResourceManager.GetString("ImportParseErrorsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportReportFilenamePrefixText() As String
        Get
            Return ResourceManager.GetString("ImportReportFilenamePrefixText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportReportHasBeenSavedToValueDoYouWantToSeeInExplorerQuestionText() As String
        Get
            Return ResourceManager.GetString("ImportReportHasBeenSavedToValueDoYouWantToSeeInExplorerQuestionText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportResultsText() As String
        Get
            Return ResourceManager.GetString("ImportResultsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportsClockAssignmentsFromPreviouslyExportedFileTooltip() As String
        Get
            Return ResourceManager.GetString("ImportsClockAssignmentsFromPreviouslyExportedFileTooltip", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportSettingsFromParentText() As String
        Get
            Return ResourceManager.GetString("ImportSettingsFromParentText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportsMediaFilesAndOrMetadataIntoMyriadText() As String
        Get
            Return ResourceManager.GetString("ImportsMediaFilesAndOrMetadataIntoMyriadText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportSongLinkAdvertCategoryTypeEtcNamesFromMyriadV4SeDatabaseAsWellAsAdvertCollisionNamesAsAdvertTagsTooltip() As String
        Get
            Return ResourceManager.GetString("ImportSongLinkAdvertCategoryTypeEtcNamesFromMyriadV4SeDatabaseAsWellAsAdvertCollisionNamesAsAdvertTagsTooltip", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportSongsText() As String
        Get
            Return ResourceManager.GetString("ImportSongsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportSongText() As String
        Get
            Return ResourceManager.GetString("ImportSongText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InactiveWithBracketsText() As String
        Get
            Return ResourceManager.GetString("InactiveWithBracketsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IncludeItemsThatWereOnlyPreviewedTooltip() As String
        Get
            Return ResourceManager.GetString("IncludeItemsThatWereOnlyPreviewedTooltip", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IncludeNextSongNameArtistColonText() As String
        Get
            Return ResourceManager.GetString("IncludeNextSongNameArtistColonText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IncludePreviewsText() As String
        Get
            Return ResourceManager.GetString("IncludePreviewsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IncludePreviousSongNameArtistColonText() As String
        Get
            Return ResourceManager.GetString("IncludePreviousSongNameArtistColonText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IncludeTheStationNameColonText() As String
        Get
            Return ResourceManager.GetString("IncludeTheStationNameColonText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IncludeTheStationStraplineTaglineColonText() As String
        Get
            Return ResourceManager.GetString("IncludeTheStationStraplineTaglineColonText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IncludeTracklistText() As String
        Get
            Return ResourceManager.GetString("IncludeTracklistText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IncludingAnyStartFinishMediaItemsWithBracketsText() As String
        Get
            Return ResourceManager.GetString("IncludingAnyStartFinishMediaItemsWithBracketsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IndexNameText() As String
        Get
            Return ResourceManager.GetString("IndexNameText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InformationIfThereAreNoResultsShownDoNotHaveEnoughPermissionsToAnalyseDatabaseFilesText() As String
        Get
            Return ResourceManager.GetString("InformationIfThereAreNoResultsShownDoNotHaveEnoughPermissionsToAnalyseDatabaseFilesText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InformationSpaceColonText() As String
        Get
            Return ResourceManager.GetString("InformationSpaceColonText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InformationYouShouldConsiderUsingSqlRebuildIndexOptionMoreThan0FragmentationContactGaldeLioForInformationOnScriptsThatCanDoThisAutomaticallyText() As String
        Get
            Return ResourceManager.GetString("InformationYouShouldConsiderUsingSqlRebuildIndexOptionMoreThan0FragmentationContactGaldeLioForInformationOnScriptsThatCanDoThisAutomaticallyText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InfoThereAreNoAdvertsThatCanBeScheduledIntoValueForStageValueText() As String
        Get
            Return ResourceManager.GetString("InfoThereAreNoAdvertsThatCanBeScheduledIntoValueForStageValueText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InitialDatabaseSetupCannotRunThereAreAlreadyMediaItemsOnMediawallText() As String
        Get
            Return ResourceManager.GetString("InitialDatabaseSetupCannotRunThereAreAlreadyMediaItemsOnMediawallText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InitialisingCustomtab1ProviderText() As String
        Get
            Return ResourceManager.GetString("InitialisingCustomtab1ProviderText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InitialisingEllipsisText() As String
        Get
            Return ResourceManager.GetString("InitialisingEllipsisText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InitialisingTrafficProviderText() As String
        Get
            Return ResourceManager.GetString("InitialisingTrafficProviderText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InsertAReplacementTagMenuText() As String
        Get
            Return ResourceManager.GetString("InsertAReplacementTagMenuText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InsertingNewLogItem0InHourNoFreeSpacesLeftText() As String
        Get
            Return ResourceManager.GetString("InsertingNewLogItem0InHourNoFreeSpacesLeftText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InsertingNewValueForStationSetting0Text() As String
        Get
            Return ResourceManager.GetString("InsertingNewValueForStationSetting0Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InsertNewItemText() As String
        Get
            Return ResourceManager.GetString("InsertNewItemText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InsertPlaceholderTagForInfoToBeReplacedWithLiveInfoTooltip() As String
        Get
            Return ResourceManager.GetString("InsertPlaceholderTagForInfoToBeReplacedWithLiveInfoTooltip", resourceCulture)
        End Get
    End Property
End Class
End Namespace
