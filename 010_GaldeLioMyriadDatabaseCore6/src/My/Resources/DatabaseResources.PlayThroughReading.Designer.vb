Namespace My.Resources

    Partial Public Class DatabaseResources

        Public Shared ReadOnly Property PlayNextItemFromMediaPacketScheduleProOnlyColonText() As String
            Get
                Return ResourceManager.GetString("PlayNextItemFromMediaPacketScheduleProOnlyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayoutLicenseText() As String
            Get
                Return ResourceManager.GetString("PlayoutLicenseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayoutLogCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("PlayoutLogCouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayoutSettingsAndFileLocationsText() As String
            Get
                Return ResourceManager.GetString("PlayoutSettingsAndFileLocationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayoutText() As String
            Get
                Return ResourceManager.GetString("PlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaysChosenValuePlaysText() As String
            Get
                Return ResourceManager.GetString("PlaysChosenValuePlaysText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaySpecificItemColonText() As String
            Get
                Return ResourceManager.GetString("PlaySpecificItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaysText() As String
            Get
                Return ResourceManager.GetString("PlaysText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayTheItemTooltip() As String
            Get
                Return ResourceManager.GetString("PlayTheItemTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PleaseContactTechnicalSupportForAdviceOnUpgradingToNewerVersionMicrosoftSqlServerText() As String
            Get
                Return ResourceManager.GetString("PleaseContactTechnicalSupportForAdviceOnUpgradingToNewerVersionMicrosoftSqlServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PositionForColumnDefinition0CouldNotBeParsedText() As String
            Get
                Return ResourceManager.GetString("PositionForColumnDefinition0CouldNotBeParsedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PositionInBreakColonText() As String
            Get
                Return ResourceManager.GetString("PositionInBreakColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PostBodyColonText() As String
            Get
                Return ResourceManager.GetString("PostBodyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PostImportActionsText() As String
            Get
                Return ResourceManager.GetString("PostImportActionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreparingMyriadtaskFailed01Text() As String
            Get
                Return ResourceManager.GetString("PreparingMyriadtaskFailed01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PresetsText() As String
            Get
                Return ResourceManager.GetString("PresetsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PressAnyKeyToContinueText() As String
            Get
                Return ResourceManager.GetString("PressAnyKeyToContinueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PressAnyKeyToExitEllipsisText() As String
            Get
                Return ResourceManager.GetString("PressAnyKeyToExitEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PressWKeyToOpenOpenapiInWebBrowserEllipsisText() As String
            Get
                Return ResourceManager.GetString("PressWKeyToOpenOpenapiInWebBrowserEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PressXKeyToExitEllipsisText() As String
            Get
                Return ResourceManager.GetString("PressXKeyToExitEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PressYToHaveThisSettingTurnedOnForYouText() As String
            Get
                Return ResourceManager.GetString("PressYToHaveThisSettingTurnedOnForYouText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreventSameLinkSchedulingToPlayWithinColonText() As String
            Get
                Return ResourceManager.GetString("PreventSameLinkSchedulingToPlayWithinColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreventSongsByArtistFromSchedulingOnPreviousOrNextDayWithinColonText() As String
            Get
                Return ResourceManager.GetString("PreventSongsByArtistFromSchedulingOnPreviousOrNextDayWithinColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreventSongsBySameArtistSchedulingToPlayWithinColonText() As String
            Get
                Return ResourceManager.GetString("PreventSongsBySameArtistSchedulingToPlayWithinColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreventSongsWithSameTitleSchedulingToPlayWithinColonText() As String
            Get
                Return ResourceManager.GetString("PreventSongsWithSameTitleSchedulingToPlayWithinColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreventSongTitleFromSchedulingOnPreviousOrNextDayWithinColonText() As String
            Get
                Return ResourceManager.GetString("PreventSongTitleFromSchedulingOnPreviousOrNextDayWithinColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreviousAdvertsCouldNotBeRemovedFromScheduledLogText() As String
            Get
                Return ResourceManager.GetString("PreviousAdvertsCouldNotBeRemovedFromScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreviousDayText() As String
            Get
                Return ResourceManager.GetString("PreviousDayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreviousHourText() As String
            Get
                Return ResourceManager.GetString("PreviousHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreviousVersionOf0ThatWasDeleted1CouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("PreviousVersionOf0ThatWasDeleted1CouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrimaryStationIdColonText() As String
            Get
                Return ResourceManager.GetString("PrimaryStationIdColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintResultsText() As String
            Get
                Return ResourceManager.GetString("PrintResultsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProAccountColonText() As String
            Get
                Return ResourceManager.GetString("ProAccountColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProblemWithSettingsRunMyriadPlayoutToReviewSettingsText() As String
            Get
                Return ResourceManager.GetString("ProblemWithSettingsRunMyriadPlayoutToReviewSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessingDateInMusicLogValueText() As String
            Get
                Return ResourceManager.GetString("ProcessingDateInMusicLogValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessingReceivedServiceBusMessageValueText() As String
            Get
                Return ResourceManager.GetString("ProcessingReceivedServiceBusMessageValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessingTimeInMusicLogValueText() As String
            Get
                Return ResourceManager.GetString("ProcessingTimeInMusicLogValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessText() As String
            Get
                Return ResourceManager.GetString("ProcessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessThatSendsLogsToStationExportsDidNotReturnCorrectlyText() As String
            Get
                Return ResourceManager.GetString("ProcessThatSendsLogsToStationExportsDidNotReturnCorrectlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Profile0Text() As String
            Get
                Return ResourceManager.GetString("Profile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Profile0WithBracketsText() As String
            Get
                Return ResourceManager.GetString("Profile0WithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProfileNameColonText() As String
            Get
                Return ResourceManager.GetString("ProfileNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PromptWithBracketsText() As String
            Get
                Return ResourceManager.GetString("PromptWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProtocolColonText() As String
            Get
                Return ResourceManager.GetString("ProtocolColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProvidesServicesToMyriadFamilyGaldeLioProductsText() As String
            Get
                Return ResourceManager.GetString("ProvidesServicesToMyriadFamilyGaldeLioProductsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublishToMixcloudText() As String
            Get
                Return ResourceManager.GetString("PublishToMixcloudText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QueryingRegisteredApplicationAreaValueWithDirectoryText() As String
            Get
                Return ResourceManager.GetString("QueryingRegisteredApplicationAreaValueWithDirectoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QueryRequiredText() As String
            Get
                Return ResourceManager.GetString("QueryRequiredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QueueDownloadFailedText() As String
            Get
                Return ResourceManager.GetString("QueueDownloadFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QueuedownloadReturnedText() As String
            Get
                Return ResourceManager.GetString("QueuedownloadReturnedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QueuesAlreadyAddedText() As String
            Get
                Return ResourceManager.GetString("QueuesAlreadyAddedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuoteFillThisHourQuoteText() As String
            Get
                Return ResourceManager.GetString("QuoteFillThisHourQuoteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RangeEndMediaIdMustBeBetween1AndValueText() As String
            Get
                Return ResourceManager.GetString("RangeEndMediaIdMustBeBetween1AndValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RangeStartMediaIdMustBeBetween1AndValueText() As String
            Get
                Return ResourceManager.GetString("RangeStartMediaIdMustBeBetween1AndValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RanInitialDatabaseSetupText() As String
            Get
                Return ResourceManager.GetString("RanInitialDatabaseSetupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RcsSelectorV15DatabaseText() As String
            Get
                Return ResourceManager.GetString("RcsSelectorV15DatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFromAnotherDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadFromAnotherDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFromAnRcsSelectorV15DatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadFromAnRcsSelectorV15DatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFromCsvSpreadsheetText() As String
            Get
                Return ResourceManager.GetString("ReadFromCsvSpreadsheetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFromMusic1DatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadFromMusic1DatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadFromIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadFromIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Reading0Text() As String
            Get
                Return ResourceManager.GetString("Reading0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingActiveStationAttributesText() As String
            Get
                Return ResourceManager.GetString("ReadingActiveStationAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAdvertBreaksForValueText() As String
            Get
                Return ResourceManager.GetString("ReadingAdvertBreaksForValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAdvertInformationEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingAdvertInformationEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAdvertiserFromDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingAdvertiserFromDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAdvertsFromValueText() As String
            Get
                Return ResourceManager.GetString("ReadingAdvertsFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAdvertsLogIdValueText() As String
            Get
                Return ResourceManager.GetString("ReadingAdvertsLogIdValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAnItemFromLogPriorToDeletingText() As String
            Get
                Return ResourceManager.GetString("ReadingAnItemFromLogPriorToDeletingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAnItemFromLogPriorToRestoringText() As String
            Get
                Return ResourceManager.GetString("ReadingAnItemFromLogPriorToRestoringText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAssociatedFilesText() As String
            Get
                Return ResourceManager.GetString("ReadingAssociatedFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingATrackFromMAirListText() As String
            Get
                Return ResourceManager.GetString("ReadingATrackFromMAirListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAttributesEGCategoriesEtcFromMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingAttributesEGCategoriesEtcFromMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAttributesFromValueText() As String
            Get
                Return ResourceManager.GetString("ReadingAttributesFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAttributetypesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingAttributetypesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAvailableMediaEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingAvailableMediaEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAverageLengthForPacketValueText() As String
            Get
                Return ResourceManager.GetString("ReadingAverageLengthForPacketValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBackgroundColourForImageFromLayoutFileIntoSmartDisplayViewText() As String
            Get
                Return ResourceManager.GetString("ReadingBackgroundColourForImageFromLayoutFileIntoSmartDisplayViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicClockDetailsText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicClockDetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicDatabaseLogItemStatisticsText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicDatabaseLogItemStatisticsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicDatabaseMediaitemContenttypeStatisticsText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicDatabaseMediaitemContenttypeStatisticsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicDatabaseMediaitemCountsText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicDatabaseMediaitemCountsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicDatabaseMediaitemItemtypeStatisticsText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicDatabaseMediaitemItemtypeStatisticsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicDatabaseMediaItemStatisticsText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicDatabaseMediaItemStatisticsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicDatabaseMedianoteNotetypeStatisticsText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicDatabaseMedianoteNotetypeStatisticsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicDatabaseMyriadScheduleClockAssignmentStatisticsText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicDatabaseMyriadScheduleClockAssignmentStatisticsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicDatabaseMyriadScheduleClockStatisticsText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicDatabaseMyriadScheduleClockStatisticsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicInformationFromSelectedDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicInformationFromSelectedDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingCategoriesAttributesFromMusic1DatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingCategoriesAttributesFromMusic1DatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingCategoriesAttributesFromIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingCategoriesAttributesFromIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingCategoriesAttributesFromRcsSelectorDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingCategoriesAttributesFromRcsSelectorDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClock0Text() As String
            Get
                Return ResourceManager.GetString("ReadingClock0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockAssignmentFor0Text() As String
            Get
                Return ResourceManager.GetString("ReadingClockAssignmentFor0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockAssignmentGridValueFromMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingClockAssignmentGridValueFromMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockAssignmentInfosFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingClockAssignmentInfosFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockAssignmentItemsFor0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingClockAssignmentItemsFor0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockAssignmentSet0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingClockAssignmentSet0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockAssignmentsFromFileValueText() As String
            Get
                Return ResourceManager.GetString("ReadingClockAssignmentsFromFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockByName0Text() As String
            Get
                Return ResourceManager.GetString("ReadingClockByName0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockEntriesEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingClockEntriesEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockGuidFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingClockGuidFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockInfosFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingClockInfosFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockNameFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingClockNameFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockNamesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingClockNamesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClockReferenceFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingClockReferenceFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClocksEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingClocksEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClocksFromMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingClocksFromMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClocksFromIxdeLinDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingClocksFromIxdeLinDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingClocksFromPlayitLiveDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingClocksFromPlayitLiveDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingConnectionInfoFromMyriadAnywhereCloudErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingConnectionInfoFromMyriadAnywhereCloudErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingCueItemsFromFileValueText() As String
            Get
                Return ResourceManager.GetString("ReadingCueItemsFromFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingCueItemsFromTextValueText() As String
            Get
                Return ResourceManager.GetString("ReadingCueItemsFromTextValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingCustomFeedFrom0Text() As String
            Get
                Return ResourceManager.GetString("ReadingCustomFeedFrom0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingCutsFromEncoDadSystemIn0Text() As String
            Get
                Return ResourceManager.GetString("ReadingCutsFromEncoDadSystemIn0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDatabaseCreationScriptResource0Text() As String
            Get
                Return ResourceManager.GetString("ReadingDatabaseCreationScriptResource0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDatabaseCreationScriptResourceToCreateLogForStation0Text() As String
            Get
                Return ResourceManager.GetString("ReadingDatabaseCreationScriptResourceToCreateLogForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDatabaseCreationScriptResourceToCreateLognotesForStation0Text() As String
            Get
                Return ResourceManager.GetString("ReadingDatabaseCreationScriptResourceToCreateLognotesForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDatabaseCreationScriptResourceToCreateTimingStoredProcedureForStation0Text() As String
            Get
                Return ResourceManager.GetString("ReadingDatabaseCreationScriptResourceToCreateTimingStoredProcedureForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDatabaseFileInfoThisMayBeBecauseYouDoNotHavePermissionsToReadInfoFromSqlServerText() As String
            Get
                Return ResourceManager.GetString("ReadingDatabaseFileInfoThisMayBeBecauseYouDoNotHavePermissionsToReadInfoFromSqlServerT" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDatabaseSettingsFromConnectionExceptionText() As String
            Get
                Return ResourceManager.GetString("ReadingDatabaseSettingsFromConnectionExceptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDatabaseSettingsFromConnectionSqlexceptionText() As String
            Get
                Return ResourceManager.GetString("ReadingDatabaseSettingsFromConnectionSqlexceptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDatabasesText() As String
            Get
                Return ResourceManager.GetString("ReadingDatabasesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDefaultClockAssignmentSetForStation0Text() As String
            Get
                Return ResourceManager.GetString("ReadingDefaultClockAssignmentSetForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDropboxEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingDropboxEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingEachClocksLinesFromMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingEachClocksLinesFromMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingExternalinfotypesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingExternalinfotypesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFile0EllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingFile0EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFilesFromValueErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingFilesFromValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFirstAvailableMediaIdFromDatabaseAfterId0Text() As String
            Get
                Return ResourceManager.GetString("ReadingFirstAvailableMediaIdFromDatabaseAfterId0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFirstLogItemFrom0Text() As String
            Get
                Return ResourceManager.GetString("ReadingFirstLogItemFrom0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFoldersFromDropboxText() As String
            Get
                Return ResourceManager.GetString("ReadingFoldersFromDropboxText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFromCsvFile0Text() As String
            Get
                Return ResourceManager.GetString("ReadingFromCsvFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFromExcelFile0Text() As String
            Get
                Return ResourceManager.GetString("ReadingFromExcelFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFromFileValueText() As String
            Get
                Return ResourceManager.GetString("ReadingFromFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFromParentLogText() As String
            Get
                Return ResourceManager.GetString("ReadingFromParentLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFromTextFile0Text() As String
            Get
                Return ResourceManager.GetString("ReadingFromTextFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingGroupsFromEncoDadSystemIn0Text() As String
            Get
                Return ResourceManager.GetString("ReadingGroupsFromEncoDadSystemIn0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingHourInformationFromToText() As String
            Get
                Return ResourceManager.GetString("ReadingHourInformationFromToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingHourStartHistoryFromUserHistoryDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingHourStartHistoryFromUserHistoryDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingHourSummaryInformationFrom0To1Text() As String
            Get
                Return ResourceManager.GetString("ReadingHourSummaryInformationFrom0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingImageForMediaId0ImageNumber1Text() As String
            Get
                Return ResourceManager.GetString("ReadingImageForMediaId0ImageNumber1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingInformationFromDatabaseToCheckGuidsText() As String
            Get
                Return ResourceManager.GetString("ReadingInformationFromDatabaseToCheckGuidsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingInMyriadtaskFileErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingInMyriadtaskFileErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingInstanttrackPreset0Text() As String
            Get
                Return ResourceManager.GetString("ReadingInstanttrackPreset0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingInstanttrackPresetsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingInstanttrackPresetsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingItemCountsFromMusic1DatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingItemCountsFromMusic1DatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingItemCountsFromRcsSelectorDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingItemCountsFromRcsSelectorDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingItemsInSongCategoryFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingItemsInSongCategoryFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingItemsText() As String
            Get
                Return ResourceManager.GetString("ReadingItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLastPositionFrom01DeckText() As String
            Get
                Return ResourceManager.GetString("ReadingLastPositionFrom01DeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLegacyDatabaseSettingsFromConnectionExceptionText() As String
            Get
                Return ResourceManager.GetString("ReadingLegacyDatabaseSettingsFromConnectionExceptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLegacyDatabaseSettingsFromConnectionSqlexceptionText() As String
            Get
                Return ResourceManager.GetString("ReadingLegacyDatabaseSettingsFromConnectionSqlexceptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLinesForClock0Text() As String
            Get
                Return ResourceManager.GetString("ReadingLinesForClock0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLinkIdFromMyriadV4SeDatabaseForClockValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLinkIdFromMyriadV4SeDatabaseForClockValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingListAvailableMediaIdsFromDatabaseBetweenId0And1Text() As String
            Get
                Return ResourceManager.GetString("ReadingListAvailableMediaIdsFromDatabaseBetweenId0And1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingListIdsInUseFromDatabase0Text() As String
            Get
                Return ResourceManager.GetString("ReadingListIdsInUseFromDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingListMyriadTasksErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingListMyriadTasksErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLocalMediaEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingLocalMediaEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLocationForMediaItem0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingLocationForMediaItem0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLocationInfoFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingLocationInfoFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingLogEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogFileValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogitemFromSqlreaderText() As String
            Get
                Return ResourceManager.GetString("ReadingLogitemFromSqlreaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogItemsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingLogItemsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLogStartItemFromSequenceValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogStartItemFromSequenceValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaFromRcsSelectorDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaFromRcsSelectorDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaFromTheValueText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaFromTheValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaIdForMediaItemWithExternalReference0Text() As String
            Get
                Return ResourceManager.GetString("ReadingMediaIdForMediaItemWithExternalReference0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaIdForMediaItemWithGuid0Text() As String
            Get
                Return ResourceManager.GetString("ReadingMediaIdForMediaItemWithGuid0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaIdsForMediaItemWithExternalReference0Text() As String
            Get
                Return ResourceManager.GetString("ReadingMediaIdsForMediaItemWithExternalReference0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaInfoFromDatabaseToCheckGuidsText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaInfoFromDatabaseToCheckGuidsText", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
