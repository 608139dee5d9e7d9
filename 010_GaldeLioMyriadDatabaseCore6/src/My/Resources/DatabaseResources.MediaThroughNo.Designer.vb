Option Strict On
Option Explicit On


Namespace My.Resources
    
    Partial Public Class DatabaseResources
        
        Public Shared ReadOnly Property MediaIdToDeleteColonText() As String
            Get
                Return ResourceManager.GetString("MediaIdToDeleteColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaImporterBusyText() As String
            Get
                Return ResourceManager.GetString("MediaImporterBusyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItem01IsScheduledToPlayHasNoContentText() As String
            Get
                Return ResourceManager.GetString("MediaItem01IsScheduledToPlayHasNoContentText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItem01IsScheduledToPlayMissingOrHasNoLengthText() As String
            Get
                Return ResourceManager.GetString("MediaItem01IsScheduledToPlayMissingOrHasNoLengthText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItem0CannotBeExportedOntoItselfText() As String
            Get
                Return ResourceManager.GetString("MediaItem0CannotBeExportedOntoItselfText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItem0CouldNotBeReadFromDatabaseThereforeCouldNotBeUpdatedText() As String
            Get
                Return ResourceManager.GetString("MediaItem0CouldNotBeReadFromDatabaseThereforeCouldNotBeUpdatedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItem0DoesntHaveAnyContentToExportText() As String
            Get
                Return ResourceManager.GetString("MediaItem0DoesntHaveAnyContentToExportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItem0EmptySoCannotBeCopiedTo1Text() As String
            Get
                Return ResourceManager.GetString("MediaItem0EmptySoCannotBeCopiedTo1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItem0EmptySoCannotBeMovedTo1Text() As String
            Get
                Return ResourceManager.GetString("MediaItem0EmptySoCannotBeMovedTo1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItem0IsEmptyText() As String
            Get
                Return ResourceManager.GetString("MediaItem0IsEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemAlreadyInUseCouldNotBeDeletedText() As String
            Get
                Return ResourceManager.GetString("MediaItemAlreadyInUseCouldNotBeDeletedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemAlreadyInUseText() As String
            Get
                Return ResourceManager.GetString("MediaItemAlreadyInUseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemFutureMoveNotFoundText() As String
            Get
                Return ResourceManager.GetString("MediaItemFutureMoveNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemFutureMovesText() As String
            Get
                Return ResourceManager.GetString("MediaItemFutureMovesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaitemMustHaveValidMediaidLastmodifieddatetimeText() As String
            Get
                Return ResourceManager.GetString("MediaitemMustHaveValidMediaidLastmodifieddatetimeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemNotFoundText() As String
            Get
                Return ResourceManager.GetString("MediaItemNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemsCouldNotBeReadFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("MediaItemsCouldNotBeReadFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemsHaveHadTheirGuidInfoUpdatedSuccessfullyText() As String
            Get
                Return ResourceManager.GetString("MediaItemsHaveHadTheirGuidInfoUpdatedSuccessfullyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemTitleColonText() As String
            Get
                Return ResourceManager.GetString("MediaItemTitleColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemToPlayAtEndColonText() As String
            Get
                Return ResourceManager.GetString("MediaItemToPlayAtEndColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemToPlayAtStartColonText() As String
            Get
                Return ResourceManager.GetString("MediaItemToPlayAtStartColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemToPlayNoHookableItemsCanBeFoundColonText() As String
            Get
                Return ResourceManager.GetString("MediaItemToPlayNoHookableItemsCanBeFoundColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemValueCouldNotBeFoundInDatabaseText() As String
            Get
                Return ResourceManager.GetString("MediaItemValueCouldNotBeFoundInDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemWithExternalRef01ScheduledToPlayNotYetLinkedToMediaItemText() As String
            Get
                Return ResourceManager.GetString("MediaItemWithExternalRef01ScheduledToPlayNotYetLinkedToMediaItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaLibraryText() As String
            Get
                Return ResourceManager.GetString("MediaLibraryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaNotFoundErrorText() As String
            Get
                Return ResourceManager.GetString("MediaNotFoundErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaPacketColonText() As String
            Get
                Return ResourceManager.GetString("MediaPacketColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaPackFileNotValidText() As String
            Get
                Return ResourceManager.GetString("MediaPackFileNotValidText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaPlayersText() As String
            Get
                Return ResourceManager.GetString("MediaPlayersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaRangeColonText() As String
            Get
                Return ResourceManager.GetString("MediaRangeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaStartIdGreaterThanMediaEndIdText() As String
            Get
                Return ResourceManager.GetString("MediaStartIdGreaterThanMediaEndIdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaStatisticsReportText() As String
            Get
                Return ResourceManager.GetString("MediaStatisticsReportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaStatisticsText() As String
            Get
                Return ResourceManager.GetString("MediaStatisticsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaText() As String
            Get
                Return ResourceManager.GetString("MediaText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaUppercaseText() As String
            Get
                Return ResourceManager.GetString("MediaUppercaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaUsedByReportColonText() As String
            Get
                Return ResourceManager.GetString("MediaUsedByReportColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaWallPermissionsColonText() As String
            Get
                Return ResourceManager.GetString("MediaWallPermissionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaWallPermissionsMyriadAnywhereProText() As String
            Get
                Return ResourceManager.GetString("MediaWallPermissionsMyriadAnywhereProText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaWallPermissionsText() As String
            Get
                Return ResourceManager.GetString("MediaWallPermissionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaWallText() As String
            Get
                Return ResourceManager.GetString("MediaWallText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MemberOf0ListText() As String
            Get
                Return ResourceManager.GetString("MemberOf0ListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MergeAdvertsFinishedText() As String
            Get
                Return ResourceManager.GetString("MergeAdvertsFinishedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MergedAdvertsFor0Text() As String
            Get
                Return ResourceManager.GetString("MergedAdvertsFor0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MergeIntoScheduledLogText() As String
            Get
                Return ResourceManager.GetString("MergeIntoScheduledLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MergeTheAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("MergeTheAdvertBreaksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MergingAdvertBreaks0Text() As String
            Get
                Return ResourceManager.GetString("MergingAdvertBreaks0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MergingAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("MergingAdvertBreaksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MergingAdvertsFor0Text() As String
            Get
                Return ResourceManager.GetString("MergingAdvertsFor0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MergingAdvertsLogId0Text() As String
            Get
                Return ResourceManager.GetString("MergingAdvertsLogId0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MetadataFromMusic1DatabaseText() As String
            Get
                Return ResourceManager.GetString("MetadataFromMusic1DatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MetadataFromIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("MetadataFromIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MicrosoftExcelText() As String
            Get
                Return ResourceManager.GetString("MicrosoftExcelText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MicrosoftSQLServerNotFoundOnThisComputerText() As String
            Get
                Return ResourceManager.GetString("MicrosoftSQLServerNotFoundOnThisComputerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MinimumDurationToScheduleColonText() As String
            Get
                Return ResourceManager.GetString("MinimumDurationToScheduleColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MixcloudAccountText() As String
            Get
                Return ResourceManager.GetString("MixcloudAccountText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MixdownText() As String
            Get
                Return ResourceManager.GetString("MixdownText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MixedFileWouldExceedMaximumSupportedDurationForFormatText() As String
            Get
                Return ResourceManager.GetString("MixedFileWouldExceedMaximumSupportedDurationForFormatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MixingEllipsisText() As String
            Get
                Return ResourceManager.GetString("MixingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MixingValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("MixingValueEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ModeNotSupportedText() As String
            Get
                Return ResourceManager.GetString("ModeNotSupportedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoreFiltersText() As String
            Get
                Return ResourceManager.GetString("MoreFiltersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoreInfoAboutWindowsFirewallForMyriadTooltip() As String
            Get
                Return ResourceManager.GetString("MoreInfoAboutWindowsFirewallForMyriadTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoreInformationAboutLoadingListFilesText() As String
            Get
                Return ResourceManager.GetString("MoreInformationAboutLoadingListFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoreOptionsText() As String
            Get
                Return ResourceManager.GetString("MoreOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoreScheduleProAttributesColonText() As String
            Get
                Return ResourceManager.GetString("MoreScheduleProAttributesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MostRecentPlayOnThisStationColonText() As String
            Get
                Return ResourceManager.GetString("MostRecentPlayOnThisStationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveColonText() As String
            Get
                Return ResourceManager.GetString("MoveColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveDateInPastAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("MoveDateInPastAreYouSureYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveSuccessfullyImportedSourceFilesToAnImportedSubDirectoryText() As String
            Get
                Return ResourceManager.GetString("MoveSuccessfullyImportedSourceFilesToAnImportedSubDirectoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveTimeDateText() As String
            Get
                Return ResourceManager.GetString("MoveTimeDateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveToNextItemOnMediawallText() As String
            Get
                Return ResourceManager.GetString("MoveToNextItemOnMediawallText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveToPreviousItemOnMediawallText() As String
            Get
                Return ResourceManager.GetString("MoveToPreviousItemOnMediawallText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MovingLogItem0InDatabaseText() As String
            Get
                Return ResourceManager.GetString("MovingLogItem0InDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MovingLogItem0InLogText() As String
            Get
                Return ResourceManager.GetString("MovingLogItem0InLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MovingLogItem0InSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("MovingLogItem0InSqlDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MovingLogItemInScheduledLogNoFreeSpacesLeftText() As String
            Get
                Return ResourceManager.GetString("MovingLogItemInScheduledLogNoFreeSpacesLeftText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MovingTemporaryFile0ToDestinationFile1TheRestFilesWillStillBeMovedIntoPlaceText() As String
            Get
                Return ResourceManager.GetString("MovingTemporaryFile0ToDestinationFile1TheRestFilesWillStillBeMovedIntoPlaceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Music1DatabaseCouldNotBeReadAsThereAreNoOleDbProvidersInstalledOnThisComputerText() As String
            Get
                Return ResourceManager.GetString("Music1DatabaseCouldNotBeReadAsThereAreNoOleDbProvidersInstalledOnThisComputerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Music1DatabaseText() As String
            Get
                Return ResourceManager.GetString("Music1DatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MusicColonText() As String
            Get
                Return ResourceManager.GetString("MusicColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustAddAtLeastOneTrackText() As String
            Get
                Return ResourceManager.GetString("MustAddAtLeastOneTrackText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustEnterComputerNameIPAddressForMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("MustEnterComputerNameIPAddressForMyriadPlayoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustEnterDatabaseConfigurationAndSelectDatabaseToOpenText() As String
            Get
                Return ResourceManager.GetString("MustEnterDatabaseConfigurationAndSelectDatabaseToOpenText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustEnterOpenAPIKeyToReadInfoFromRESText() As String
            Get
                Return ResourceManager.GetString("MustEnterOpenAPIKeyToReadInfoFromRESText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustHaveAtLeastOneTrackText() As String
            Get
                Return ResourceManager.GetString("MustHaveAtLeastOneTrackText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustHaveTagsText() As String
            Get
                Return ResourceManager.GetString("MustHaveTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustNotHaveTagsText() As String
            Get
                Return ResourceManager.GetString("MustNotHaveTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustSpecifyLocationForDataFilesText() As String
            Get
                Return ResourceManager.GetString("MustSpecifyLocationForDataFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustSpecifyLocationForLocalCacheDataFilesText() As String
            Get
                Return ResourceManager.GetString("MustSpecifyLocationForLocalCacheDataFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustStartDataLocationWithNetworkPathOrDriveLetterText() As String
            Get
                Return ResourceManager.GetString("MustStartDataLocationWithNetworkPathOrDriveLetterText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyPersonalRangeValueToValueText() As String
            Get
                Return ResourceManager.GetString("MyPersonalRangeValueToValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyRadioStationText() As String
            Get
                Return ResourceManager.GetString("MyRadioStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadAnywhereServiceStartedOnHostPortText() As String
            Get
                Return ResourceManager.GetString("MyriadAnywhereServiceStartedOnHostPortText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadAutomaticallyConfiguredToRunLocallyOnThisPCPromptText() As String
            Get
                Return ResourceManager.GetString("MyriadAutomaticallyConfiguredToRunLocallyOnThisPCPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadCanSendNotificationsLongInfoText() As String
            Get
                Return ResourceManager.GetString("MyriadCanSendNotificationsLongInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadConnectedWithMPDServiceCouldNotReadBackRegistrationConfirmationLocationText() As String
            Get
                Return ResourceManager.GetString("MyriadConnectedWithMPDServiceCouldNotReadBackRegistrationConfirmationLocationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadCouldNotConnectToSQLServerValueText() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotConnectToSQLServerValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadCouldNotConnectWithMPDServiceCouldNotDownloadAnyInfoPleaseWaitRetryLaterText() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotConnectWithMPDServiceCouldNotDownloadAnyInfoPleaseWaitRetryLaterText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadCouldNotUploadAnArtistGroupToMyriadPublicDataService00PleaseWaitRetryLaterText() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotUploadAnArtistGroupToMyriadPublicDataService00PleaseWaitRetryLaterText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadDatabaseDoesNotSupportSqlNotificationsWarningText() As String
            Get
                Return ResourceManager.GetString("MyriadDatabaseDoesNotSupportSqlNotificationsWarningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadDatabaseHousekeepingResultValueText() As String
            Get
                Return ResourceManager.GetString("MyriadDatabaseHousekeepingResultValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadDatabaseMaintenanceResultValueText() As String
            Get
                Return ResourceManager.GetString("MyriadDatabaseMaintenanceResultValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadDatabaseMaintenanceText() As String
            Get
                Return ResourceManager.GetString("MyriadDatabaseMaintenanceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadDataHeaderText() As String
            Get
                Return ResourceManager.GetString("MyriadDataHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadExampleEmailAddressWatermarkText() As String
            Get
                Return ResourceManager.GetString("MyriadExampleEmailAddressWatermarkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadMonitorSettingsText() As String
            Get
                Return ResourceManager.GetString("MyriadMonitorSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadNewsPermissionsSeparateApplicationWithBracketsText() As String
            Get
                Return ResourceManager.GetString("MyriadNewsPermissionsSeparateApplicationWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadNotAbleToExportLogFilesInOlderMyriadLogFileFormatsEGLogLs3EtcText() As String
            Get
                Return ResourceManager.GetString("MyriadNotAbleToExportLogFilesInOlderMyriadLogFileFormatsEGLogLs3EtcText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutAdminLicenseText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutAdminLicenseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutApplicationSettingsText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutApplicationSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutBackupApplicationSettingsText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutBackupApplicationSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutConnectionColonText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutConnectionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutEngineAlreadyRunningUsingThisEngineReferenceText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutEngineAlreadyRunningUsingThisEngineReferenceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutFullEvaluationLicenseText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutFullEvaluationLicenseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutFullLicenseText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutFullLicenseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutImportWizardReportText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutImportWizardReportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutLiteLicenseText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutLiteLicenseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutRemoteAppCouldNotBeFoundAtValueErrorText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutRemoteAppCouldNotBeFoundAtValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutSoftwareColonText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutSoftwareColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutUpdateMediaInformationWizardReportText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutUpdateMediaInformationWizardReportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadRegisteredWithMPDServiceCouldNotThenDownloadRegistrationConfirmationPleaseWaitRetryLaterText() As String
            Get
                Return ResourceManager.GetString("MyriadRegisteredWithMPDServiceCouldNotThenDownloadRegistrationConfirmationPleaseWaitRetryL" & _
                        "aterText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadRegisteredWithMPDServiceRegistrationConfirmationWasInvalidPleaseWaitRetryLaterText() As String
            Get
                Return ResourceManager.GetString("MyriadRegisteredWithMPDServiceRegistrationConfirmationWasInvalidPleaseWaitRetryLaterText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadRemoteEditServerConnectionColonText() As String
            Get
                Return ResourceManager.GetString("MyriadRemoteEditServerConnectionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadRequiresSqlServer2016OrHigherV130XXYouAreCurrentlyUsingAnOlderVersionReportedAsV0Text() As String
            Get
                Return ResourceManager.GetString("MyriadRequiresSqlServer2016OrHigherV130XXYouAreCurrentlyUsingAnOlderVersionReportedAsV0Tex" & _
                        "t", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleApplicationOnlyCannotUseMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleApplicationOnlyCannotUseMyriadPlayoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduledTasksOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduledTasksOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleLicenseText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleLicenseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleProWithBracketsText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleProWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadStationDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("MyriadStationDatabaseColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadSystemHasBeenAutomaticallyConfiguredText() As String
            Get
                Return ResourceManager.GetString("MyriadSystemHasBeenAutomaticallyConfiguredText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadTaskAlreadyRunningText() As String
            Get
                Return ResourceManager.GetString("MyriadTaskAlreadyRunningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadTaskCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("MyriadTaskCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadTasksManagementText() As String
            Get
                Return ResourceManager.GetString("MyriadTasksManagementText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadTaskTypeCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("MyriadTaskTypeCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadUsesSharedMediaEngineText() As String
            Get
                Return ResourceManager.GetString("MyriadUsesSharedMediaEngineText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadWeatherXmlFeedText() As String
            Get
                Return ResourceManager.GetString("MyriadWeatherXmlFeedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyStationsDatabaseText() As String
            Get
                Return ResourceManager.GetString("MyStationsDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NAForThisItemTypeText() As String
            Get
                Return ResourceManager.GetString("NAForThisItemTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NameCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("NameCannotBeEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NameColonText() As String
            Get
                Return ResourceManager.GetString("NameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("IxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IxdeLinText() As String
            Get
                Return ResourceManager.GetString("IxdeLinText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NearestScheduledColon0Text() As String
            Get
                Return ResourceManager.GetString("NearestScheduledColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NeedToEnterAddressOfComputerRunningMediaEngineHostText() As String
            Get
                Return ResourceManager.GetString("NeedToEnterAddressOfComputerRunningMediaEngineHostText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NeedToRestartMyriadForChangesToTakeEffectText() As String
            Get
                Return ResourceManager.GetString("NeedToRestartMyriadForChangesToTakeEffectText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NeedToRestartMyriadPlayoutForFirewallChangesText() As String
            Get
                Return ResourceManager.GetString("NeedToRestartMyriadPlayoutForFirewallChangesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NeedToSelectDatabaseToOpenWhenMyriadStartsText() As String
            Get
                Return ResourceManager.GetString("NeedToSelectDatabaseToOpenWhenMyriadStartsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NeedToSpecifyAtLeastOneOCPStationText() As String
            Get
                Return ResourceManager.GetString("NeedToSpecifyAtLeastOneOCPStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NetworkNameStringFormatText() As String
            Get
                Return ResourceManager.GetString("NetworkNameStringFormatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NeutralWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NeutralWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NeverAutomaticallyReleaseControlText() As String
            Get
                Return ResourceManager.GetString("NeverAutomaticallyReleaseControlText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewClockAssignmentSetText() As String
            Get
                Return ResourceManager.GetString("NewClockAssignmentSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewCtrlNTooltip() As String
            Get
                Return ResourceManager.GetString("NewCtrlNTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewDateRangeOverlapsWithText() As String
            Get
                Return ResourceManager.GetString("NewDateRangeOverlapsWithText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewFutureMoveText() As String
            Get
                Return ResourceManager.GetString("NewFutureMoveText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewMediaText() As String
            Get
                Return ResourceManager.GetString("NewMediaText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewMembersToAddText() As String
            Get
                Return ResourceManager.GetString("NewMembersToAddText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsCategoryBulletinText() As String
            Get
                Return ResourceManager.GetString("NewsCategoryBulletinText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsCategoryEntertainmentText() As String
            Get
                Return ResourceManager.GetString("NewsCategoryEntertainmentText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsCategoryInterviewsText() As String
            Get
                Return ResourceManager.GetString("NewsCategoryInterviewsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsCategoryPreparationText() As String
            Get
                Return ResourceManager.GetString("NewsCategoryPreparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsCategorySportText() As String
            Get
                Return ResourceManager.GetString("NewsCategorySportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsDatabaseCouldNotBeUpgradedAnotherAppMakingChangesWaitFewMinutesTryAgainText() As String
            Get
                Return ResourceManager.GetString("NewsDatabaseCouldNotBeUpgradedAnotherAppMakingChangesWaitFewMinutesTryAgainText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsPermissionsText() As String
            Get
                Return ResourceManager.GetString("NewsPermissionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsSequenceText() As String
            Get
                Return ResourceManager.GetString("NewsSequenceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NewWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextDayText() As String
            Get
                Return ResourceManager.GetString("NextDayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextHourIn12HourFormatText() As String
            Get
                Return ResourceManager.GetString("NextHourIn12HourFormatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextHourIn24HourFormatText() As String
            Get
                Return ResourceManager.GetString("NextHourIn24HourFormatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextHourText() As String
            Get
                Return ResourceManager.GetString("NextHourText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextHourWithLeadingZeroText() As String
            Get
                Return ResourceManager.GetString("NextHourWithLeadingZeroText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextPlayedText() As String
            Get
                Return ResourceManager.GetString("NextPlayedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoActiveDatabaseObjectText() As String
            Get
                Return ResourceManager.GetString("NoActiveDatabaseObjectText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoAdvertBreaksFoundForValueText() As String
            Get
                Return ResourceManager.GetString("NoAdvertBreaksFoundForValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoAdvertsBreaksIn0Text() As String
            Get
                Return ResourceManager.GetString("NoAdvertsBreaksIn0Text", resourceCulture)
            End Get
        End Property
        
    End Class
End Namespace
