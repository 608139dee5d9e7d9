Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    Partial Public Class DatabaseResources
        
        Public Shared ReadOnly Property SendNowPlayingInformationText() As String
            Get
                Return ResourceManager.GetString("SendNowPlayingInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendScheduledLogToExternalPlayoutSystemsText() As String
            Get
                Return ResourceManager.GetString("SendScheduledLogToExternalPlayoutSystemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendsTheScheduledLogToTheSelectedExternalPlayoutSystemsText() As String
            Get
                Return ResourceManager.GetString("SendsTheScheduledLogToTheSelectedExternalPlayoutSystemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendToBlueskyTooltip() As String
            Get
                Return ResourceManager.GetString("SendToBlueskyTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendToFacebookTooltip() As String
            Get
                Return ResourceManager.GetString("SendToFacebookTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendToPadText() As String
            Get
                Return ResourceManager.GetString("SendToPadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendToPlayoutText() As String
            Get
                Return ResourceManager.GetString("SendToPlayoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendToTwitterTooltip() As String
            Get
                Return ResourceManager.GetString("SendToTwitterTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SentFrom0Text() As String
            Get
                Return ResourceManager.GetString("SentFrom0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SeparationsAreOnlyAvailableWithMyriadScheduleProEnabledStationsText() As String
            Get
                Return ResourceManager.GetString("SeparationsAreOnlyAvailableWithMyriadScheduleProEnabledStationsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SeparatorMediaItemToPlayInBetweenHooksColonText() As String
            Get
                Return ResourceManager.GetString("SeparatorMediaItemToPlayInBetweenHooksColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerCertificateErrorOccurredWhileReadingWeatherDataFrom0ColonText() As String
            Get
                Return ResourceManager.GetString("ServerCertificateErrorOccurredWhileReadingWeatherDataFrom0ColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerLookupFailedText() As String
            Get
                Return ResourceManager.GetString("ServerLookupFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerNameIpAddressColonText() As String
            Get
                Return ResourceManager.GetString("ServerNameIpAddressColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerValueDatabaseValueColonText() As String
            Get
                Return ResourceManager.GetString("ServerValueDatabaseValueColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetAsDefaultText() As String
            Get
                Return ResourceManager.GetString("SetAsDefaultText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetAsTheDefaultSettingsText() As String
            Get
                Return ResourceManager.GetString("SetAsTheDefaultSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetAudioRelatedOptionsForImportedMediaText() As String
            Get
                Return ResourceManager.GetString("SetAudioRelatedOptionsForImportedMediaText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetGaldeLioLogoAsMyriadStationLogoText() As String
            Get
                Return ResourceManager.GetString("SetGaldeLioLogoAsMyriadStationLogoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetCriteriaMyriadScheduleWillUseToSelectContentText() As String
            Get
                Return ResourceManager.GetString("SetCriteriaMyriadScheduleWillUseToSelectContentText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetDatesCapitalisedText() As String
            Get
                Return ResourceManager.GetString("SetDatesCapitalisedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetDatesForSelectedItemText() As String
            Get
                Return ResourceManager.GetString("SetDatesForSelectedItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetDatesText() As String
            Get
                Return ResourceManager.GetString("SetDatesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetFocusToTheWaveformOnOpenText() As String
            Get
                Return ResourceManager.GetString("SetFocusToTheWaveformOnOpenText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetFocusToWaveformText() As String
            Get
                Return ResourceManager.GetString("SetFocusToWaveformText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetItemTypeColonText() As String
            Get
                Return ResourceManager.GetString("SetItemTypeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetReferenceColon0Text() As String
            Get
                Return ResourceManager.GetString("SetReferenceColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetsAllCategoryWeightingsToZeroText() As String
            Get
                Return ResourceManager.GetString("SetsAllCategoryWeightingsToZeroText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetSchedulingOptionsCanBeChangedAfterImportColonText() As String
            Get
                Return ResourceManager.GetString("SetSchedulingOptionsCanBeChangedAfterImportColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingAdvertLineSettingsFromSuppliedInformationText() As String
            Get
                Return ResourceManager.GetString("SettingAdvertLineSettingsFromSuppliedInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingAllChainTypesForLogItemsInHour0To1InDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingAllChainTypesForLogItemsInHour0To1InDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingAllChainTypesForLogItemsInHourToInSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingAllChainTypesForLogItemsInHourToInSqlDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingExternalReferenceForMediaItem0To1Text() As String
            Get
                Return ResourceManager.GetString("SettingExternalReferenceForMediaItem0To1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingLogItem0EndTypeTo1InDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingLogItem0EndTypeTo1InDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingLogItem0EndTypeTo1InSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingLogItem0EndTypeTo1InSqlDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingLogItem0FailurecodeTo1InDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingLogItem0FailurecodeTo1InDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingLogItem0FailurecodeTo1InSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingLogItem0FailurecodeTo1InSqlDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingLogItem0FlagsTo1InDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingLogItem0FlagsTo1InDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingLogItem0FlagsTo1InSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingLogItem0FlagsTo1InSqlDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingLogItem0StartTimeTo1InDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingLogItem0StartTimeTo1InDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingLogItem0StartTimeTo1InSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingLogItem0StartTimeTo1InSqlDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingMediaItemsExternalReferenceToValueText() As String
            Get
                Return ResourceManager.GetString("SettingMediaItemsExternalReferenceToValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingMyriadChannelFaderPositionText() As String
            Get
                Return ResourceManager.GetString("SettingMyriadChannelFaderPositionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingNewDefaultClockassignmentsetsForStation0Text() As String
            Get
                Return ResourceManager.GetString("SettingNewDefaultClockassignmentsetsForStation0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsCouldNotBeImportedColonText() As String
            Get
                Return ResourceManager.GetString("SettingsCouldNotBeImportedColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingSplitBreakLogItem0LengthTo1InDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingSplitBreakLogItem0LengthTo1InDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingSplitBreakLogItem0LengthTo1InSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingSplitBreakLogItem0LengthTo1InSqlDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingSplitGroupLogItem0LengthTo1InDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingSplitGroupLogItem0LengthTo1InDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingSplitGroupLogItem0LengthTo1InSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingSplitGroupLogItem0LengthTo1InSqlDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsSummaryText() As String
            Get
                Return ResourceManager.GetString("SettingsSummaryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingStatusForMediaItem0To1Text() As String
            Get
                Return ResourceManager.GetString("SettingStatusForMediaItem0To1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsUpdatedText() As String
            Get
                Return ResourceManager.GetString("SettingsUpdatedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsWereSuccessfullyImportedFromValueText() As String
            Get
                Return ResourceManager.GetString("SettingsWereSuccessfullyImportedFromValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingUpEllipsisText() As String
            Get
                Return ResourceManager.GetString("SettingUpEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingUpMyriadPlayoutErrorText() As String
            Get
                Return ResourceManager.GetString("SettingUpMyriadPlayoutErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingUpMyriadText() As String
            Get
                Return ResourceManager.GetString("SettingUpMyriadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingUpWatcherToCheckForUpdatesToAdvertLogFilesInValueText() As String
            Get
                Return ResourceManager.GetString("SettingUpWatcherToCheckForUpdatesToAdvertLogFilesInValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetToSelectedClockText() As String
            Get
                Return ResourceManager.GetString("SetToSelectedClockText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShareReUseThisVoiceTrackWithOneOrMoreStationsText() As String
            Get
                Return ResourceManager.GetString("ShareReUseThisVoiceTrackWithOneOrMoreStationsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowPreviouslyDeletedVersionsThisMediaItemThatHaveBeenMovedToRecycledFolderText() As String
            Get
                Return ResourceManager.GetString("ShowPreviouslyDeletedVersionsThisMediaItemThatHaveBeenMovedToRecycledFolderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowScheduledLogText() As String
            Get
                Return ResourceManager.GetString("ShowScheduledLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowsDetailedInformationAboutEachHourInTheSelectedDateRangeTooltip() As String
            Get
                Return ResourceManager.GetString("ShowsDetailedInformationAboutEachHourInTheSelectedDateRangeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowStatisticsForAllMediaItemsTooltip() As String
            Get
                Return ResourceManager.GetString("ShowStatisticsForAllMediaItemsTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowsWhichClocksWillBeUsedForEachHourInTheSelectedDateRangeTakingIntoAccountAnyMultipleWeekAssignmentsEtcProOnlyTooltip() As String
            Get
                Return ResourceManager.GetString("ShowsWhichClocksWillBeUsedForEachHourInTheSelectedDateRangeTakingIntoAccountAnyMultiple" & _
                        "WeekAssignmentsEtcProOnlyTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowThisStationInSelectStationWindowText() As String
            Get
                Return ResourceManager.GetString("ShowThisStationInSelectStationWindowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowWarningIndicatorMyriadOcpUnableToUpdateAnOutputText() As String
            Get
                Return ResourceManager.GetString("ShowWarningIndicatorMyriadOcpUnableToUpdateAnOutputText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShufflesText() As String
            Get
                Return ResourceManager.GetString("ShufflesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShufflingDeckText() As String
            Get
                Return ResourceManager.GetString("ShufflingDeckText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShutdownTaskSchedulerCompleteText() As String
            Get
                Return ResourceManager.GetString("ShutdownTaskSchedulerCompleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShutdownTaskSchedulerEllipsisText() As String
            Get
                Return ResourceManager.GetString("ShutdownTaskSchedulerEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShuttingDownListenersText() As String
            Get
                Return ResourceManager.GetString("ShuttingDownListenersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShuttingDownTaskManagerText() As String
            Get
                Return ResourceManager.GetString("ShuttingDownTaskManagerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SigninFailedText() As String
            Get
                Return ResourceManager.GetString("SigninFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SimpleClockText() As String
            Get
                Return ResourceManager.GetString("SimpleClockText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SimulcastOptionsColonText() As String
            Get
                Return ResourceManager.GetString("SimulcastOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SingleOrMultipleAudioFilesFromFolderOnThisComputerOrFolderOnYourLocalNetworkText() As String
            Get
                Return ResourceManager.GetString("SingleOrMultipleAudioFilesFromFolderOnThisComputerOrFolderOnYourLocalNetworkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SiteLicenseNotFoundUsingEvaluationLicense() As String
            Get
                Return ResourceManager.GetString("SiteLicenseNotFoundUsingEvaluationLicense", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SkipAnySongLinksInSimulcastFileWhereClockPositionWillBeScheduledLocallyText() As String
            Get
                Return ResourceManager.GetString("SkipAnySongLinksInSimulcastFileWhereClockPositionWillBeScheduledLocallyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SkippedParenthesesText() As String
            Get
                Return ResourceManager.GetString("SkippedParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Skipping0Text() As String
            Get
                Return ResourceManager.GetString("Skipping0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SkippingAlreadyInLogText() As String
            Get
                Return ResourceManager.GetString("SkippingAlreadyInLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SkipThisPageNextTimeText() As String
            Get
                Return ResourceManager.GetString("SkipThisPageNextTimeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SmartInfoCannotDisplayHtmlNotesText() As String
            Get
                Return ResourceManager.GetString("SmartInfoCannotDisplayHtmlNotesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SmartinfoDoesNotIncludeLogEditingOrPlaybackText() As String
            Get
                Return ResourceManager.GetString("SmartinfoDoesNotIncludeLogEditingOrPlaybackText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SmtpServerColonText() As String
            Get
                Return ResourceManager.GetString("SmtpServerColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SocialMediaMessageText() As String
            Get
                Return ResourceManager.GetString("SocialMediaMessageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SocialMediaTabCaptionText() As String
            Get
                Return ResourceManager.GetString("SocialMediaTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SoftDeletedFromLogText() As String
            Get
                Return ResourceManager.GetString("SoftDeletedFromLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SoftdeletedText() As String
            Get
                Return ResourceManager.GetString("SoftdeletedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SoftDeletingInformationInStationDatabaseLogErrorText() As String
            Get
                Return ResourceManager.GetString("SoftDeletingInformationInStationDatabaseLogErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SomeErrorsSpaceText() As String
            Get
                Return ResourceManager.GetString("SomeErrorsSpaceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongAttributesUpperText() As String
            Get
                Return ResourceManager.GetString("SongAttributesUpperText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongCategoriesText() As String
            Get
                Return ResourceManager.GetString("SongCategoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongCategoryGoalsText() As String
            Get
                Return ResourceManager.GetString("SongCategoryGoalsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongCategoryWeightingsText() As String
            Get
                Return ResourceManager.GetString("SongCategoryWeightingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongCharacteristicsByHourUpperText() As String
            Get
                Return ResourceManager.GetString("SongCharacteristicsByHourUpperText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongfactsCouldNotBeRetrievedHtmlText() As String
            Get
                Return ResourceManager.GetString("SongfactsCouldNotBeRetrievedHtmlText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongfactsDisplayPoweredByGaldeLioPlatformSoYouWillNeedToEnterYourGaldeLioApiKeyText() As String
            Get
                Return ResourceManager.GetString("SongfactsDisplayPoweredByGaldeLioPlatformSoYouWillNeedToEnterYourGaldeLioAp" & _
                        "iKeyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongsFullStopText() As String
            Get
                Return ResourceManager.GetString("SongsFullStopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongsOnlyText() As String
            Get
                Return ResourceManager.GetString("SongsOnlyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongsText() As String
            Get
                Return ResourceManager.GetString("SongsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagAListText() As String
            Get
                Return ResourceManager.GetString("SongTagAListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagBListText() As String
            Get
                Return ResourceManager.GetString("SongTagBListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagBluesText() As String
            Get
                Return ResourceManager.GetString("SongTagBluesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagClassicalText() As String
            Get
                Return ResourceManager.GetString("SongTagClassicalText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagCListText() As String
            Get
                Return ResourceManager.GetString("SongTagCListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagCountryText() As String
            Get
                Return ResourceManager.GetString("SongTagCountryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagDanceText() As String
            Get
                Return ResourceManager.GetString("SongTagDanceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagFillerText() As String
            Get
                Return ResourceManager.GetString("SongTagFillerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagGoldText() As String
            Get
                Return ResourceManager.GetString("SongTagGoldText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagHourOpenerText() As String
            Get
                Return ResourceManager.GetString("SongTagHourOpenerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagImageText() As String
            Get
                Return ResourceManager.GetString("SongTagImageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagIndieText() As String
            Get
                Return ResourceManager.GetString("SongTagIndieText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagInstrumentalText() As String
            Get
                Return ResourceManager.GetString("SongTagInstrumentalText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagJazzText() As String
            Get
                Return ResourceManager.GetString("SongTagJazzText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagPopText() As String
            Get
                Return ResourceManager.GetString("SongTagPopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagRecurrentText() As String
            Get
                Return ResourceManager.GetString("SongTagRecurrentText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagRnbText() As String
            Get
                Return ResourceManager.GetString("SongTagRnbText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagRockText() As String
            Get
                Return ResourceManager.GetString("SongTagRockText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagSoulText() As String
            Get
                Return ResourceManager.GetString("SongTagSoulText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagWeekendPartyText() As String
            Get
                Return ResourceManager.GetString("SongTagWeekendPartyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongTagXmasText() As String
            Get
                Return ResourceManager.GetString("SongTagXmasText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongWillOnlyBeScheduledNotAlreadyInAnySelectedHourRangesText() As String
            Get
                Return ResourceManager.GetString("SongWillOnlyBeScheduledNotAlreadyInAnySelectedHourRangesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceAttribute0Has1DifferentValuesInTheMAirListDatabaseButTheSelectedDestinationMyriadMediaAttribute2CanOnlySupportUpTo3DifferentValuesText() As String
            Get
                Return ResourceManager.GetString("SourceAttribute0Has1DifferentValuesInTheMAirListDatabaseButTheSelectedDestinationMyriadM" & _
                        "ediaAttribute2CanOnlySupportUpTo3DifferentValuesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceFileText() As String
            Get
                Return ResourceManager.GetString("SourceFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceHourEmptyForValueText() As String
            Get
                Return ResourceManager.GetString("SourceHourEmptyForValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceLogColonText() As String
            Get
                Return ResourceManager.GetString("SourceLogColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceStartHourColonText() As String
            Get
                Return ResourceManager.GetString("SourceStartHourColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceStationColonText() As String
            Get
                Return ResourceManager.GetString("SourceStationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpaceYearColon0Text() As String
            Get
                Return ResourceManager.GetString("SpaceYearColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpecificRangeColonText() As String
            Get
                Return ResourceManager.GetString("SpecificRangeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpecificStationsColonText() As String
            Get
                Return ResourceManager.GetString("SpecificStationsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpecifiedSecurityGroupCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("SpecifiedSecurityGroupCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpecifiesTheNumberOfPlaysInRangeAText() As String
            Get
                Return ResourceManager.GetString("SpecifiesTheNumberOfPlaysInRangeAText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpecifiesTheNumberOfPlaysInRangeBText() As String
            Get
                Return ResourceManager.GetString("SpecifiesTheNumberOfPlaysInRangeBText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpecifiesTheNumberOfPlaysInRangeCText() As String
            Get
                Return ResourceManager.GetString("SpecifiesTheNumberOfPlaysInRangeCText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpecifiesTheNumberOfPlaysInRangeDText() As String
            Get
                Return ResourceManager.GetString("SpecifiesTheNumberOfPlaysInRangeDText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpecifiesTheNumberOfPlaysInRangeEText() As String
            Get
                Return ResourceManager.GetString("SpecifiesTheNumberOfPlaysInRangeEText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpecifiesTheNumberOfPlaysInRangeFText() As String
            Get
                Return ResourceManager.GetString("SpecifiesTheNumberOfPlaysInRangeFText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitCountText() As String
            Get
                Return ResourceManager.GetString("SplitCountText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitGroupIDNumberText() As String
            Get
                Return ResourceManager.GetString("SplitGroupIDNumberText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitGroupsColonText() As String
            Get
                Return ResourceManager.GetString("SplitGroupsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitGroupsSetToSweepWillBePlacedInTheScheduledLogWithASweptEndingAndWillNeverHaveTheirInformationSentAsTheNowPlayingItemTooltip() As String
            Get
                Return ResourceManager.GetString("SplitGroupsSetToSweepWillBePlacedInTheScheduledLogWithASweptEndingAndWillNeverHaveTheirIn" & _
                        "formationSentAsTheNowPlayingItemTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitGroupsText() As String
            Get
                Return ResourceManager.GetString("SplitGroupsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitManagerInformationText() As String
            Get
                Return ResourceManager.GetString("SplitManagerInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitPlayerText() As String
            Get
                Return ResourceManager.GetString("SplitPlayerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitStationText() As String
            Get
                Return ResourceManager.GetString("SplitStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SqlconnectWasInvalidText() As String
            Get
                Return ResourceManager.GetString("SqlconnectWasInvalidText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SqlLocationValueText() As String
            Get
                Return ResourceManager.GetString("SqlLocationValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SqlPagesOfDataText() As String
            Get
                Return ResourceManager.GetString("SqlPagesOfDataText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SquashedDecksText() As String
            Get
                Return ResourceManager.GetString("SquashedDecksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Squashing0DecksText() As String
            Get
                Return ResourceManager.GetString("Squashing0DecksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartDateNotSetText() As String
            Get
                Return ResourceManager.GetString("StartDateNotSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartEachSelectionWithThisMediaItemColonText() As String
            Get
                Return ResourceManager.GetString("StartEachSelectionWithThisMediaItemColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartedAndImmediatelyFinishedText() As String
            Get
                Return ResourceManager.GetString("StartedAndImmediatelyFinishedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartFromMediaIdColonText() As String
            Get
                Return ResourceManager.GetString("StartFromMediaIdColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartIdText() As String
            Get
                Return ResourceManager.GetString("StartIdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingDatabaseMaintenanceEllipsisText() As String
            Get
                Return ResourceManager.GetString("StartingDatabaseMaintenanceEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingNewTransactionToMergeAdvertsFor0Text() As String
            Get
                Return ResourceManager.GetString("StartingNewTransactionToMergeAdvertsFor0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingSqlNotificationsForDatabaseValueErrorText() As String
            Get
                Return ResourceManager.GetString("StartingSqlNotificationsForDatabaseValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingTaskSchedulerCompleteText() As String
            Get
                Return ResourceManager.GetString("StartingTaskSchedulerCompleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingTaskSchedulerEllipsisText() As String
            Get
                Return ResourceManager.GetString("StartingTaskSchedulerEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartLogHourColonText() As String
            Get
                Return ResourceManager.GetString("StartLogHourColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartMediaIdCannotBeGreaterThanEndMediaIdText() As String
            Get
                Return ResourceManager.GetString("StartMediaIdCannotBeGreaterThanEndMediaIdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartMediaIdMustBeBetween1AndValueText() As String
            Get
                Return ResourceManager.GetString("StartMediaIdMustBeBetween1AndValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartMediaIdMustBeLessThanOrSameAsEndMediaIdText() As String
            Get
                Return ResourceManager.GetString("StartMediaIdMustBeLessThanOrSameAsEndMediaIdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartNextItemTooltip() As String
            Get
                Return ResourceManager.GetString("StartNextItemTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartOrEndTimeMissingText() As String
            Get
                Return ResourceManager.GetString("StartOrEndTimeMissingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartStopPlayingItemsText() As String
            Get
                Return ResourceManager.GetString("StartStopPlayingItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartThisTaskImmediatelyTooltip() As String
            Get
                Return ResourceManager.GetString("StartThisTaskImmediatelyTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartTimeColon0Text() As String
            Get
                Return ResourceManager.GetString("StartTimeColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartYearText() As String
            Get
                Return ResourceManager.GetString("StartYearText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Station0CouldNotBeFoundInDatabaseText() As String
            Get
                Return ResourceManager.GetString("Station0CouldNotBeFoundInDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Station0NotYetInDatabaseText() As String
            Get
                Return ResourceManager.GetString("Station0NotYetInDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationAttributesColonText() As String
            Get
                Return ResourceManager.GetString("StationAttributesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationCallSignColonText() As String
            Get
                Return ResourceManager.GetString("StationCallSignColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationCharacteristicStatisticsCouldNotBeReadFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("StationCharacteristicStatisticsCouldNotBeReadFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationColon0Text() As String
            Get
                Return ResourceManager.GetString("StationColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationCouldNotBeDeletedColonText() As String
            Get
                Return ResourceManager.GetString("StationCouldNotBeDeletedColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("StationCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationDetailsColonText() As String
            Get
                Return ResourceManager.GetString("StationDetailsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationEnabledText() As String
            Get
                Return ResourceManager.GetString("StationEnabledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationEnablerCodeEllipsisText() As String
            Get
                Return ResourceManager.GetString("StationEnablerCodeEllipsisText", resourceCulture)
            End Get
        End Property
        
    End Class
End Namespace
