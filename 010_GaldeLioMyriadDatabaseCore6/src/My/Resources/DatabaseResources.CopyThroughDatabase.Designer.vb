Option Strict On
Option Explicit On

Namespace My.Resources

    Partial Public Class DatabaseResources

        Public Shared ReadOnly Property CopyCategoriesAttributesToOtherStationSText() As String
            Get
                Return ResourceManager.GetString("CopyCategoriesAttributesToOtherStationSText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyClockAssignmentSetText() As String
            Get
                Return ResourceManager.GetString("CopyClockAssignmentSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyFromAnotherStationText() As String
            Get
                Return ResourceManager.GetString("CopyFromAnotherStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Copying01Text() As String
            Get
                Return ResourceManager.GetString("Copying01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingAdvertSchedulingInformationText() As String
            Get
                Return ResourceManager.GetString("CopyingAdvertSchedulingInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingAdvertsFromValueText() As String
            Get
                Return ResourceManager.GetString("CopyingAdvertsFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingAttributeDetailsToAllStationsText() As String
            Get
                Return ResourceManager.GetString("CopyingAttributeDetailsToAllStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingAttributesDetailsToValueText() As String
            Get
                Return ResourceManager.GetString("CopyingAttributesDetailsToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingAttributesFromText() As String
            Get
                Return ResourceManager.GetString("CopyingAttributesFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingAttributesText() As String
            Get
                Return ResourceManager.GetString("CopyingAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingCopyrightReportTemplateFrom0To1Text() As String
            Get
                Return ResourceManager.GetString("CopyingCopyrightReportTemplateFrom0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingFile0ColonText() As String
            Get
                Return ResourceManager.GetString("CopyingFile0ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingFile0To1Text() As String
            Get
                Return ResourceManager.GetString("CopyingFile0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingFromParentLogText() As String
            Get
                Return ResourceManager.GetString("CopyingFromParentLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingFromValueText() As String
            Get
                Return ResourceManager.GetString("CopyingFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingHour0Text() As String
            Get
                Return ResourceManager.GetString("CopyingHour0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingHourRestrictionsPresetsFromIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("CopyingHourRestrictionsPresetsFromIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingLogItem0InDatabaseText() As String
            Get
                Return ResourceManager.GetString("CopyingLogItem0InDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingLogItem0InSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("CopyingLogItem0InSqlDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingLogItem0IntoLogText() As String
            Get
                Return ResourceManager.GetString("CopyingLogItem0IntoLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingMediaItemAttributesText() As String
            Get
                Return ResourceManager.GetString("CopyingMediaItemAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingMediaItemsAttributesText() As String
            Get
                Return ResourceManager.GetString("CopyingMediaItemsAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingTemplateUserAccountFrom0To1Text() As String
            Get
                Return ResourceManager.GetString("CopyingTemplateUserAccountFrom0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyLogHourText() As String
            Get
                Return ResourceManager.GetString("CopyLogHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyOfValueText() As String
            Get
                Return ResourceManager.GetString("CopyOfValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyrightCaptionStringFormatText() As String
            Get
                Return ResourceManager.GetString("CopyrightCaptionStringFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyrightReportTemplateColonText() As String
            Get
                Return ResourceManager.GetString("CopyrightReportTemplateColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyrightReportText() As String
            Get
                Return ResourceManager.GetString("CopyrightReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyrightTitleColonText() As String
            Get
                Return ResourceManager.GetString("CopyrightTitleColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopySelectedClockTooltipTitle() As String
            Get
                Return ResourceManager.GetString("CopySelectedClockTooltipTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyThisClockMenuText() As String
            Get
                Return ResourceManager.GetString("CopyThisClockMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotAskUserForClockSettingsToUseText() As String
            Get
                Return ResourceManager.GetString("CouldNotAskUserForClockSettingsToUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotConnectToRemoteHostValueErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToRemoteHostValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotCreateLogDirectoryValueErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotCreateLogDirectoryValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDeleteMediaId0NotInSpecifiedRange12Text() As String
            Get
                Return ResourceManager.GetString("CouldNotDeleteMediaId0NotInSpecifiedRange12Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDetermineWhichMyriadDatabaseToOpenFrom0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotDetermineWhichMyriadDatabaseToOpenFrom0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDownloadValueErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotDownloadValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotFindAnyExistingLocationsText() As String
            Get
                Return ResourceManager.GetString("CouldNotFindAnyExistingLocationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotFindStationOnRemoteDatabaseThatMatchesLocalStationReference0EnsureRemoteStationSetUpWithStationReferenceText() As String
            Get
                Return ResourceManager.GetString("CouldNotFindStationOnRemoteDatabaseThatMatchesLocalStationReference0EnsureRemoteStation" &
                        "SetUpWithStationReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotFindThatContactInTheDatabaseText() As String
            Get
                Return ResourceManager.GetString("CouldNotFindThatContactInTheDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotGetConnectionToDatabaseColon0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotGetConnectionToDatabaseColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotGetConnectionToDatabaseText() As String
            Get
                Return ResourceManager.GetString("CouldNotGetConnectionToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotOpenConnectionToScheduledLogText() As String
            Get
                Return ResourceManager.GetString("CouldNotOpenConnectionToScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadLatestItemsFrom0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotReadLatestItemsFrom0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadLatestWeatherFrom0FileText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadLatestWeatherFrom0FileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadListStationsFromRemoteDatabaseFailedWithResponse0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotReadListStationsFromRemoteDatabaseFailedWithResponse0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotRegisterLocationIntoTheDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotRegisterLocationIntoTheDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotRemoveExistingHourToOverwriteText() As String
            Get
                Return ResourceManager.GetString("CouldNotRemoveExistingHourToOverwriteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReserveMediaId0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotReserveMediaId0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntAddInformationAboutStation0ToStationCacheText() As String
            Get
                Return ResourceManager.GetString("CouldntAddInformationAboutStation0ToStationCacheText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntCreateRecycleFolder0Text() As String
            Get
                Return ResourceManager.GetString("CouldntCreateRecycleFolder0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntCreateWorkingFolder0Text() As String
            Get
                Return ResourceManager.GetString("CouldntCreateWorkingFolder0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntDeleteCurrentMediaItemText() As String
            Get
                Return ResourceManager.GetString("CouldntDeleteCurrentMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntDeleteDestinationText() As String
            Get
                Return ResourceManager.GetString("CouldntDeleteDestinationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntDeleteFile0Text() As String
            Get
                Return ResourceManager.GetString("CouldntDeleteFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntEmptyWorkingFolder0Text() As String
            Get
                Return ResourceManager.GetString("CouldntEmptyWorkingFolder0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntFindConnectionText() As String
            Get
                Return ResourceManager.GetString("CouldntFindConnectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntFindFileToImportInTransportFile0Text() As String
            Get
                Return ResourceManager.GetString("CouldntFindFileToImportInTransportFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntFindPathValueToCheckForNewFilesText() As String
            Get
                Return ResourceManager.GetString("CouldntFindPathValueToCheckForNewFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntLoadProfile0Text() As String
            Get
                Return ResourceManager.GetString("CouldntLoadProfile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntLoadSettings0Text() As String
            Get
                Return ResourceManager.GetString("CouldntLoadSettings0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntOpenConnectionToDatabaseToReloadSettingsText() As String
            Get
                Return ResourceManager.GetString("CouldntOpenConnectionToDatabaseToReloadSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntReadAudioFileInfoText() As String
            Get
                Return ResourceManager.GetString("CouldntReadAudioFileInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntReadAudioInformationFrom0Text() As String
            Get
                Return ResourceManager.GetString("CouldntReadAudioInformationFrom0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntRecycleFile0Text() As String
            Get
                Return ResourceManager.GetString("CouldntRecycleFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntUnpackIntoWorkingFolder0Text() As String
            Get
                Return ResourceManager.GetString("CouldntUnpackIntoWorkingFolder0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntWriteMediaItemToDatabaseText() As String
            Get
                Return ResourceManager.GetString("CouldntWriteMediaItemToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CountValueHasValuePlaysText() As String
            Get
                Return ResourceManager.GetString("CountValueHasValuePlaysText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateCopySelectedClockMenuText() As String
            Get
                Return ResourceManager.GetString("CreateCopySelectedClockMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateCopySelectedClockTooltip() As String
            Get
                Return ResourceManager.GetString("CreateCopySelectedClockTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateCopySelectedItemText() As String
            Get
                Return ResourceManager.GetString("CreateCopySelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateCopyThisTaskTooltip() As String
            Get
                Return ResourceManager.GetString("CreateCopyThisTaskTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedColonText() As String
            Get
                Return ResourceManager.GetString("CreatedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedForColonText() As String
            Get
                Return ResourceManager.GetString("CreatedForColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedNewUserAccountValueText() As String
            Get
                Return ResourceManager.GetString("CreatedNewUserAccountValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateFirewallExceptionsForWindowsPromptText() As String
            Get
                Return ResourceManager.GetString("CreateFirewallExceptionsForWindowsPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateFirewallRulesForMainApplicationsText() As String
            Get
                Return ResourceManager.GetString("CreateFirewallRulesForMainApplicationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateFirewallRulesForRemoteEditServerText() As String
            Get
                Return ResourceManager.GetString("CreateFirewallRulesForRemoteEditServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateImportScheduleTemplateText() As String
            Get
                Return ResourceManager.GetString("CreateImportScheduleTemplateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateLogFilesText() As String
            Get
                Return ResourceManager.GetString("CreateLogFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatesAnEmptyAdvancedClockReadyForYouToAddInItemsManuallyText() As String
            Get
                Return ResourceManager.GetString("CreatesAnEmptyAdvancedClockReadyForYouToAddInItemsManuallyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatesNewAdvancedClockAutomaticallyAddSongsLinksAdvertBreaksColonText() As String
            Get
                Return ResourceManager.GetString("CreatesNewAdvancedClockAutomaticallyAddSongsLinksAdvertBreaksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatesSimpleClockThatChoosesSongsLinksBasedOnSimpleWeightingText() As String
            Get
                Return ResourceManager.GetString("CreatesSimpleClockThatChoosesSongsLinksBasedOnSimpleWeightingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateTheClockText() As String
            Get
                Return ResourceManager.GetString("CreateTheClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateWaveformPreviewForThisItemTooltip() As String
            Get
                Return ResourceManager.GetString("CreateWaveformPreviewForThisItemTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingAdministratorAccountEllipsisText() As String
            Get
                Return ResourceManager.GetString("CreatingAdministratorAccountEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("CreatingAdvertBreaksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingCommandToSaveMediaRangesToDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingCommandToSaveMediaRangesToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingDatabaseTransactionToWriteMediaRangesText() As String
            Get
                Return ResourceManager.GetString("CreatingDatabaseTransactionToWriteMediaRangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingDefaultUserAccountForValueText() As String
            Get
                Return ResourceManager.GetString("CreatingDefaultUserAccountForValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingFolder0Text() As String
            Get
                Return ResourceManager.GetString("CreatingFolder0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingFolder0ToCopyFile1IntoText() As String
            Get
                Return ResourceManager.GetString("CreatingFolder0ToCopyFile1IntoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingFolder0ToRecycleMediaItem1IntoText() As String
            Get
                Return ResourceManager.GetString("CreatingFolder0ToRecycleMediaItem1IntoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingFolderToRecycleMediaId0IntoText() As String
            Get
                Return ResourceManager.GetString("CreatingFolderToRecycleMediaId0IntoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingHourTemplateCompletedText() As String
            Get
                Return ResourceManager.GetString("CreatingHourTemplateCompletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingHourTemplatesText() As String
            Get
                Return ResourceManager.GetString("CreatingHourTemplatesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingHourTemplateText() As String
            Get
                Return ResourceManager.GetString("CreatingHourTemplateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingImportSummaryText() As String
            Get
                Return ResourceManager.GetString("CreatingImportSummaryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingInstructionToUpdateOnAirControllerForStationIdToDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingInstructionToUpdateOnAirControllerForStationIdToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingLocalFolderValueText() As String
            Get
                Return ResourceManager.GetString("CreatingLocalFolderValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingMyriadDatabaseEllipsisText() As String
            Get
                Return ResourceManager.GetString("CreatingMyriadDatabaseEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingPeakFileEllipsisText() As String
            Get
                Return ResourceManager.GetString("CreatingPeakFileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingPreviewFile0EllipsisText() As String
            Get
                Return ResourceManager.GetString("CreatingPreviewFile0EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingQueryToReadAttributetypesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingQueryToReadAttributetypesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingQueryToReadExternalinfotypesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingQueryToReadExternalinfotypesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingQueryToReadMediacustomfieldtypesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingQueryToReadMediacustomfieldtypesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingQueryToReadMediaRangesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingQueryToReadMediaRangesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingQueryToReadNotetypesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingQueryToReadNotetypesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingQueryToReadStationInfoFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingQueryToReadStationInfoFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingQueueProcessorValueText() As String
            Get
                Return ResourceManager.GetString("CreatingQueueProcessorValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingReadingHour0Text() As String
            Get
                Return ResourceManager.GetString("CreatingReadingHour0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingRemotePreviewsText() As String
            Get
                Return ResourceManager.GetString("CreatingRemotePreviewsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingScheduleTemplate01Text() As String
            Get
                Return ResourceManager.GetString("CreatingScheduleTemplate01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSecurityDatabaseEllipsisText() As String
            Get
                Return ResourceManager.GetString("CreatingSecurityDatabaseEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingServiceClientText() As String
            Get
                Return ResourceManager.GetString("CreatingServiceClientText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSessionLayoutEllipsisText() As String
            Get
                Return ResourceManager.GetString("CreatingSessionLayoutEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadAdvertiserFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadAdvertiserFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadClockAssignmentInfosFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadClockAssignmentInfosFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadClockAssignmentSet0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadClockAssignmentSet0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadClockGuidFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadClockGuidFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadClockInfosFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadClockInfosFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadClockNameFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadClockNameFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadClockNamesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadClockNamesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadClockReferenceFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadClockReferenceFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadInstanttrackPresetsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadInstanttrackPresetsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadLocationInfoFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadLocationInfoFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadNumberMediaItemsUsingStationAttributeFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadNumberMediaItemsUsingStationAttributeFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadNumberStationsInDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadNumberStationsInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadScheduleAssignmentsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadScheduleAssignmentsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadShowTitlesFromClocksInDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadShowTitlesFromClocksInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadSplitGroupsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadSplitGroupsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadStationAttributesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadStationAttributesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadStationInformationFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadStationInformationFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToReadTotalNumberStationsInDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadTotalNumberStationsInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSqlCommandToResetAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToResetAdvertBreaksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingStation0EllipsisText() As String
            Get
                Return ResourceManager.GetString("CreatingStation0EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingTransactionToDeleteHour0FromLogText() As String
            Get
                Return ResourceManager.GetString("CreatingTransactionToDeleteHour0FromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingUserPreferencesFolder0Text() As String
            Get
                Return ResourceManager.GetString("CreatingUserPreferencesFolder0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingWaveform0Text() As String
            Get
                Return ResourceManager.GetString("CreatingWaveform0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingWaveformPreviewText() As String
            Get
                Return ResourceManager.GetString("CreatingWaveformPreviewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingWaveformText() As String
            Get
                Return ResourceManager.GetString("CreatingWaveformText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingZipFile0Text() As String
            Get
                Return ResourceManager.GetString("CreatingZipFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CredentialObjectNullCallingWritecredentialasyncText() As String
            Get
                Return ResourceManager.GetString("CredentialObjectNullCallingWritecredentialasyncText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentAdvertBreakColonText() As String
            Get
                Return ResourceManager.GetString("CurrentAdvertBreakColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentCategoryInformationColonText() As String
            Get
                Return ResourceManager.GetString("CurrentCategoryInformationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentDateHourRangesColonText() As String
            Get
                Return ResourceManager.GetString("CurrentDateHourRangesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentHourIn12HourFormatText() As String
            Get
                Return ResourceManager.GetString("CurrentHourIn12HourFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentHourIn24HourFormatText() As String
            Get
                Return ResourceManager.GetString("CurrentHourIn24HourFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentHourText() As String
            Get
                Return ResourceManager.GetString("CurrentHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentHourWithLeadingZeroText() As String
            Get
                Return ResourceManager.GetString("CurrentHourWithLeadingZeroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentlyHave0StationExportFormatsConfiguredNeedToRemoveSomeExportsFromStationSettingsLogImportExportWindowBeforeYouCanExportAnyFurtherLogFilesText() As String
            Get
                Return ResourceManager.GetString("CurrentlyHave0StationExportFormatsConfiguredNeedToRemoveSomeExportsFromStationSettingsL" &
                        "ogImportExportWindowBeforeYouCanExportAnyFurtherLogFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentMediaInUseLockedByAnApplicationImportWillBeReTriedText() As String
            Get
                Return ResourceManager.GetString("CurrentMediaInUseLockedByAnApplicationImportWillBeReTriedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentPresenterLoginNameText() As String
            Get
                Return ResourceManager.GetString("CurrentPresenterLoginNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentPresenterNameText() As String
            Get
                Return ResourceManager.GetString("CurrentPresenterNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentShowClockNameText() As String
            Get
                Return ResourceManager.GetString("CurrentShowClockNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentShowNameText() As String
            Get
                Return ResourceManager.GetString("CurrentShowNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentShowTitleText() As String
            Get
                Return ResourceManager.GetString("CurrentShowTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUserLoginNameText() As String
            Get
                Return ResourceManager.GetString("CurrentUserLoginNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentUserNameText() As String
            Get
                Return ResourceManager.GetString("CurrentUserNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomField0NotWithAllowedRangeText() As String
            Get
                Return ResourceManager.GetString("CustomField0NotWithAllowedRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomFieldsText() As String
            Get
                Return ResourceManager.GetString("CustomFieldsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomForClock0WithBracketsText() As String
            Get
                Return ResourceManager.GetString("CustomForClock0WithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Database0Text() As String
            Get
                Return ResourceManager.GetString("Database0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseCouldNotBeUpgradedAsAnotherApplicationAlreadyMakingChangesStructure00WaitFewMinutesTryAgainText() As String
            Get
                Return ResourceManager.GetString("DatabaseCouldNotBeUpgradedAsAnotherApplicationAlreadyMakingChangesStructure00WaitFewMinut" &
                        "esTryAgainText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseCouldNotBeUpgradedAsAnotherApplicationMakingChangesText() As String
            Get
                Return ResourceManager.GetString("DatabaseCouldNotBeUpgradedAsAnotherApplicationMakingChangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseFilesInformationReportText() As String
            Get
                Return ResourceManager.GetString("DatabaseFilesInformationReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseFileStatisticsReportText() As String
            Get
                Return ResourceManager.GetString("DatabaseFileStatisticsReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseInformationText() As String
            Get
                Return ResourceManager.GetString("DatabaseInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseMaintenanceAlreadyInProgressText() As String
            Get
                Return ResourceManager.GetString("DatabaseMaintenanceAlreadyInProgressText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseMasterKeyIsPresentText() As String
            Get
                Return ResourceManager.GetString("DatabaseMasterKeyIsPresentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseNameColonText() As String
            Get
                Return ResourceManager.GetString("DatabaseNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseNotSetText() As String
            Get
                Return ResourceManager.GetString("DatabaseNotSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseNotValidMyriadV4SeDatabaseSoCannotBeImportedFromText() As String
            Get
                Return ResourceManager.GetString("DatabaseNotValidMyriadV4SeDatabaseSoCannotBeImportedFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("DatabaseSettingsText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
