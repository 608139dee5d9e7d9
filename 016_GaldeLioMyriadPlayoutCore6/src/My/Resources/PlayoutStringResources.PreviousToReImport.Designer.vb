Option Strict On
Option Explicit On

Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property PreviousHourMenuText() As String
            Get
                Return ResourceManager.GetString("PreviousHourMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintHourText() As String
            Get
                Return ResourceManager.GetString("PrintHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintingLogText() As String
            Get
                Return ResourceManager.GetString("PrintingLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintLogCtrlPText() As String
            Get
                Return ResourceManager.GetString("PrintLogCtrlPText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintLogText() As String
            Get
                Return ResourceManager.GetString("PrintLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintsOneOrMoreHoursFromLogText() As String
            Get
                Return ResourceManager.GetString("PrintsOneOrMoreHoursFromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintThisHourMenuText() As String
            Get
                Return ResourceManager.GetString("PrintThisHourMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintThisHourText() As String
            Get
                Return ResourceManager.GetString("PrintThisHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessCompletedWithoutAnyErrorsReportedHoweverNoLogfilesWereWrittenText() As String
            Get
                Return ResourceManager.GetString("ProcessCompletedWithoutAnyErrorsReportedHoweverNoLogfilesWereWrittenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Processing0PercentEllipsisText() As String
            Get
                Return ResourceManager.GetString("Processing0PercentEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessingAction0Of12CompleteEllipsisText() As String
            Get
                Return ResourceManager.GetString("ProcessingAction0Of12CompleteEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessingComplete00Text() As String
            Get
                Return ResourceManager.GetString("ProcessingComplete00Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessingCompleteText() As String
            Get
                Return ResourceManager.GetString("ProcessingCompleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessingEllipsisText() As String
            Get
                Return ResourceManager.GetString("ProcessingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessingMediaEllipsisText() As String
            Get
                Return ResourceManager.GetString("ProcessingMediaEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessingText() As String
            Get
                Return ResourceManager.GetString("ProcessingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessingTheAutomaticLoginWithGaldeLioCredentialsErrorText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheAutomaticLoginWithGaldeLioCredentialsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessingTheFileValueText() As String
            Get
                Return ResourceManager.GetString("ProcessingTheFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessRecordingText() As String
            Get
                Return ResourceManager.GetString("ProcessRecordingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProfileAndOrDatabaseNameHaveNotBeenSpecifiedText() As String
            Get
                Return ResourceManager.GetString("ProfileAndOrDatabaseNameHaveNotBeenSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProjectedItemTurnoverBasedOnColonText() As String
            Get
                Return ResourceManager.GetString("ProjectedItemTurnoverBasedOnColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProvidedCodeCannotBeVerifiedErrorText() As String
            Get
                Return ResourceManager.GetString("ProvidedCodeCannotBeVerifiedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublishesHighlightedItemEGToMixcloudText() As String
            Get
                Return ResourceManager.GetString("PublishesHighlightedItemEGToMixcloudText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublishingTheMediaItemValueErrorText() As String
            Get
                Return ResourceManager.GetString("PublishingTheMediaItemValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublishingValueToMixcloudText() As String
            Get
                Return ResourceManager.GetString("PublishingValueToMixcloudText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublishMediaItemText() As String
            Get
                Return ResourceManager.GetString("PublishMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublishStoryValueRejectedNoEditPermissionText() As String
            Get
                Return ResourceManager.GetString("PublishStoryValueRejectedNoEditPermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublishThisItemMenuText() As String
            Get
                Return ResourceManager.GetString("PublishThisItemMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QaeInStandbyModeText() As String
            Get
                Return ResourceManager.GetString("QaeInStandbyModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QaeModeChangedTo0Text() As String
            Get
                Return ResourceManager.GetString("QaeModeChangedTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QaeModeRequestChangeTo0Text() As String
            Get
                Return ResourceManager.GetString("QaeModeRequestChangeTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QaeRunningHasNoMainItemYetText() As String
            Get
                Return ResourceManager.GetString("QaeRunningHasNoMainItemYetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QaeStatusText() As String
            Get
                Return ResourceManager.GetString("QaeStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QueryingDatabaseForDuplicatesText() As String
            Get
                Return ResourceManager.GetString("QueryingDatabaseForDuplicatesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuickCueItemValueSuccessText() As String
            Get
                Return ResourceManager.GetString("QuickCueItemValueSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuickPlayItemValueSuccessText() As String
            Get
                Return ResourceManager.GetString("QuickPlayItemValueSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuickPlayText() As String
            Get
                Return ResourceManager.GetString("QuickPlayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuickRecorderSettingsText() As String
            Get
                Return ResourceManager.GetString("QuickRecorderSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuickRecorderText() As String
            Get
                Return ResourceManager.GetString("QuickRecorderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RandomlyShuffleAllItemsOnPadText() As String
            Get
                Return ResourceManager.GetString("RandomlyShuffleAllItemsOnPadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RateColonText() As String
            Get
                Return ResourceManager.GetString("RateColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReachedMaxClocksSubscriptionAllowsCannotMakeAnyChangesText() As String
            Get
                Return ResourceManager.GetString("ReachedMaxClocksSubscriptionAllowsCannotMakeAnyChangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReachedMaxStationRulesSetsSubscriptionAllowsCannotMakeAnyChangesText() As String
            Get
                Return ResourceManager.GetString("ReachedMaxStationRulesSetsSubscriptionAllowsCannotMakeAnyChangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReachedMaxUserAccountsSubscriptionAllowsText() As String
            Get
                Return ResourceManager.GetString("ReachedMaxUserAccountsSubscriptionAllowsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReactionTimeColonText() As String
            Get
                Return ResourceManager.GetString("ReactionTimeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadChannelsText() As String
            Get
                Return ResourceManager.GetString("ReadChannelsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAllChangedLocalRemoteMediaItemsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingAllChangedLocalRemoteMediaItemsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAllLocalAndRemoteMediaItems0To1EllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingAllLocalAndRemoteMediaItems0To1EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingArtistGroupsFromFileText() As String
            Get
                Return ResourceManager.GetString("ReadingArtistGroupsFromFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingArtistGroupsFromRcsSelectorDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingArtistGroupsFromRcsSelectorDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAStationRequiresAnOpenMyriadDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingAStationRequiresAnOpenMyriadDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAttributeTypesText() As String
            Get
                Return ResourceManager.GetString("ReadingAttributeTypesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAvailableImporterGroupLogFilesForGroupValueText() As String
            Get
                Return ResourceManager.GetString("ReadingAvailableImporterGroupLogFilesForGroupValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAvailableOCPLogFilesForStationValueText() As String
            Get
                Return ResourceManager.GetString("ReadingAvailableOCPLogFilesForStationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAvailableOCPLogFilesFromValueText() As String
            Get
                Return ResourceManager.GetString("ReadingAvailableOCPLogFilesFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAvailableRemoteEditSessionLogItemsForUserValueText() As String
            Get
                Return ResourceManager.GetString("ReadingAvailableRemoteEditSessionLogItemsForUserValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAvailableRemoteEditSessionLogNamesForUserValueText() As String
            Get
                Return ResourceManager.GetString("ReadingAvailableRemoteEditSessionLogNamesForUserValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBackgroundcolorFromLayoutFileIntoSmartdisplayviewText() As String
            Get
                Return ResourceManager.GetString("ReadingBackgroundcolorFromLayoutFileIntoSmartdisplayviewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBackgroundColorOffSettingFromLayoutFileIntoSimpleMixerViewText() As String
            Get
                Return ResourceManager.GetString("ReadingBackgroundColorOffSettingFromLayoutFileIntoSimpleMixerViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBackgroundcoloroffSettingFromLayoutFileIntoSmartdisplayviewText() As String
            Get
                Return ResourceManager.GetString("ReadingBackgroundcoloroffSettingFromLayoutFileIntoSmartdisplayviewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBackgroundcoloronSettingFromLayoutFileIntoSmartdisplayviewText() As String
            Get
                Return ResourceManager.GetString("ReadingBackgroundcoloronSettingFromLayoutFileIntoSmartdisplayviewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBackgroundColourOnSettingFromLayoutFileIntoSimpleMixerViewText() As String
            Get
                Return ResourceManager.GetString("ReadingBackgroundColourOnSettingFromLayoutFileIntoSimpleMixerViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingCategoryAnalysisReportText() As String
            Get
                Return ResourceManager.GetString("ReadingCategoryAnalysisReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockAssignmentSetInfoForValueText() As String
            Get
                Return ResourceManager.GetString("ReadingClockAssignmentSetInfoForValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockAssignmentSetValueText() As String
            Get
                Return ResourceManager.GetString("ReadingClockAssignmentSetValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockInfosValueText() As String
            Get
                Return ResourceManager.GetString("ReadingClockInfosValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockNamesValueText() As String
            Get
                Return ResourceManager.GetString("ReadingClockNamesValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockValueText() As String
            Get
                Return ResourceManager.GetString("ReadingClockValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingContactsByGuidValueText() As String
            Get
                Return ResourceManager.GetString("ReadingContactsByGuidValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingContactsByLoginNameValueText() As String
            Get
                Return ResourceManager.GetString("ReadingContactsByLoginNameValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingContactsText() As String
            Get
                Return ResourceManager.GetString("ReadingContactsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingContactValueText() As String
            Get
                Return ResourceManager.GetString("ReadingContactValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingCopyrightReportForValueToValueText() As String
            Get
                Return ResourceManager.GetString("ReadingCopyrightReportForValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDatabaseInformationFromMyriadText() As String
            Get
                Return ResourceManager.GetString("ReadingDatabaseInformationFromMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDatabaseSettingsFromMyriadText() As String
            Get
                Return ResourceManager.GetString("ReadingDatabaseSettingsFromMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDataInFromV4DatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingDataInFromV4DatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDefaultStationRulesValueText() As String
            Get
                Return ResourceManager.GetString("ReadingDefaultStationRulesValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDirectoryHistoryText() As String
            Get
                Return ResourceManager.GetString("ReadingDirectoryHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingExportingLogItemsForValueToValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingExportingLogItemsForValueToValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFirstHourInDatabaseThatHasAdvertThatCouldBeRemovedText() As String
            Get
                Return ResourceManager.GetString("ReadingFirstHourInDatabaseThatHasAdvertThatCouldBeRemovedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFirstHourInDatabaseThatNeedsAdvertLogsMergingText() As String
            Get
                Return ResourceManager.GetString("ReadingFirstHourInDatabaseThatNeedsAdvertLogsMergingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFirstHourInDatabaseThatNeedsLogsImportingText() As String
            Get
                Return ResourceManager.GetString("ReadingFirstHourInDatabaseThatNeedsLogsImportingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingImageFromClipboardErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingImageFromClipboardErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingImporterGroupLogItemsFromValueText() As String
            Get
                Return ResourceManager.GetString("ReadingImporterGroupLogItemsFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingImporterGroupsInfoText() As String
            Get
                Return ResourceManager.GetString("ReadingImporterGroupsInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingImporterGroupsText() As String
            Get
                Return ResourceManager.GetString("ReadingImporterGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingImporterGroupValueText() As String
            Get
                Return ResourceManager.GetString("ReadingImporterGroupValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingInfoFromDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingInfoFromDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingInformationEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingInformationEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingInformationToDisplayStationsInformationWindowText() As String
            Get
                Return ResourceManager.GetString("ReadingInformationToDisplayStationsInformationWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLegacyInstantCartSet0Text() As String
            Get
                Return ResourceManager.GetString("ReadingLegacyInstantCartSet0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingListArtistsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingListArtistsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingListAvailableDatabasesText() As String
            Get
                Return ResourceManager.GetString("ReadingListAvailableDatabasesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingListItemtitlesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingListItemtitlesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingListOfValueItemsModifiedText() As String
            Get
                Return ResourceManager.GetString("ReadingListOfValueItemsModifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingListOfValueSecurityDatabaseItemsLastModifiedText() As String
            Get
                Return ResourceManager.GetString("ReadingListOfValueSecurityDatabaseItemsLastModifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLocalStationsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingLocalStationsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogFirstSequenceText() As String
            Get
                Return ResourceManager.GetString("ReadingLogFirstSequenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogItemPreviousToValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogItemPreviousToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogItemSequenceAfterValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogItemSequenceAfterValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogItemSequenceFromIndexValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogItemSequenceFromIndexValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogItemSequenceFromSequenceText() As String
            Get
                Return ResourceManager.GetString("ReadingLogItemSequenceFromSequenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogItemSequenceFromValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogItemSequenceFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogItemsForValueToValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogItemsForValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogItemsFromValueToValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogItemsFromValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogItemValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogLastSequenceText() As String
            Get
                Return ResourceManager.GetString("ReadingLogLastSequenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogNearestItemSequenceBaseFromIndexValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogNearestItemSequenceBaseFromIndexValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogNextSequenceFromValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogNextSequenceFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogPreviousSequenceFromValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogPreviousSequenceFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogText() As String
            Get
                Return ResourceManager.GetString("ReadingLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaItemScheduledLogReportMediaIDText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaItemScheduledLogReportMediaIDText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaUsedByReportText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaUsedByReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMetadataEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingMetadataEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingNextLogItemAfterValueText() As String
            Get
                Return ResourceManager.GetString("ReadingNextLogItemAfterValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingPlayLogsForValueToValueText() As String
            Get
                Return ResourceManager.GetString("ReadingPlayLogsForValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingPlayLogsFromMyriadDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingPlayLogsFromMyriadDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingPresetFromText() As String
            Get
                Return ResourceManager.GetString("ReadingPresetFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingProcessedStringFromOCPInstanceText() As String
            Get
                Return ResourceManager.GetString("ReadingProcessedStringFromOCPInstanceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingProfileEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingProfileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingRemoteMediaItem0EllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingRemoteMediaItem0EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingRuleSetValueText() As String
            Get
                Return ResourceManager.GetString("ReadingRuleSetValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingScheduleDiscrepancyReportText() As String
            Get
                Return ResourceManager.GetString("ReadingScheduleDiscrepancyReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingScheduledLogListenerRequestsReportText() As String
            Get
                Return ResourceManager.GetString("ReadingScheduledLogListenerRequestsReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingScheduleElementsValueText() As String
            Get
                Return ResourceManager.GetString("ReadingScheduleElementsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingScheduleHourInfoReportText() As String
            Get
                Return ResourceManager.GetString("ReadingScheduleHourInfoReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingScheduleSummaryReportText() As String
            Get
                Return ResourceManager.GetString("ReadingScheduleSummaryReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingScheduleWarningsReportText() As String
            Get
                Return ResourceManager.GetString("ReadingScheduleWarningsReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSettingsFromAzureErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingSettingsFromAzureErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingShowPresentersText() As String
            Get
                Return ResourceManager.GetString("ReadingShowPresentersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSmartInformationFromMyriadText() As String
            Get
                Return ResourceManager.GetString("ReadingSmartInformationFromMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSoftwareVersionReportText() As String
            Get
                Return ResourceManager.GetString("ReadingSoftwareVersionReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationInfoReportText() As String
            Get
                Return ResourceManager.GetString("ReadingStationInfoReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationInformationFromMyriadText() As String
            Get
                Return ResourceManager.GetString("ReadingStationInformationFromMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationRulesValueText() As String
            Get
                Return ResourceManager.GetString("ReadingStationRulesValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingStationsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationSettingsFromMyriadText() As String
            Get
                Return ResourceManager.GetString("ReadingStationSettingsFromMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationSettingsValueText() As String
            Get
                Return ResourceManager.GetString("ReadingStationSettingsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationsOfTypeValueText() As String
            Get
                Return ResourceManager.GetString("ReadingStationsOfTypeValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationsOfTypeValueWithText() As String
            Get
                Return ResourceManager.GetString("ReadingStationsOfTypeValueWithText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStoryReferenceValueText() As String
            Get
                Return ResourceManager.GetString("ReadingStoryReferenceValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingTestedRejectedReportText() As String
            Get
                Return ResourceManager.GetString("ReadingTestedRejectedReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingTheDatabaseInfoFromValueErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingTheDatabaseInfoFromValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingUserSummaryReportText() As String
            Get
                Return ResourceManager.GetString("ReadingUserSummaryReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadLogStartItemForValueText() As String
            Get
                Return ResourceManager.GetString("ReadLogStartItemForValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadLogStartItemsFromValueToValueText() As String
            Get
                Return ResourceManager.GetString("ReadLogStartItemsFromValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadMediaDeckItemsValueCategoryText() As String
            Get
                Return ResourceManager.GetString("ReadMediaDeckItemsValueCategoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadMediaItemsModifiedSinceValueText() As String
            Get
                Return ResourceManager.GetString("ReadMediaItemsModifiedSinceValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadMediaItemsModifiedText() As String
            Get
                Return ResourceManager.GetString("ReadMediaItemsModifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadMediaItemsValueText() As String
            Get
                Return ResourceManager.GetString("ReadMediaItemsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadMediaRangeForItemValueText() As String
            Get
                Return ResourceManager.GetString("ReadMediaRangeForItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadRemoteStationsEnablerFailedErrorText() As String
            Get
                Return ResourceManager.GetString("ReadRemoteStationsEnablerFailedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecalculateTimesText() As String
            Get
                Return ResourceManager.GetString("RecalculateTimesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReceiveMeterInformationText() As String
            Get
                Return ResourceManager.GetString("ReceiveMeterInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReceivingHourFromRemoteSiteText() As String
            Get
                Return ResourceManager.GetString("ReceivingHourFromRemoteSiteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecentSchedulesTooltip() As String
            Get
                Return ResourceManager.GetString("RecentSchedulesTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecentText() As String
            Get
                Return ResourceManager.GetString("RecentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReconnectingText() As String
            Get
                Return ResourceManager.GetString("ReconnectingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecorderStatusText() As String
            Get
                Return ResourceManager.GetString("RecorderStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecordingNoColonText() As String
            Get
                Return ResourceManager.GetString("RecordingNoColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecordingVoiceLinksOptionalFeatureRequiresMyriadStandardOrHigherWouldYouLikeMoreInformationQuestionText() As String
            Get
                Return ResourceManager.GetString("RecordingVoiceLinksOptionalFeatureRequiresMyriadStandardOrHigherWouldYouLikeMoreInformati" &
                        "onQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecordIntoThisItemCtrlShiftInsertText() As String
            Get
                Return ResourceManager.GetString("RecordIntoThisItemCtrlShiftInsertText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecordIntoThisMediaItemText() As String
            Get
                Return ResourceManager.GetString("RecordIntoThisMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecordLinkCtrlSpaceTooltip() As String
            Get
                Return ResourceManager.GetString("RecordLinkCtrlSpaceTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecordMenuText() As String
            Get
                Return ResourceManager.GetString("RecordMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecordNewVoicetrackIntoThisSegueTooltip() As String
            Get
                Return ResourceManager.GetString("RecordNewVoicetrackIntoThisSegueTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReCuePlayerValueSuccessText() As String
            Get
                Return ResourceManager.GetString("ReCuePlayerValueSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecuePlayingItemsWhenButtonPressedInsteadPauseText() As String
            Get
                Return ResourceManager.GetString("RecuePlayingItemsWhenButtonPressedInsteadPauseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecuePlayingPreviewItemsWhenButtonPressedInsteadPauseText() As String
            Get
                Return ResourceManager.GetString("RecuePlayingPreviewItemsWhenButtonPressedInsteadPauseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RedoTooltip() As String
            Get
                Return ResourceManager.GetString("RedoTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Reference1Text() As String
            Get
                Return ResourceManager.GetString("Reference1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Reference2Text() As String
            Get
                Return ResourceManager.GetString("Reference2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReferenceContainsText() As String
            Get
                Return ResourceManager.GetString("ReferenceContainsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshAllItemsWithLatestInformationFromMediawallText() As String
            Get
                Return ResourceManager.GetString("RefreshAllItemsWithLatestInformationFromMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshesDisplayText() As String
            Get
                Return ResourceManager.GetString("RefreshesDisplayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshInfoText() As String
            Get
                Return ResourceManager.GetString("RefreshInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshingItemsInformationFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("RefreshingItemsInformationFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshLayoutsListMenuText() As String
            Get
                Return ResourceManager.GetString("RefreshLayoutsListMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshTimingsForAllItemsInThisHourInLogTooltip() As String
            Get
                Return ResourceManager.GetString("RefreshTimingsForAllItemsInThisHourInLogTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshTimingsForThisHourMenuText() As String
            Get
                Return ResourceManager.GetString("RefreshTimingsForThisHourMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReImportAdvertBreaksFromAdvertLogFilesText() As String
            Get
                Return ResourceManager.GetString("ReImportAdvertBreaksFromAdvertLogFilesText", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
