Namespace My.Resources

    Partial Public Class DatabaseResources

        Public Shared ReadOnly Property InstallAMyriadSoftwareLicenseText() As String
            Get
                Return ResourceManager.GetString("InstallAMyriadSoftwareLicenseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InstallingStationEnablerCodeErrorText() As String
            Get
                Return ResourceManager.GetString("InstallingStationEnablerCodeErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InUseByOneOrMoreArtistGroupsText() As String
            Get
                Return ResourceManager.GetString("InUseByOneOrMoreArtistGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InUseByOneOrMoreMediaItemsText() As String
            Get
                Return ResourceManager.GetString("InUseByOneOrMoreMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidAuthenticateJsonText() As String
            Get
                Return ResourceManager.GetString("InvalidAuthenticateJsonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidCategoryNumberText() As String
            Get
                Return ResourceManager.GetString("InvalidCategoryNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidDatalocationInVaultText() As String
            Get
                Return ResourceManager.GetString("InvalidDatalocationInVaultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidExportSettingsProvidedToWritestationexportText() As String
            Get
                Return ResourceManager.GetString("InvalidExportSettingsProvidedToWritestationexportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidGettrackdetailsJsonText() As String
            Get
                Return ResourceManager.GetString("InvalidGettrackdetailsJsonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidLocationText() As String
            Get
                Return ResourceManager.GetString("InvalidLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidMediaIDParenthesesText() As String
            Get
                Return ResourceManager.GetString("InvalidMediaIDParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidMediaIdValueForSettingBoundItemText() As String
            Get
                Return ResourceManager.GetString("InvalidMediaIdValueForSettingBoundItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidMediaItemFutureMoveReferenceText() As String
            Get
                Return ResourceManager.GetString("InvalidMediaItemFutureMoveReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidMediaItemFutureMoveText() As String
            Get
                Return ResourceManager.GetString("InvalidMediaItemFutureMoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidNoParametersSuppliedText() As String
            Get
                Return ResourceManager.GetString("InvalidNoParametersSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidPacketrefText() As String
            Get
                Return ResourceManager.GetString("InvalidPacketrefText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidParametersPassedToReadLogItemsText() As String
            Get
                Return ResourceManager.GetString("InvalidParametersPassedToReadLogItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidQueuedownloadJsonText() As String
            Get
                Return ResourceManager.GetString("InvalidQueuedownloadJsonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidRangeText() As String
            Get
                Return ResourceManager.GetString("InvalidRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidSelectionText() As String
            Get
                Return ResourceManager.GetString("InvalidSelectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidSigninJsonText() As String
            Get
                Return ResourceManager.GetString("InvalidSigninJsonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidSqlserverinstanceInVaultText() As String
            Get
                Return ResourceManager.GetString("InvalidSqlserverinstanceInVaultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidStationIdText() As String
            Get
                Return ResourceManager.GetString("InvalidStationIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidViewdategenreJsonText() As String
            Get
                Return ResourceManager.GetString("InvalidViewdategenreJsonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidViewreleaseJsonText() As String
            Get
                Return ResourceManager.GetString("InvalidViewreleaseJsonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Item0AlreadyExistsInDatabaseSoHasNotBeenAddedText() As String
            Get
                Return ResourceManager.GetString("Item0AlreadyExistsInDatabaseSoHasNotBeenAddedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemAlreadyHasNoCategoriesText() As String
            Get
                Return ResourceManager.GetString("ItemAlreadyHasNoCategoriesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemCanBeDroppedTooltip() As String
            Get
                Return ResourceManager.GetString("ItemCanBeDroppedTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemCanBeFadedTooltip() As String
            Get
                Return ResourceManager.GetString("ItemCanBeFadedTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemEndingText() As String
            Get
                Return ResourceManager.GetString("ItemEndingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemHas0EndingClockRequired1EndingText() As String
            Get
                Return ResourceManager.GetString("ItemHas0EndingClockRequired1EndingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemHasNoArtistText() As String
            Get
                Return ResourceManager.GetString("ItemHasNoArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemHasTemporaryEditsTooltip() As String
            Get
                Return ResourceManager.GetString("ItemHasTemporaryEditsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemHistoryCanOnlyBeDisplayedForSongsLinksAdvertsText() As String
            Get
                Return ResourceManager.GetString("ItemHistoryCanOnlyBeDisplayedForSongsLinksAdvertsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemLockedText() As String
            Get
                Return ResourceManager.GetString("ItemLockedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemMustHaveAtLeastOneSelectedTagsTooltip() As String
            Get
                Return ResourceManager.GetString("ItemMustHaveAtLeastOneSelectedTagsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemMustNotHaveAnyTheseSelectedTagsTooltip() As String
            Get
                Return ResourceManager.GetString("ItemMustNotHaveAnyTheseSelectedTagsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemNearestPlaySeparationText() As String
            Get
                Return ResourceManager.GetString("ItemNearestPlaySeparationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemNotFoundInPacketText() As String
            Get
                Return ResourceManager.GetString("ItemNotFoundInPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemNotFoundText() As String
            Get
                Return ResourceManager.GetString("ItemNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemOptionsColonText() As String
            Get
                Return ResourceManager.GetString("ItemOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemPreviousNextDayNearestPlayText() As String
            Get
                Return ResourceManager.GetString("ItemPreviousNextDayNearestPlayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemsCannotBeDirectlyPreventedFromFollowingThemselvesHereInsteadSetMaxInRowTo1Tooltip() As String
            Get
                Return ResourceManager.GetString("ItemsCannotBeDirectlyPreventedFromFollowingThemselvesHereInsteadSetMaxInRowTo1Toolt" &
                        "ip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemsLeftStringFormatText() As String
            Get
                Return ResourceManager.GetString("ItemsLeftStringFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemsProperCaseText() As String
            Get
                Return ResourceManager.GetString("ItemsProperCaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemsText() As String
            Get
                Return ResourceManager.GetString("ItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemsWereFoundInLogFileNoneMatchedRequiredHourFirstHourAvailableInLogFileWasFor0Text() As String
            Get
                Return ResourceManager.GetString("ItemsWereFoundInLogFileNoneMatchedRequiredHourFirstHourAvailableInLogFileWasFor0Text" &
                        "", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemTitleCannotBeDeletedAsInUseByOneOrMoreMediaItemsText() As String
            Get
                Return ResourceManager.GetString("ItemTitleCannotBeDeletedAsInUseByOneOrMoreMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemTitlingText() As String
            Get
                Return ResourceManager.GetString("ItemTitlingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemWillAutomaticallyEndThisHardwareLineActivatedDuringItemText() As String
            Get
                Return ResourceManager.GetString("ItemWillAutomaticallyEndThisHardwareLineActivatedDuringItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToMediaitem0N0Text() As String
            Get
                Return ResourceManager.GetString("JumpToMediaitem0N0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToNextVoiceTrackText() As String
            Get
                Return ResourceManager.GetString("JumpToNextVoiceTrackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToPreviousVoiceTrackText() As String
            Get
                Return ResourceManager.GetString("JumpToPreviousVoiceTrackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToTheEndOfTheLoopImmediatelyTooltip() As String
            Get
                Return ResourceManager.GetString("JumpToTheEndOfTheLoopImmediatelyTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToThisMediaItemOnTheMediaWallText() As String
            Get
                Return ResourceManager.GetString("JumpToThisMediaItemOnTheMediaWallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property KeyForColumnDefinition0UndefinedText() As String
            Get
                Return ResourceManager.GetString("KeyForColumnDefinition0UndefinedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property KicksText() As String
            Get
                Return ResourceManager.GetString("KicksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LandForecastRequestToServerReturnedStatusCode01Text() As String
            Get
                Return ResourceManager.GetString("LandForecastRequestToServerReturnedStatusCode01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LastCompletedText() As String
            Get
                Return ResourceManager.GetString("LastCompletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LastPlayValueAgoStringFormatText() As String
            Get
                Return ResourceManager.GetString("LastPlayValueAgoStringFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LastStartedText() As String
            Get
                Return ResourceManager.GetString("LastStartedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LastStatusText() As String
            Get
                Return ResourceManager.GetString("LastStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LatestShowFromLogstartdatetimeChevronsText() As String
            Get
                Return ResourceManager.GetString("LatestShowFromLogstartdatetimeChevronsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LeaveSourceFilesWhereTheyAreText() As String
            Get
                Return ResourceManager.GetString("LeaveSourceFilesWhereTheyAreText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicenseColonText() As String
            Get
                Return ResourceManager.GetString("LicenseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicenseRenewFailedExpiryImminentWarningText() As String
            Get
                Return ResourceManager.GetString("LicenseRenewFailedExpiryImminentWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicenseRenewFailedExpiryNextValueDaysWarningText() As String
            Get
                Return ResourceManager.GetString("LicenseRenewFailedExpiryNextValueDaysWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Line0Text() As String
            Get
                Return ResourceManager.GetString("Line0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LineNumberColonText() As String
            Get
                Return ResourceManager.GetString("LineNumberColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LineStateColonText() As String
            Get
                Return ResourceManager.GetString("LineStateColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkCategoriesText() As String
            Get
                Return ResourceManager.GetString("LinkCategoriesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkCategoryBedsText() As String
            Get
                Return ResourceManager.GetString("LinkCategoryBedsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkCategoryContactUsText() As String
            Get
                Return ResourceManager.GetString("LinkCategoryContactUsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkCategoryDjShowSpecificText() As String
            Get
                Return ResourceManager.GetString("LinkCategoryDjShowSpecificText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkCategoryGoalsText() As String
            Get
                Return ResourceManager.GetString("LinkCategoryGoalsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkCategoryMusicDemonstratorText() As String
            Get
                Return ResourceManager.GetString("LinkCategoryMusicDemonstratorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkCategoryShowPromosText() As String
            Get
                Return ResourceManager.GetString("LinkCategoryShowPromosText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkCategorySocialPostsText() As String
            Get
                Return ResourceManager.GetString("LinkCategorySocialPostsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkCategoryStationIdsText() As String
            Get
                Return ResourceManager.GetString("LinkCategoryStationIdsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkCategorySweepersText() As String
            Get
                Return ResourceManager.GetString("LinkCategorySweepersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkCategoryWeightingsText() As String
            Get
                Return ResourceManager.GetString("LinkCategoryWeightingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinksText() As String
            Get
                Return ResourceManager.GetString("LinksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkToAGaldeLioStationPromptText() As String
            Get
                Return ResourceManager.GetString("LinkToAGaldeLioStationPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListAudioFilesIncludingMetadataInAnExcelXlsOrXlsxFileText() As String
            Get
                Return ResourceManager.GetString("ListAudioFilesIncludingMetadataInAnExcelXlsOrXlsxFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListAudioFilesIncludingMetadataInCsvFileText() As String
            Get
                Return ResourceManager.GetString("ListAudioFilesIncludingMetadataInCsvFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListAvailableArtistGroupCollectionsCouldNotBeDownloadedPleaseWaitFewMinutesTryAgainText() As String
            Get
                Return ResourceManager.GetString("ListAvailableArtistGroupCollectionsCouldNotBeDownloadedPleaseWaitFewMinutesTryAgainT" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListAvailableSystemPromptsCouldNotBeDownloadedPleaseWaitFewMinutesTryAgainText() As String
            Get
                Return ResourceManager.GetString("ListAvailableSystemPromptsCouldNotBeDownloadedPleaseWaitFewMinutesTryAgainText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListClockAssignmentSetsText() As String
            Get
                Return ResourceManager.GetString("ListClockAssignmentSetsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListFileFieldColonText() As String
            Get
                Return ResourceManager.GetString("ListFileFieldColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListFileText() As String
            Get
                Return ResourceManager.GetString("ListFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListMetadataOnlyEntriesInAnExcelXlsOrXlsxFileText() As String
            Get
                Return ResourceManager.GetString("ListMetadataOnlyEntriesInAnExcelXlsOrXlsxFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListMetadataOnlyEntriesInCsvFileText() As String
            Get
                Return ResourceManager.GetString("ListMetadataOnlyEntriesInCsvFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LiveReadScriptFileLocationCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("LiveReadScriptFileLocationCouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadedPlayoutSettingsFromColon0Text() As String
            Get
                Return ResourceManager.GetString("LoadedPlayoutSettingsFromColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadedResSettingsFromColonText() As String
            Get
                Return ResourceManager.GetString("LoadedResSettingsFromColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadedSharedSettingsFromColon0Text() As String
            Get
                Return ResourceManager.GetString("LoadedSharedSettingsFromColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadedSharedSettingsFromColonText() As String
            Get
                Return ResourceManager.GetString("LoadedSharedSettingsFromColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadFromAnotherDatabaseTooltip() As String
            Get
                Return ResourceManager.GetString("LoadFromAnotherDatabaseTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadFromMusic1DatabaseText() As String
            Get
                Return ResourceManager.GetString("LoadFromMusic1DatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadFromIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("LoadFromIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadFromRcsSelectorV15DatabaseText() As String
            Get
                Return ResourceManager.GetString("LoadFromRcsSelectorV15DatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingFileEllipsisText() As String
            Get
                Return ResourceManager.GetString("LoadingFileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingListFromValueErrorText() As String
            Get
                Return ResourceManager.GetString("LoadingListFromValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingLogFile0Text() As String
            Get
                Return ResourceManager.GetString("LoadingLogFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingProfile0EllipsisText() As String
            Get
                Return ResourceManager.GetString("LoadingProfile0EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingProfile0Text() As String
            Get
                Return ResourceManager.GetString("LoadingProfile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingProfileCheckingConnectionToSqlServerEllipsisText() As String
            Get
                Return ResourceManager.GetString("LoadingProfileCheckingConnectionToSqlServerEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingSharedSettingsEllipsisText() As String
            Get
                Return ResourceManager.GetString("LoadingSharedSettingsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingTaskSchedulerText() As String
            Get
                Return ResourceManager.GetString("LoadingTaskSchedulerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingTheDirectoryDatabaseProfileSettingsErrorText() As String
            Get
                Return ResourceManager.GetString("LoadingTheDirectoryDatabaseProfileSettingsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadListFilesEgCsvXlsXlsxText() As String
            Get
                Return ResourceManager.GetString("LoadListFilesEgCsvXlsXlsxText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadPresetText() As String
            Get
                Return ResourceManager.GetString("LoadPresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalCacheDataFileLocationValueDoesNotExistCreateItPromptText() As String
            Get
                Return ResourceManager.GetString("LocalCacheDataFileLocationValueDoesNotExistCreateItPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalCacheDataLocationMustBeFolderOnALocalDriveText() As String
            Get
                Return ResourceManager.GetString("LocalCacheDataLocationMustBeFolderOnALocalDriveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalCacheDataLocationMustBeSubfolderOnLocalDriveText() As String
            Get
                Return ResourceManager.GetString("LocalCacheDataLocationMustBeSubfolderOnLocalDriveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalhostExampleText() As String
            Get
                Return ResourceManager.GetString("LocalhostExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalVoicesDoNotSupportVoiceModelsText() As String
            Get
                Return ResourceManager.GetString("LocalVoicesDoNotSupportVoiceModelsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocationDataFilesColonText() As String
            Get
                Return ResourceManager.GetString("LocationDataFilesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocationsMediaFilesForSpecificMediaRangesColonText() As String
            Get
                Return ResourceManager.GetString("LocationsMediaFilesForSpecificMediaRangesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LockedColonText() As String
            Get
                Return ResourceManager.GetString("LockedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LockedTooltip() As String
            Get
                Return ResourceManager.GetString("LockedTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogAnalysisText() As String
            Get
                Return ResourceManager.GetString("LogAnalysisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogEditingNoPlaybackSegueEditorSmartinfoText() As String
            Get
                Return ResourceManager.GetString("LogEditingNoPlaybackSegueEditorSmartinfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogEditingPlayback0OnAirControlSegueEditorSmartinfoText() As String
            Get
                Return ResourceManager.GetString("LogEditingPlayback0OnAirControlSegueEditorSmartinfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFile0DoesNotExistText() As String
            Get
                Return ResourceManager.GetString("LogFile0DoesNotExistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFileAnAdvertLogFileDoYouWantToLoadOnlyNextAdvertBreakQuestionText() As String
            Get
                Return ResourceManager.GetString("LogFileAnAdvertLogFileDoYouWantToLoadOnlyNextAdvertBreakQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFileCouldNotBeRead0Text() As String
            Get
                Return ResourceManager.GetString("LogFileCouldNotBeRead0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFileCouldNotBeReadText() As String
            Get
                Return ResourceManager.GetString("LogFileCouldNotBeReadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFileDidNotContainAnyEntriesForThisHour0Text() As String
            Get
                Return ResourceManager.GetString("LogFileDidNotContainAnyEntriesForThisHour0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFileIsAMusicLogFileDoYouWantToLoadOnlyCurrentHourQuestionText() As String
            Get
                Return ResourceManager.GetString("LogFileIsAMusicLogFileDoYouWantToLoadOnlyCurrentHourQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFileNotFound0Text() As String
            Get
                Return ResourceManager.GetString("LogFileNotFound0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogfileslocationNotSetInExportSettingsText() As String
            Get
                Return ResourceManager.GetString("LogfileslocationNotSetInExportSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFileWasEmpty0Text() As String
            Get
                Return ResourceManager.GetString("LogFileWasEmpty0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFileWasFoundCouldNotBeLoadedText() As String
            Get
                Return ResourceManager.GetString("LogFileWasFoundCouldNotBeLoadedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFileWasNotImportedBecauseTheseHoursAlreadyExistInLogColon0Text() As String
            Get
                Return ResourceManager.GetString("LogFileWasNotImportedBecauseTheseHoursAlreadyExistInLogColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoggedInToMixcloudText() As String
            Get
                Return ResourceManager.GetString("LoggedInToMixcloudText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoggingInToMixcloudText() As String
            Get
                Return ResourceManager.GetString("LoggingInToMixcloudText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogHourCouldNotBeReadFromRemoteDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("LogHourCouldNotBeReadFromRemoteDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogImportSimpleClockFallbackText() As String
            Get
                Return ResourceManager.GetString("LogImportSimpleClockFallbackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginCredentialsColonText() As String
            Get
                Return ResourceManager.GetString("LoginCredentialsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginDisabledText() As String
            Get
                Return ResourceManager.GetString("LoginDisabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginToMixcloudToContinueText() As String
            Get
                Return ResourceManager.GetString("LoginToMixcloudToContinueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginValueText() As String
            Get
                Return ResourceManager.GetString("LoginValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogItemsText() As String
            Get
                Return ResourceManager.GetString("LogItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogItemText() As String
            Get
                Return ResourceManager.GetString("LogItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogoutValueFromRemoteValueText() As String
            Get
                Return ResourceManager.GetString("LogoutValueFromRemoteValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogPermissionsColonText() As String
            Get
                Return ResourceManager.GetString("LogPermissionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogPlaybackModesColonText() As String
            Get
                Return ResourceManager.GetString("LogPlaybackModesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogText() As String
            Get
                Return ResourceManager.GetString("LogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LookingForAzureSettingsForStation0EllipsisText() As String
            Get
                Return ResourceManager.GetString("LookingForAzureSettingsForStation0EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LookingForInfoToImportFromAutoTrackText() As String
            Get
                Return ResourceManager.GetString("LookingForInfoToImportFromAutoTrackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LookingForNextAvailable0MediaIdText() As String
            Get
                Return ResourceManager.GetString("LookingForNextAvailable0MediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LookupViaExternalReferenceText() As String
            Get
                Return ResourceManager.GetString("LookupViaExternalReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LookupViaMediaIdText() As String
            Get
                Return ResourceManager.GetString("LookupViaMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainManagementMyriadDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("MainManagementMyriadDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaleWithBracketsText() As String
            Get
                Return ResourceManager.GetString("MaleWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageEnablerCodeText() As String
            Get
                Return ResourceManager.GetString("ManageEnablerCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageText() As String
            Get
                Return ResourceManager.GetString("ManageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManuallyDesignClockLayoutByAddingClockItemsTooltip() As String
            Get
                Return ResourceManager.GetString("ManuallyDesignClockLayoutByAddingClockItemsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManuallySetClockSettingsText() As String
            Get
                Return ResourceManager.GetString("ManuallySetClockSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MarkingClock0AsDeletedInDatabaseText() As String
            Get
                Return ResourceManager.GetString("MarkingClock0AsDeletedInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MarkingItemValueAsPlayedInDeckForStationValueCategoryValueText() As String
            Get
                Return ResourceManager.GetString("MarkingItemValueAsPlayedInDeckForStationValueCategoryValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MarkingLogItem0AsPlayedInDatabaseText() As String
            Get
                Return ResourceManager.GetString("MarkingLogItem0AsPlayedInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MarkingLogItem0AsPlayedInSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("MarkingLogItem0AsPlayedInSqlDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MarkingLogItem0AsPlayingText() As String
            Get
                Return ResourceManager.GetString("MarkingLogItem0AsPlayingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MassChangeMediaText() As String
            Get
                Return ResourceManager.GetString("MassChangeMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaBrowserText() As String
            Get
                Return ResourceManager.GetString("MediaBrowserText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaContentTypesPermissionsText() As String
            Get
                Return ResourceManager.GetString("MediaContentTypesPermissionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaCouldNotBeReplacedText() As String
            Get
                Return ResourceManager.GetString("MediaCouldNotBeReplacedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaEditorSettingsColonText() As String
            Get
                Return ResourceManager.GetString("MediaEditorSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaEngineConnectionsColonText() As String
            Get
                Return ResourceManager.GetString("MediaEngineConnectionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaEngineRunsWithinMyriadPlayoutRecommendedText() As String
            Get
                Return ResourceManager.GetString("MediaEngineRunsWithinMyriadPlayoutRecommendedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaFile0CouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("MediaFile0CouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaFileExtensionNotRecognisedText() As String
            Get
                Return ResourceManager.GetString("MediaFileExtensionNotRecognisedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaFileNotFound0Text() As String
            Get
                Return ResourceManager.GetString("MediaFileNotFound0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaFilesColonText() As String
            Get
                Return ResourceManager.GetString("MediaFilesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaHasNoContentText() As String
            Get
                Return ResourceManager.GetString("MediaHasNoContentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaId01RejectedDueTo2Text() As String
            Get
                Return ResourceManager.GetString("MediaId01RejectedDueTo2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaId0Title1Status2Reference3Length4LastModified5ColonText() As String
            Get
                Return ResourceManager.GetString("MediaId0Title1Status2Reference3Length4LastModified5ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIdAlreadyInUse0CouldNotBeDeletedText() As String
            Get
                Return ResourceManager.GetString("MediaIdAlreadyInUse0CouldNotBeDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIdAlreadyInUseValueText() As String
            Get
                Return ResourceManager.GetString("MediaIdAlreadyInUseValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIdMustBeBetween1AndValueText() As String
            Get
                Return ResourceManager.GetString("MediaIdMustBeBetween1AndValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIdOffsetText() As String
            Get
                Return ResourceManager.GetString("MediaIdOffsetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIdOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MediaIdOptionsColonText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
