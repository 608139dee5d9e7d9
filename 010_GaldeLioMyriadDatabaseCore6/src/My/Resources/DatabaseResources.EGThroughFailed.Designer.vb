Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    Partial Public Class DatabaseResources
        
        Public Shared ReadOnly Property EGMinus1000WouldChangeMediaId1234To234Text() As String
            Get
                Return ResourceManager.GetString("EGMinus1000WouldChangeMediaId1234To234Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EGMyPlayoutAutomationSystemWatermarkText() As String
            Get
                Return ResourceManager.GetString("EGMyPlayoutAutomationSystemWatermarkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EGMyRemoteSiteText() As String
            Get
                Return ResourceManager.GetString("EGMyRemoteSiteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EgMyriadImports2Text() As String
            Get
                Return ResourceManager.GetString("EgMyriadImports2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EGMyriadimportsText() As String
            Get
                Return ResourceManager.GetString("EGMyriadimportsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EgMyStationName1Text() As String
            Get
                Return ResourceManager.GetString("EgMyStationName1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EGRemoteMystationComOrMystationnameMyriadanywhereComText() As String
            Get
                Return ResourceManager.GetString("EGRemoteMystationComOrMystationnameMyriadanywhereComText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EGYourNumber1HitMusicStationText() As String
            Get
                Return ResourceManager.GetString("EGYourNumber1HitMusicStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EmailChannelSettingsText() As String
            Get
                Return ResourceManager.GetString("EmailChannelSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EmailRequiredText() As String
            Get
                Return ResourceManager.GetString("EmailRequiredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EmptyingWorkingFolder0ToPrepareTransportFile1IntoText() As String
            Get
                Return ResourceManager.GetString("EmptyingWorkingFolder0ToPrepareTransportFile1IntoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EmptyingWorkingFolder0ToUnpackTransportFile1IntoText() As String
            Get
                Return ResourceManager.GetString("EmptyingWorkingFolder0ToUnpackTransportFile1IntoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableAudioMonitorText() As String
            Get
                Return ResourceManager.GetString("EnableAudioMonitorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnabledFeaturesForStationValueColonText() As String
            Get
                Return ResourceManager.GetString("EnabledFeaturesForStationValueColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableForRemoteMediaBrowseDownloadText() As String
            Get
                Return ResourceManager.GetString("EnableForRemoteMediaBrowseDownloadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnablingSqlNotificationsForDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("EnablingSqlNotificationsForDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EncoDadOnlyAllowsFilesUpTo8CharactersLongFollowedByFileExtensionText() As String
            Get
                Return ResourceManager.GetString("EncoDadOnlyAllowsFilesUpTo8CharactersLongFollowedByFileExtensionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EncoderExternalReferenceColonText() As String
            Get
                Return ResourceManager.GetString("EncoderExternalReferenceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndIdText() As String
            Get
                Return ResourceManager.GetString("EndIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndMediaIdHigherThanMaxForCurrentDatabaseWarningText() As String
            Get
                Return ResourceManager.GetString("EndMediaIdHigherThanMaxForCurrentDatabaseWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndMediaIdLessThanStartMediaIdWarningText() As String
            Get
                Return ResourceManager.GetString("EndMediaIdLessThanStartMediaIdWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndMediaIdMustBeBetween1AndValueText() As String
            Get
                Return ResourceManager.GetString("EndMediaIdMustBeBetween1AndValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndMediaIdMustBeHigherThanStartMediaIdText() As String
            Get
                Return ResourceManager.GetString("EndMediaIdMustBeHigherThanStartMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndText() As String
            Get
                Return ResourceManager.GetString("EndText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndTimeBeforeStartTimeText() As String
            Get
                Return ResourceManager.GetString("EndTimeBeforeStartTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndYearText() As String
            Get
                Return ResourceManager.GetString("EndYearText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterApiKeyForTunnelServiceExplanationText() As String
            Get
                Return ResourceManager.GetString("EnterApiKeyForTunnelServiceExplanationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterDescriptionWatermarkText() As String
            Get
                Return ResourceManager.GetString("EnterDescriptionWatermarkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterFilenameIncludingNetworkLocationWithExampleOrDragDropFileText() As String
            Get
                Return ResourceManager.GetString("EnterFilenameIncludingNetworkLocationWithExampleOrDragDropFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterIlmAlbumTrackIdNumbersSeparatedBySpaceOrHyphenEGAlbumidTracknumberEG123451Text() As String
            Get
                Return ResourceManager.GetString("EnterIlmAlbumTrackIdNumbersSeparatedBySpaceOrHyphenEGAlbumidTracknumberEG123451Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterNameForNewTagColonText() As String
            Get
                Return ResourceManager.GetString("EnterNameForNewTagColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterNameForThisNewSetColonText() As String
            Get
                Return ResourceManager.GetString("EnterNameForThisNewSetColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterNewNameForValueColonText() As String
            Get
                Return ResourceManager.GetString("EnterNewNameForValueColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterSearchTextOrIlmIdInFormat12301Text() As String
            Get
                Return ResourceManager.GetString("EnterSearchTextOrIlmIdInFormat12301Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterSQLAndMediaFileLocationsText() As String
            Get
                Return ResourceManager.GetString("EnterSQLAndMediaFileLocationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterStationEnablerCodeText() As String
            Get
                Return ResourceManager.GetString("EnterStationEnablerCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterTaskReferenceToRunOrPressEnterToContinueText() As String
            Get
                Return ResourceManager.GetString("EnterTaskReferenceToRunOrPressEnterToContinueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterTextToPostToSocialMediaNetworksText() As String
            Get
                Return ResourceManager.GetString("EnterTextToPostToSocialMediaNetworksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterTheDetailsInStationSettingsToActivateThisFeatureText() As String
            Get
                Return ResourceManager.GetString("EnterTheDetailsInStationSettingsToActivateThisFeatureText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErasingOldAdvertLogFilesForValueText() As String
            Get
                Return ResourceManager.GetString("ErasingOldAdvertLogFilesForValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorConnectingToRemoteShareText() As String
            Get
                Return ResourceManager.GetString("ErrorConnectingToRemoteShareText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorDownloadingFileValueErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorDownloadingFileValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorDownloadingValueFromDropboxValueErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorDownloadingValueFromDropboxValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorExportingMediaItemValueErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorExportingMediaItemValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorMediaItem0NotFoundText() As String
            Get
                Return ResourceManager.GetString("ErrorMediaItem0NotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorQueryingDropboxForFilesValueText() As String
            Get
                Return ResourceManager.GetString("ErrorQueryingDropboxForFilesValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorQueryingOnedriveForFilesValueText() As String
            Get
                Return ResourceManager.GetString("ErrorQueryingOnedriveForFilesValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorQueryingOnedriveValueText() As String
            Get
                Return ResourceManager.GetString("ErrorQueryingOnedriveValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorReadingFileListFromDropboxValueValueText() As String
            Get
                Return ResourceManager.GetString("ErrorReadingFileListFromDropboxValueValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorsAreShownBelowValueValueText() As String
            Get
                Return ResourceManager.GetString("ErrorsAreShownBelowValueValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorUploadingValueToDropboxValueErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorUploadingValueToDropboxValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorValueValueText() As String
            Get
                Return ResourceManager.GetString("ErrorValueValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorWritingAdvertLogFilesForValueErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorWritingAdvertLogFilesForValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorWritingAdvertLogFileValueErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorWritingAdvertLogFileValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EstimatedAbbrDurationSecondsValueText() As String
            Get
                Return ResourceManager.GetString("EstimatedAbbrDurationSecondsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EstimatedAbbrDurationValueText() As String
            Get
                Return ResourceManager.GetString("EstimatedAbbrDurationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EstimatedValueSongsText() As String
            Get
                Return ResourceManager.GetString("EstimatedValueSongsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EvaluationLicense0EvaluationFeaturesEnabledText() As String
            Get
                Return ResourceManager.GetString("EvaluationLicense0EvaluationFeaturesEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExistingItemIn0CouldNotBeDeletedText() As String
            Get
                Return ResourceManager.GetString("ExistingItemIn0CouldNotBeDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExistingItemInMediaIdCouldNotBeDeletedText() As String
            Get
                Return ResourceManager.GetString("ExistingItemInMediaIdCouldNotBeDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExistingMembersWithBracketsText() As String
            Get
                Return ResourceManager.GetString("ExistingMembersWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitCannotSpecifyForceUploadAndForceDownloadAtSameTimeText() As String
            Get
                Return ResourceManager.GetString("ExitCannotSpecifyForceUploadAndForceDownloadAtSameTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitConnectionNumber0DoesNotExistInDatabaseText() As String
            Get
                Return ResourceManager.GetString("ExitConnectionNumber0DoesNotExistInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustSpecifyEitherFilenameOrAnExportPathWithExampleText() As String
            Get
                Return ResourceManager.GetString("ExitMustSpecifyEitherFilenameOrAnExportPathWithExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustSpecifyPathAndEitherAMediaIdRangeOrAnItemTypeUsingColonText() As String
            Get
                Return ResourceManager.GetString("ExitMustSpecifyPathAndEitherAMediaIdRangeOrAnItemTypeUsingColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMustSpecifyStartAndEndDateOnTheCommandLineWithExampleText() As String
            Get
                Return ResourceManager.GetString("ExitMustSpecifyStartAndEndDateOnTheCommandLineWithExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitSpecifiedConnection0DisabledInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("ExitSpecifiedConnection0DisabledInDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExpiredWithBracketsText() As String
            Get
                Return ResourceManager.GetString("ExpiredWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExplanationColonText() As String
            Get
                Return ResourceManager.GetString("ExplanationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportClockAssignmentGridTooltipTitle() As String
            Get
                Return ResourceManager.GetString("ExportClockAssignmentGridTooltipTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportClockAssignmentToFileMenuText() As String
            Get
                Return ResourceManager.GetString("ExportClockAssignmentToFileMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportClockAssignmentToFileTooltip() As String
            Get
                Return ResourceManager.GetString("ExportClockAssignmentToFileTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportDestinationIsEnabledText() As String
            Get
                Return ResourceManager.GetString("ExportDestinationIsEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFilenameCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("ExportFilenameCannotBeEmptyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFilenameColonText() As String
            Get
                Return ResourceManager.GetString("ExportFilenameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFilenameHasDifferentFileExtensionToAudioFormatText() As String
            Get
                Return ResourceManager.GetString("ExportFilenameHasDifferentFileExtensionToAudioFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFormatColonText() As String
            Get
                Return ResourceManager.GetString("ExportFormatColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Exporting0Text() As String
            Get
                Return ResourceManager.GetString("Exporting0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingAssignmentsToValueText() As String
            Get
                Return ResourceManager.GetString("ExportingAssignmentsToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingInfoForMediaItem0To1Text() As String
            Get
                Return ResourceManager.GetString("ExportingInfoForMediaItem0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingItemsCreatedSinceValueWasLastCheckedText() As String
            Get
                Return ResourceManager.GetString("ExportingItemsCreatedSinceValueWasLastCheckedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingItemsFromCategoryValueInStationValueOnlyText() As String
            Get
                Return ResourceManager.GetString("ExportingItemsFromCategoryValueInStationValueOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingItemsModifiedSinceValueWasLastCheckedText() As String
            Get
                Return ResourceManager.GetString("ExportingItemsModifiedSinceValueWasLastCheckedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingLogText() As String
            Get
                Return ResourceManager.GetString("ExportingLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingLogToValueText() As String
            Get
                Return ResourceManager.GetString("ExportingLogToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingMediaFileText() As String
            Get
                Return ResourceManager.GetString("ExportingMediaFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingMediaItemsToFileValueErrorText() As String
            Get
                Return ResourceManager.GetString("ExportingMediaItemsToFileValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingMediaItemTo1Text() As String
            Get
                Return ResourceManager.GetString("ExportingMediaItemTo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingMyriadTaskToFileText() As String
            Get
                Return ResourceManager.GetString("ExportingMyriadTaskToFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingTheClockToItemText() As String
            Get
                Return ResourceManager.GetString("ExportingTheClockToItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingTo0Text() As String
            Get
                Return ResourceManager.GetString("ExportingTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportMediaItemText() As String
            Get
                Return ResourceManager.GetString("ExportMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportMediaItemToFileText() As String
            Get
                Return ResourceManager.GetString("ExportMediaItemToFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportMyriadTaskText() As String
            Get
                Return ResourceManager.GetString("ExportMyriadTaskText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportPlayLogsAsCopyrightReportText() As String
            Get
                Return ResourceManager.GetString("ExportPlayLogsAsCopyrightReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportPlayLogsAsCsvText() As String
            Get
                Return ResourceManager.GetString("ExportPlayLogsAsCsvText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportRecFileText() As String
            Get
                Return ResourceManager.GetString("ExportRecFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportReportResultsToCsvFileText() As String
            Get
                Return ResourceManager.GetString("ExportReportResultsToCsvFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportResultsText() As String
            Get
                Return ResourceManager.GetString("ExportResultsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportResultsToCsvOrRecFileText() As String
            Get
                Return ResourceManager.GetString("ExportResultsToCsvOrRecFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportSelectedClockToFileMenuText() As String
            Get
                Return ResourceManager.GetString("ExportSelectedClockToFileMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportSelectedClockToFileTooltip() As String
            Get
                Return ResourceManager.GetString("ExportSelectedClockToFileTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportSelectedClockTooltip() As String
            Get
                Return ResourceManager.GetString("ExportSelectedClockTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportTaskToFileTooltip() As String
            Get
                Return ResourceManager.GetString("ExportTaskToFileTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportThisClockMenuText() As String
            Get
                Return ResourceManager.GetString("ExportThisClockMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportToColonText() As String
            Get
                Return ResourceManager.GetString("ExportToColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportToMediaFileText() As String
            Get
                Return ResourceManager.GetString("ExportToMediaFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportToTransportFileText() As String
            Get
                Return ResourceManager.GetString("ExportToTransportFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportTypeColonText() As String
            Get
                Return ResourceManager.GetString("ExportTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportTypeNotSupportedText() As String
            Get
                Return ResourceManager.GetString("ExportTypeNotSupportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportUsingMediaItemsAudioFormatText() As String
            Get
                Return ResourceManager.GetString("ExportUsingMediaItemsAudioFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportUsingSpecificAudioFormatColonText() As String
            Get
                Return ResourceManager.GetString("ExportUsingSpecificAudioFormatColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalEditorCtrlInsertText() As String
            Get
                Return ResourceManager.GetString("ExternalEditorCtrlInsertText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalEditorPriorityColonText() As String
            Get
                Return ResourceManager.GetString("ExternalEditorPriorityColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalFilesCannotBeEditedHereMustOnlyBeUsedCertainAlwaysBeAvailableInThisExactLocationForEveryComputerText() As String
            Get
                Return ResourceManager.GetString("ExternalFilesCannotBeEditedHereMustOnlyBeUsedCertainAlwaysBeAvailableInThisExactL" &
                        "ocationForEveryComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalReferenceColonSpaceText() As String
            Get
                Return ResourceManager.GetString("ExternalReferenceColonSpaceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExtroAutoTopOptionsText() As String
            Get
                Return ResourceManager.GetString("ExtroAutoTopOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadingOutItemsPrecedingVoiceLinkColonText() As String
            Get
                Return ResourceManager.GetString("FadingOutItemsPrecedingVoiceLinkColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Failed0Text() As String
            Get
                Return ResourceManager.GetString("Failed0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedAzureOcpsettingsDoesNotContainValidDataColonText() As String
            Get
                Return ResourceManager.GetString("FailedAzureOcpsettingsDoesNotContainValidDataColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedAzurePlayoutsettingsDoesNotContainValidDataColonText() As String
            Get
                Return ResourceManager.GetString("FailedAzurePlayoutsettingsDoesNotContainValidDataColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedAzureRessettingsDoesNotContainValidDataColonText() As String
            Get
                Return ResourceManager.GetString("FailedAzureRessettingsDoesNotContainValidDataColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedExistingHourCouldNotBeDeletedSuccessfullyText() As String
            Get
                Return ResourceManager.GetString("FailedExistingHourCouldNotBeDeletedSuccessfullyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedFailedToTestConnectionToSqlServerText() As String
            Get
                Return ResourceManager.GetString("FailedFailedToTestConnectionToSqlServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedHourWasNotWrittenSuccessfullyText() As String
            Get
                Return ResourceManager.GetString("FailedHourWasNotWrittenSuccessfullyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedNoInformationWasAvailableInStationSettingsDatabasesLocationStorageText() As String
            Get
                Return ResourceManager.GetString("FailedNoInformationWasAvailableInStationSettingsDatabasesLocationStorageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedNoInformationWasAvailableInStationSettingsDataLocationStorageText() As String
            Get
                Return ResourceManager.GetString("FailedNoInformationWasAvailableInStationSettingsDataLocationStorageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedNoOcpEnabledStationEnablerCodeForStation0Id1Text() As String
            Get
                Return ResourceManager.GetString("FailedNoOcpEnabledStationEnablerCodeForStation0Id1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedSqlConnectionStringCouldNotBeValidatedText() As String
            Get
                Return ResourceManager.GetString("FailedSqlConnectionStringCouldNotBeValidatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedStationsettingsDatalocationDoesNotContainValidUncText() As String
            Get
                Return ResourceManager.GetString("FailedStationsettingsDatalocationDoesNotContainValidUncText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToAddHourToDestinationLogText() As String
            Get
                Return ResourceManager.GetString("FailedToAddHourToDestinationLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToAddHourToScheduledLogText() As String
            Get
                Return ResourceManager.GetString("FailedToAddHourToScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToAddItemToPacketText() As String
            Get
                Return ResourceManager.GetString("FailedToAddItemToPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToAddItemValueToDeckCategoryValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToAddItemValueToDeckCategoryValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToAddMyriadtask0ToTaskManager1Text() As String
            Get
                Return ResourceManager.GetString("FailedToAddMyriadtask0ToTaskManager1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToAddNewPacketToDeckValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToAddNewPacketToDeckValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToAddQueueSubscriptionsToServiceBusColonText() As String
            Get
                Return ResourceManager.GetString("FailedToAddQueueSubscriptionsToServiceBusColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToAddTopicSubscriptionsToServiceBusColonText() As String
            Get
                Return ResourceManager.GetString("FailedToAddTopicSubscriptionsToServiceBusColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCheckCreateSharedJumpLocationText() As String
            Get
                Return ResourceManager.GetString("FailedToCheckCreateSharedJumpLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCheckOnedriveAuthenticationValueText() As String
            Get
                Return ResourceManager.GetString("FailedToCheckOnedriveAuthenticationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCheckStagingDirectoryColonText() As String
            Get
                Return ResourceManager.GetString("FailedToCheckStagingDirectoryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateDestinationFolder0Text() As String
            Get
                Return ResourceManager.GetString("FailedToCreateDestinationFolder0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateEitherVaultOrTableAccessObjectsText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateEitherVaultOrTableAccessObjectsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateImportmediamyriadtaskText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateImportmediamyriadtaskText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateLocalFolderValueText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateLocalFolderValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateLocalUploadStagingDirectory0ColonText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateLocalUploadStagingDirectory0ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateMixdownText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateMixdownText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateNewPacketText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateNewPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateNewUserAccountValueText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateNewUserAccountValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateZipFileText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateZipFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDelete01Text() As String
            Get
                Return ResourceManager.GetString("FailedToDelete01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteClock0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteClock0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteClockAssignmentSet0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteClockAssignmentSet0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteEitherPreviousAupFileOrDataSubdirectoryText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteEitherPreviousAupFileOrDataSubdirectoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteExistingHindenburgSessionFileValueText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteExistingHindenburgSessionFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteFileValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteFileValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteMediaIdText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeletePacketText() As String
            Get
                Return ResourceManager.GetString("FailedToDeletePacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteStationConnections0Text() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteStationConnections0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteStationFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteStationFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteStoredProcedure01Text() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteStoredProcedure01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteValueText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDownloadLogfileFrom0Text() As String
            Get
                Return ResourceManager.GetString("FailedToDownloadLogfileFrom0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDownloadValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToDownloadValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToGenerateContentsForLogItemsText() As String
            Get
                Return ResourceManager.GetString("FailedToGenerateContentsForLogItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToGetAccountNameText() As String
            Get
                Return ResourceManager.GetString("FailedToGetAccountNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToGetFileListingFromServerValueText() As String
            Get
                Return ResourceManager.GetString("FailedToGetFileListingFromServerValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FAILEDToImport0IntoMediaID1Text() As String
            Get
                Return ResourceManager.GetString("FAILEDToImport0IntoMediaID1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToImportIntoMediaCouldNotDeleteExistingItemValueText() As String
            Get
                Return ResourceManager.GetString("FailedToImportIntoMediaCouldNotDeleteExistingItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToImportLogsFromFilesColon0Text() As String
            Get
                Return ResourceManager.GetString("FailedToImportLogsFromFilesColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToImportMediaItemToDatabase0Text() As String
            Get
                Return ResourceManager.GetString("FailedToImportMediaItemToDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToInsertNewConnectionIntoStationConnectionsTableText() As String
            Get
                Return ResourceManager.GetString("FailedToInsertNewConnectionIntoStationConnectionsTableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToInsertNewStationExportSettingsIntoStationExportTableText() As String
            Get
                Return ResourceManager.GetString("FailedToInsertNewStationExportSettingsIntoStationExportTableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToLoadPlayoutSettingsFromColon0Text() As String
            Get
                Return ResourceManager.GetString("FailedToLoadPlayoutSettingsFromColon0Text", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
