Namespace My.Resources

    Partial Public Class DatabaseResources

        Public Shared ReadOnly Property ReadingMediaItem0FileInfoText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaItem0FileInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaItem0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaItem0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaItem0SchedulingInfoFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaItem0SchedulingInfoFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaItems0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaItems0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaItems0To1FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaItems0To1FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaItemsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaItemsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaItemsText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaItemValueLastModifiedDateText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaItemValueLastModifiedDateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMetadataFrom0Text() As String
            Get
                Return ResourceManager.GetString("ReadingMetadataFrom0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMetadataFromFile0Text() As String
            Get
                Return ResourceManager.GetString("ReadingMetadataFromFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMusic1DatabaseValueText() As String
            Get
                Return ResourceManager.GetString("ReadingMusic1DatabaseValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMusic1MediaEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingMusic1MediaEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMyriadChannelFaderPositionText() As String
            Get
                Return ResourceManager.GetString("ReadingMyriadChannelFaderPositionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingIxdeLinDatabasesOnSqlServerValueText() As String
            Get
                Return ResourceManager.GetString("ReadingIxdeLinDatabasesOnSqlServerValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingNearestPlaysForAlbum0Text() As String
            Get
                Return ResourceManager.GetString("ReadingNearestPlaysForAlbum0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingNearestPlaysForArtist0Text() As String
            Get
                Return ResourceManager.GetString("ReadingNearestPlaysForArtist0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingNearestPlaysForItemTitle0Text() As String
            Get
                Return ResourceManager.GetString("ReadingNearestPlaysForItemTitle0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingNearestPlaysForMediaId0Text() As String
            Get
                Return ResourceManager.GetString("ReadingNearestPlaysForMediaId0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingNotetypesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingNotetypesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingNotificationChannelsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingNotificationChannelsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingNotificationRecipientsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingNotificationRecipientsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingNumberMediaItemsUsingStationAttributeFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingNumberMediaItemsUsingStationAttributeFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingNumberStationsInDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingNumberStationsInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingOnAirControllerForStationIdFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingOnAirControllerForStationIdFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingPacketsForStationValueCategoryValueText() As String
            Get
                Return ResourceManager.GetString("ReadingPacketsForStationValueCategoryValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingPacketValueText() As String
            Get
                Return ResourceManager.GetString("ReadingPacketValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingPlayLogs0To1FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingPlayLogs0To1FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingPreferencesFromText() As String
            Get
                Return ResourceManager.GetString("ReadingPreferencesFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingRcsSelectorDatabasesOnSqlServer0Text() As String
            Get
                Return ResourceManager.GetString("ReadingRcsSelectorDatabasesOnSqlServer0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingRejectedItemsFromStationDatabaseFor0Text() As String
            Get
                Return ResourceManager.GetString("ReadingRejectedItemsFromStationDatabaseFor0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingScheduleAssignmentFor0Text() As String
            Get
                Return ResourceManager.GetString("ReadingScheduleAssignmentFor0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingScheduleAssignmentsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingScheduleAssignmentsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSettingsFrom0Text() As String
            Get
                Return ResourceManager.GetString("ReadingSettingsFrom0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSettingsFromAzureRequestFailedText() As String
            Get
                Return ResourceManager.GetString("ReadingSettingsFromAzureRequestFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSettingsFromAzureText() As String
            Get
                Return ResourceManager.GetString("ReadingSettingsFromAzureText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingShowTitlesFromClocksInDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingShowTitlesFromClocksInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSimulcastFilesText() As String
            Get
                Return ResourceManager.GetString("ReadingSimulcastFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSmartInfoForLogItemValueText() As String
            Get
                Return ResourceManager.GetString("ReadingSmartInfoForLogItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSmartInfoForMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("ReadingSmartInfoForMediaItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSongIdFromMyriadV4SeDatabaseForClockValueText() As String
            Get
                Return ResourceManager.GetString("ReadingSongIdFromMyriadV4SeDatabaseForClockValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSplitGroupsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingSplitGroupsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationAttributesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingStationAttributesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationAttributesText() As String
            Get
                Return ResourceManager.GetString("ReadingStationAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationAttributeValueText() As String
            Get
                Return ResourceManager.GetString("ReadingStationAttributeValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationInfoEnablerCodesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingStationInfoEnablerCodesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationInformationFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingStationInformationFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationInformmationsEnablerCodesFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingStationInformmationsEnablerCodesFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationNameFromAzureText() As String
            Get
                Return ResourceManager.GetString("ReadingStationNameFromAzureText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationSettingsFromConnectionExceptionText() As String
            Get
                Return ResourceManager.GetString("ReadingStationSettingsFromConnectionExceptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationSettingsFromConnectionSqlexceptionText() As String
            Get
                Return ResourceManager.GetString("ReadingStationSettingsFromConnectionSqlexceptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationSettingsRequiresAnOpenMyriadDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingStationSettingsRequiresAnOpenMyriadDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStatisticsFromDatabaseThisMayBeBecauseYouDoNotHavePermissionsToReadInfoFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingStatisticsFromDatabaseThisMayBeBecauseYouDoNotHavePermissionsToReadInfoFromD" &
                        "atabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingTheClockFromTheFileErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingTheClockFromTheFileErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingTheInformationFromTheDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingTheInformationFromTheDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingTheListOfAvailableDatabasesFromTheProfileErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingTheListOfAvailableDatabasesFromTheProfileErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingTotalNumberStationsInDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingTotalNumberStationsInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingTrackGroupsFromPlayitLiveDatabase0Text() As String
            Get
                Return ResourceManager.GetString("ReadingTrackGroupsFromPlayitLiveDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingTracksFromPlayitLiveDatabase0Text() As String
            Get
                Return ResourceManager.GetString("ReadingTracksFromPlayitLiveDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingUserInformationFromDatabaseToCreateUserSummaryReportText() As String
            Get
                Return ResourceManager.GetString("ReadingUserInformationFromDatabaseToCreateUserSummaryReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingValueCategoriesFromTheDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingValueCategoriesFromTheDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingValueLogItemsAfterSequenceValueText() As String
            Get
                Return ResourceManager.GetString("ReadingValueLogItemsAfterSequenceValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingValueSettingsText() As String
            Get
                Return ResourceManager.GetString("ReadingValueSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingWeatherWatcherWeatherFrom0Text() As String
            Get
                Return ResourceManager.GetString("ReadingWeatherWatcherWeatherFrom0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadMediaItemsModifiedSinceInRangeToText() As String
            Get
                Return ResourceManager.GetString("ReadMediaItemsModifiedSinceInRangeToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadMediaItemsRangeFromValueToValueText() As String
            Get
                Return ResourceManager.GetString("ReadMediaItemsRangeFromValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("ReadMediaItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadValueDatabasesText() As String
            Get
                Return ResourceManager.GetString("ReadValueDatabasesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RebuildAnyIndexWhenItsFragmentationGoesAboveColonText() As String
            Get
                Return ResourceManager.GetString("RebuildAnyIndexWhenItsFragmentationGoesAboveColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RebuildIndexText() As String
            Get
                Return ResourceManager.GetString("RebuildIndexText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RebuildingIndex0OnTable1Text() As String
            Get
                Return ResourceManager.GetString("RebuildingIndex0OnTable1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReceivedAutoschedulerequestForStation0ToScheduleFrom1To2Text() As String
            Get
                Return ResourceManager.GetString("ReceivedAutoschedulerequestForStation0ToScheduleFrom1To2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReceivedSettingschangedmessageColonText() As String
            Get
                Return ResourceManager.GetString("ReceivedSettingschangedmessageColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReceivedUnschedulerequestForStation0ToScheduleFrom1To2Text() As String
            Get
                Return ResourceManager.GetString("ReceivedUnschedulerequestForStation0ToScheduleFrom1To2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecentPlayText() As String
            Get
                Return ResourceManager.GetString("RecentPlayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecueThisItemTooltip() As String
            Get
                Return ResourceManager.GetString("RecueThisItemTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecycledTo0Text() As String
            Get
                Return ResourceManager.GetString("RecycledTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecyclingFile0ForMediaItem1To2Text() As String
            Get
                Return ResourceManager.GetString("RecyclingFile0ForMediaItem1To2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RedownloadRequestFailedText() As String
            Get
                Return ResourceManager.GetString("RedownloadRequestFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReferenceText() As String
            Get
                Return ResourceManager.GetString("ReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshesTitleArtistAndOtherInfoDisplayedInTheLogWithTheLatestInfoFromMediaItemsText() As String
            Get
                Return ResourceManager.GetString("RefreshesTitleArtistAndOtherInfoDisplayedInTheLogWithTheLatestInfoFromMediaItemsTex" &
                        "t", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshingLogErrorText() As String
            Get
                Return ResourceManager.GetString("RefreshingLogErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshingNotificationCacheFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("RefreshingNotificationCacheFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshingStationSettingsFromDatabaseForStationText() As String
            Get
                Return ResourceManager.GetString("RefreshingStationSettingsFromDatabaseForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshItemsTitleTimingInformationFromTheirMediaItemsText() As String
            Get
                Return ResourceManager.GetString("RefreshItemsTitleTimingInformationFromTheirMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshResultsText() As String
            Get
                Return ResourceManager.GetString("RefreshResultsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshTaskListTooltip() As String
            Get
                Return ResourceManager.GetString("RefreshTaskListTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshTheListOfAvailableDatabasesText() As String
            Get
                Return ResourceManager.GetString("RefreshTheListOfAvailableDatabasesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshTheLogDisplayText() As String
            Get
                Return ResourceManager.GetString("RefreshTheLogDisplayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshTheLogText() As String
            Get
                Return ResourceManager.GetString("RefreshTheLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RegisteringApplicationAreaValueWithDirectoryText() As String
            Get
                Return ResourceManager.GetString("RegisteringApplicationAreaValueWithDirectoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RegisteringWithMyriadDatabaseEllipsisText() As String
            Get
                Return ResourceManager.GetString("RegisteringWithMyriadDatabaseEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedDeleteFutureMoveForMedia0UserDoesNotHavePermissionsToWriteToThisItemText() As String
            Get
                Return ResourceManager.GetString("RejectedDeleteFutureMoveForMedia0UserDoesNotHavePermissionsToWriteToThisItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedUpdateFutureMoveStatusForMedia0UserDoesNotHavePermissionsToWriteToThisItemText() As String
            Get
                Return ResourceManager.GetString("RejectedUpdateFutureMoveStatusForMedia0UserDoesNotHavePermissionsToWriteToThisItemTe" &
                        "xt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteFutureMoveForMedia0UserDoesNotHavePermissionsToWriteToThisItemText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteFutureMoveForMedia0UserDoesNotHavePermissionsToWriteToThisItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RelatedHourRangesColonText() As String
            Get
                Return ResourceManager.GetString("RelatedHourRangesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RelationshipWithParentStationColonText() As String
            Get
                Return ResourceManager.GetString("RelationshipWithParentStationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReleaseControlImmediatelyText() As String
            Get
                Return ResourceManager.GetString("ReleaseControlImmediatelyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReleaseYearText() As String
            Get
                Return ResourceManager.GetString("ReleaseYearText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReloadingDatabaseSettingsAfterAzureSettingsReloadText() As String
            Get
                Return ResourceManager.GetString("ReloadingDatabaseSettingsAfterAzureSettingsReloadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemainderAbbrText() As String
            Get
                Return ResourceManager.GetString("RemainderAbbrText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteAccessDisabledText() As String
            Get
                Return ResourceManager.GetString("RemoteAccessDisabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteDatabaseNameColonText() As String
            Get
                Return ResourceManager.GetString("RemoteDatabaseNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteDetailsCouldNotBeReadFromDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("RemoteDetailsCouldNotBeReadFromDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteEditingFeaturesAreNotEnabledForThisStationText() As String
            Get
                Return ResourceManager.GetString("RemoteEditingFeaturesAreNotEnabledForThisStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteInfoText() As String
            Get
                Return ResourceManager.GetString("RemoteInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteLoginStatusText() As String
            Get
                Return ResourceManager.GetString("RemoteLoginStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteShutdownRequestText() As String
            Get
                Return ResourceManager.GetString("RemoteShutdownRequestText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveAllItemsIncludingHourTemplatesText() As String
            Get
                Return ResourceManager.GetString("RemoveAllItemsIncludingHourTemplatesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveCurrentAdvertsText() As String
            Get
                Return ResourceManager.GetString("RemoveCurrentAdvertsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveCurrentAssignmentText() As String
            Get
                Return ResourceManager.GetString("RemoveCurrentAssignmentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Removed0AdvertsFrom1AdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("Removed0AdvertsFrom1AdvertBreaksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveDateRangeText() As String
            Get
                Return ResourceManager.GetString("RemoveDateRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovedCurrentAdvertsText() As String
            Get
                Return ResourceManager.GetString("RemovedCurrentAdvertsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveFinalRangeTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveFinalRangeTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveMediaLocationTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveMediaLocationTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveSelectedFilesTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveSelectedFilesTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveSelectedFutureMoveText() As String
            Get
                Return ResourceManager.GetString("RemoveSelectedFutureMoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveSelectedText() As String
            Get
                Return ResourceManager.GetString("RemoveSelectedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveStationMenuText() As String
            Get
                Return ResourceManager.GetString("RemoveStationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveTaskTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveTaskTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisClockItemTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveThisClockItemTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisFileFromImportListTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveThisFileFromImportListTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisScriptElementText() As String
            Get
                Return ResourceManager.GetString("RemoveThisScriptElementText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisWriteRangeText() As String
            Get
                Return ResourceManager.GetString("RemoveThisWriteRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveValueFromImportListQuestionText() As String
            Get
                Return ResourceManager.GetString("RemoveValueFromImportListQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveWithAcceleratorText() As String
            Get
                Return ResourceManager.GetString("RemoveWithAcceleratorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("RemovingAdvertBreaksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAdvertsFor0Text() As String
            Get
                Return ResourceManager.GetString("RemovingAdvertsFor0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAdvertsText() As String
            Get
                Return ResourceManager.GetString("RemovingAdvertsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAnyInvalidItemsFrom0DeckText() As String
            Get
                Return ResourceManager.GetString("RemovingAnyInvalidItemsFrom0DeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAnyOldArtistsNamesForMediaItemText() As String
            Get
                Return ResourceManager.GetString("RemovingAnyOldArtistsNamesForMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAnyOldAttributesForMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("RemovingAnyOldAttributesForMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAnyOldCustomFieldValuesForMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("RemovingAnyOldCustomFieldValuesForMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAnyOldInfosForMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("RemovingAnyOldInfosForMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAnyOldNotesForMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("RemovingAnyOldNotesForMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAnyOldNotesNamesForLogItem0Text() As String
            Get
                Return ResourceManager.GetString("RemovingAnyOldNotesNamesForLogItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingChangedMediaHistoryFromDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("RemovingChangedMediaHistoryFromDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingDefaultValueForStationSetting0Text() As String
            Get
                Return ResourceManager.GetString("RemovingDefaultValueForStationSetting0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingDeletedMediaHistoryFromDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("RemovingDeletedMediaHistoryFromDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingExistingSchedulingInformationFor0Text() As String
            Get
                Return ResourceManager.GetString("RemovingExistingSchedulingInformationFor0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingLogItemPlayMarkersFrom01InDatabaseText() As String
            Get
                Return ResourceManager.GetString("RemovingLogItemPlayMarkersFrom01InDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingLogItemPlayMarkersFrom01InSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("RemovingLogItemPlayMarkersFrom01InSqlDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingLogItems0To1Text() As String
            Get
                Return ResourceManager.GetString("RemovingLogItems0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingLogItemsText() As String
            Get
                Return ResourceManager.GetString("RemovingLogItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingLogNotesText() As String
            Get
                Return ResourceManager.GetString("RemovingLogNotesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingMediaItem0FromDeletedMediaListText() As String
            Get
                Return ResourceManager.GetString("RemovingMediaItem0FromDeletedMediaListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingMediaValueFromPacketValueText() As String
            Get
                Return ResourceManager.GetString("RemovingMediaValueFromPacketValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingNotificationSubscriptionsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("RemovingNotificationSubscriptionsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingOldAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("RemovingOldAdvertBreaksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingOldCopyrightInformationForMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("RemovingOldCopyrightInformationForMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingOldDeckShiftsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("RemovingOldDeckShiftsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingOldLogEntriesText() As String
            Get
                Return ResourceManager.GetString("RemovingOldLogEntriesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingOldNotificationChannelsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("RemovingOldNotificationChannelsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingOldPreferencesFile0Text() As String
            Get
                Return ResourceManager.GetString("RemovingOldPreferencesFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingOldSplitGroupsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("RemovingOldSplitGroupsFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingOldTestedItemInfoText() As String
            Get
                Return ResourceManager.GetString("RemovingOldTestedItemInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingSegueInfoFromPreviousItemInStationDatabaseLogText() As String
            Get
                Return ResourceManager.GetString("RemovingSegueInfoFromPreviousItemInStationDatabaseLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingSegueInformationFromNextItemInStationDatabaseLogText() As String
            Get
                Return ResourceManager.GetString("RemovingSegueInformationFromNextItemInStationDatabaseLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingTestedItemsText() As String
            Get
                Return ResourceManager.GetString("RemovingTestedItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameCurrentlySelectedItemText() As String
            Get
                Return ResourceManager.GetString("RenameCurrentlySelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameItemText() As String
            Get
                Return ResourceManager.GetString("RenameItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenamingImage0To1Text() As String
            Get
                Return ResourceManager.GetString("RenamingImage0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenamingTemporaryFile0To1Text() As String
            Get
                Return ResourceManager.GetString("RenamingTemporaryFile0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReorganiseAnyIndexWhenItsFragmentationGoesAboveColonText() As String
            Get
                Return ResourceManager.GetString("ReorganiseAnyIndexWhenItsFragmentationGoesAboveColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReorganisingIndex0OnTable1Text() As String
            Get
                Return ResourceManager.GetString("ReorganisingIndex0OnTable1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RepeatedHourDueToClocksGoingBackText() As String
            Get
                Return ResourceManager.GetString("RepeatedHourDueToClocksGoingBackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceBracketsInTitleArtistWithLtGtText() As String
            Get
                Return ResourceManager.GetString("ReplaceBracketsInTitleArtistWithLtGtText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicationCaptionText() As String
            Get
                Return ResourceManager.GetString("ReplicationCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReportItemValueColonValueText() As String
            Get
                Return ResourceManager.GetString("ReportItemValueColonValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReportOnlyShowsMyriadV65HigherHistoryText() As String
            Get
                Return ResourceManager.GetString("ReportOnlyShowsMyriadV65HigherHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReportPermissionsColonText() As String
            Get
                Return ResourceManager.GetString("ReportPermissionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReportResultsText() As String
            Get
                Return ResourceManager.GetString("ReportResultsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReportTypeColonText() As String
            Get
                Return ResourceManager.GetString("ReportTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReportTypeText() As String
            Get
                Return ResourceManager.GetString("ReportTypeText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
