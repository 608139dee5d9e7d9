Namespace My.Resources

    Partial Public Class DatabaseResources

        Public Shared ReadOnly Property OnlyStatisticsForNewsItemsTooltip() As String
            Get
                Return ResourceManager.GetString("OnlyStatisticsForNewsItemsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyStatisticsForSongsTooltip() As String
            Get
                Return ResourceManager.GetString("OnlyStatisticsForSongsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyStatisticsForVoiceLinksTooltip() As String
            Get
                Return ResourceManager.GetString("OnlyStatisticsForVoiceLinksTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyStatisticsForVoiceTracksText() As String
            Get
                Return ResourceManager.GetString("OnlyStatisticsForVoiceTracksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenAPIReadKeyColonText() As String
            Get
                Return ResourceManager.GetString("OpenAPIReadKeyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenCopyrightReportWindowToGenerateReportTooltip() As String
            Get
                Return ResourceManager.GetString("OpenCopyrightReportWindowToGenerateReportTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenDatabaseConfiguredInAnExistingLocalProfileText() As String
            Get
                Return ResourceManager.GetString("OpenDatabaseConfiguredInAnExistingLocalProfileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenedDirectoryDatabaseText() As String
            Get
                Return ResourceManager.GetString("OpenedDirectoryDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenedMyriadDatabaseText() As String
            Get
                Return ResourceManager.GetString("OpenedMyriadDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionCommandToReadFirstLogItemFromText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionCommandToReadFirstLogItemFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToAddCheckArtistName0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToAddCheckArtistName0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToAddCheckItemYitle0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToAddCheckItemYitle0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToAddPlayLogItem0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToAddPlayLogItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToCheckForClockUsageErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToCheckForClockUsageErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToClearHourFlags0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToClearHourFlags0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToCopyLogItem0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToCopyLogItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToDeleteHour0FromLogText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToDeleteHour0FromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToDeleteHours0To1FromLogText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToDeleteHours0To1FromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToDeleteLogItem0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToDeleteLogItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToFindFirstAvailableMediaIdText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToFindFirstAvailableMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToMarkLogItem0AsPlayedText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToMarkLogItem0AsPlayedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToMoveLogItem0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToMoveLogItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadAdvertiserText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadAdvertiserText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadClockAssignmentInfosText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadClockAssignmentInfosText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadClockAssignmentSet0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadClockAssignmentSet0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadClockGuidText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadClockGuidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadClockInfosText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadClockInfosText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadClockNamesText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadClockNamesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadClockNameText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadClockNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadClockReferenceText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadClockReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadDeckShiftsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadDeckShiftsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadHourStartItemForHour0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadHourStartItemForHour0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadHourStartItems0To1Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadHourStartItems0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadHourStartItemsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadHourStartItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadInstanttrackPresetsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadInstanttrackPresetsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadLastPositionFromMediaItemDeckText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadLastPositionFromMediaItemDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadListAvailableMediaIdsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadListAvailableMediaIdsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadListIdsInUseText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadListIdsInUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadLocationInfoText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadLocationInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadLogHourModeForHourReference0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadLogHourModeForHourReference0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadLogItemsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadLogItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadLogItemsTimingText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadLogItemsTimingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadLogItemsWithHooksText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadLogItemsWithHooksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadLogViewItemsFrom0To1Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadLogViewItemsFrom0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadMediaIdForMediaItemWithExternalReference0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadMediaIdForMediaItemWithExternalReference0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadMediaIdsForMediaItemsWithExternalReference0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadMediaIdsForMediaItemsWithExternalReference0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadNumberMediaItemsUsingStationAttributeText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadNumberMediaItemsUsingStationAttributeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadNumberStationsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadNumberStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadOnAirControllerForStationIdText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadOnAirControllerForStationIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadRejectedItemsDetailsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadRejectedItemsDetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadScheduleAssignmentsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadScheduleAssignmentsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadScheduledLogHistoryForMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadScheduledLogHistoryForMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadSchedulingDecksText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadSchedulingDecksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadShowTitlesFromClocksText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadShowTitlesFromClocksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadSplitGroupsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadSplitGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadsStationAttributesText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadsStationAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadStationAttributesText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadStationAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadStationInformationText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadStationInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadStatusForMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadStatusForMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadTotalNumberStationsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadTotalNumberStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToRemoveAdvertsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToRemoveAdvertsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToRemoveAllChangedMediaInfoText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToRemoveAllChangedMediaInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToRemoveLogItemPlayMarkersFrom01Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToRemoveLogItemPlayMarkersFrom01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToRestoreLogItem0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToRestoreLogItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSaveLogItem0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSaveLogItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSaveNewLogItem0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSaveNewLogItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSaveSettingsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSaveSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSetAllChainTypesForLogItemsInHour0To1InSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSetAllChainTypesForLogItemsInHour0To1InSqlDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSetExternalReferenceForMediaItem0To1Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSetExternalReferenceForMediaItem0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSetLogItem0EndTypeTo1Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSetLogItem0EndTypeTo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSetLogItem0FailurecodeToText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSetLogItem0FailurecodeToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSetLogItem0FlagsTo1Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSetLogItem0FlagsTo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSetLogItem0StartTimeTo1Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSetLogItem0StartTimeTo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSetSplitBreakLogItem0LengthTo1Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSetSplitBreakLogItem0LengthTo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSetSplitGroupLogItem0LengthTo1Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSetSplitGroupLogItem0LengthTo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSetStatusForMediaItem0To1Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSetStatusForMediaItem0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToShuffleSchedulingDecksText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToShuffleSchedulingDecksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToSquashSchedulingDecksText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToSquashSchedulingDecksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToStartMergingAdverts0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToStartMergingAdverts0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToUpdateAddHour0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToUpdateAddHour0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToUpdateForComputersLocationInformationText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToUpdateForComputersLocationInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToUpdateLastUpdatedInfoForMediaItemText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToUpdateLastUpdatedInfoForMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToUpdateMultipleDataFields0ForMediaItem1Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToUpdateMultipleDataFields0ForMediaItem1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToUpdateRotatingItemNextToPlayInfoText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToUpdateRotatingItemNextToPlayInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToUpdateStartTimesForHour0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToUpdateStartTimesForHour0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToWriteChangesToDecksText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToWriteChangesToDecksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToWriteLogItem0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToWriteLogItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToWriteNewOnAirControllerForStationIdText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToWriteNewOnAirControllerForStationIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToMarkLogItemAsPlayingText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToMarkLogItemAsPlayingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToMyriadV4SeDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToMyriadV4SeDatabaseValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToSqlDatabaseToReadLogHourModeForHour0Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToSqlDatabaseToReadLogHourModeForHour0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToSqlDatabaseToReadLogItemsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToSqlDatabaseToReadLogItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToSqlDatabaseToReadLogViewItemsFrom0To1Text() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToSqlDatabaseToReadLogViewItemsFrom0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningDatabaseToGatherStationStatisticsText() As String
            Get
                Return ResourceManager.GetString("OpeningDatabaseToGatherStationStatisticsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningDatabaseToGatherStatisticsErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningDatabaseToGatherStatisticsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningDatabaseValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("OpeningDatabaseValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningImportReportErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningImportReportErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningLogfile0ToWriteListMediaItemsWriteToText() As String
            Get
                Return ResourceManager.GetString("OpeningLogfile0ToWriteListMediaItemsWriteToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningMyriadDatabase0EllipsisText() As String
            Get
                Return ResourceManager.GetString("OpeningMyriadDatabase0EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningRemoteStationEllipsisText() As String
            Get
                Return ResourceManager.GetString("OpeningRemoteStationEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningSqlReaderToReadNextItemInStationDatabaseLogText() As String
            Get
                Return ResourceManager.GetString("OpeningSqlReaderToReadNextItemInStationDatabaseLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningSqlReaderToReadPreviousItemInStationDatabaseLogText() As String
            Get
                Return ResourceManager.GetString("OpeningSqlReaderToReadPreviousItemInStationDatabaseLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningStartupStationText() As String
            Get
                Return ResourceManager.GetString("OpeningStartupStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningTheDirectoryDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningTheDirectoryDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningTransportFile0Text() As String
            Get
                Return ResourceManager.GetString("OpeningTransportFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningUpdateReportErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningUpdateReportErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenMyriadDatabaseText() As String
            Get
                Return ResourceManager.GetString("OpenMyriadDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenPlayLogsReportToShowPastPlaysOfThisItemTooltip() As String
            Get
                Return ResourceManager.GetString("OpenPlayLogsReportToShowPastPlaysOfThisItemTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpensRecordingForEditingInSmootheditText() As String
            Get
                Return ResourceManager.GetString("OpensRecordingForEditingInSmootheditText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenStationsColonText() As String
            Get
                Return ResourceManager.GetString("OpenStationsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenTheseStationsColonText() As String
            Get
                Return ResourceManager.GetString("OpenTheseStationsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenThisDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("OpenThisDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenThisStationColonText() As String
            Get
                Return ResourceManager.GetString("OpenThisStationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OptionsTabCaptionText() As String
            Get
                Return ResourceManager.GetString("OptionsTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OriginalAdvertDurationColon0Text() As String
            Get
                Return ResourceManager.GetString("OriginalAdvertDurationColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OriginalLocationColonText() As String
            Get
                Return ResourceManager.GetString("OriginalLocationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OrphanedMediaFilesFoundHighlightClickOptionToImportOrphanedMediaItemsTooltip() As String
            Get
                Return ResourceManager.GetString("OrphanedMediaFilesFoundHighlightClickOptionToImportOrphanedMediaItemsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OtherItemsBySameArtistSNearestPlaySeparationText() As String
            Get
                Return ResourceManager.GetString("OtherItemsBySameArtistSNearestPlaySeparationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OtherItemsFromSameAlbumNearestPlaySeparationText() As String
            Get
                Return ResourceManager.GetString("OtherItemsFromSameAlbumNearestPlaySeparationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OtherOptionsTheseAreDisabledTheyAreAlreadyTurnedOnInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("OtherOptionsTheseAreDisabledTheyAreAlreadyTurnedOnInDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OtherSettingsText() As String
            Get
                Return ResourceManager.GetString("OtherSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OtherTasksColonText() As String
            Get
                Return ResourceManager.GetString("OtherTasksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OverridesStationSettingDefaultWithBracketsText() As String
            Get
                Return ResourceManager.GetString("OverridesStationSettingDefaultWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OverwriteExistingItemsColonText() As String
            Get
                Return ResourceManager.GetString("OverwriteExistingItemsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OverwriteExistingItemsText() As String
            Get
                Return ResourceManager.GetString("OverwriteExistingItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OverwriteMediaItemText() As String
            Get
                Return ResourceManager.GetString("OverwriteMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Packet0WithBracketsText() As String
            Get
                Return ResourceManager.GetString("Packet0WithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PacketNotFoundText() As String
            Get
                Return ResourceManager.GetString("PacketNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Page0Of1Text() As String
            Get
                Return ResourceManager.GetString("Page0Of1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PageMustBeGreaterThanEqualTo1Text() As String
            Get
                Return ResourceManager.GetString("PageMustBeGreaterThanEqualTo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ParametersColon0Text() As String
            Get
                Return ResourceManager.GetString("ParametersColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ParseErrorsInListFileText() As String
            Get
                Return ResourceManager.GetString("ParseErrorsInListFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ParseErrorsText() As String
            Get
                Return ResourceManager.GetString("ParseErrorsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ParsingMediaEllipsisText() As String
            Get
                Return ResourceManager.GetString("ParsingMediaEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PassValueHasMovedValueText() As String
            Get
                Return ResourceManager.GetString("PassValueHasMovedValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PassValueNoMovementText() As String
            Get
                Return ResourceManager.GetString("PassValueNoMovementText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PasswordForAdministratorAccountHasBeenChangedText() As String
            Get
                Return ResourceManager.GetString("PasswordForAdministratorAccountHasBeenChangedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PasswordForAdministratorAccountPromptText() As String
            Get
                Return ResourceManager.GetString("PasswordForAdministratorAccountPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PasswordForAdministratorAccountWasNotChangedText() As String
            Get
                Return ResourceManager.GetString("PasswordForAdministratorAccountWasNotChangedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PasswordForTheLocalAdministratorAccountPromptText() As String
            Get
                Return ResourceManager.GetString("PasswordForTheLocalAdministratorAccountPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PasswordRequiredText() As String
            Get
                Return ResourceManager.GetString("PasswordRequiredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PasswordSimpleMayBeRefusedText() As String
            Get
                Return ResourceManager.GetString("PasswordSimpleMayBeRefusedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PathToAddColonText() As String
            Get
                Return ResourceManager.GetString("PathToAddColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PathToListFileToReadFromCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("PathToListFileToReadFromCannotBeEmptyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PathToScriptOrProgramColonText() As String
            Get
                Return ResourceManager.GetString("PathToScriptOrProgramColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PauseTheItemTooltip() As String
            Get
                Return ResourceManager.GetString("PauseTheItemTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PeakNormalisationText() As String
            Get
                Return ResourceManager.GetString("PeakNormalisationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PermanentlyDeleteStationFromDatabaseThisCannotBeUndoneText() As String
            Get
                Return ResourceManager.GetString("PermanentlyDeleteStationFromDatabaseThisCannotBeUndoneText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PermanentlyRemovedFromLogText() As String
            Get
                Return ResourceManager.GetString("PermanentlyRemovedFromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PermissionsColonText() As String
            Get
                Return ResourceManager.GetString("PermissionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PerStationText() As String
            Get
                Return ResourceManager.GetString("PerStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayGracefullyOutOfTheLoopTooltip() As String
            Get
                Return ResourceManager.GetString("PlayGracefullyOutOfTheLoopTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayitLiveText() As String
            Get
                Return ResourceManager.GetString("PlayitLiveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayLogsReportText() As String
            Get
                Return ResourceManager.GetString("PlayLogsReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayLogsText() As String
            Get
                Return ResourceManager.GetString("PlayLogsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayLogsUppercaseText() As String
            Get
                Return ResourceManager.GetString("PlayLogsUppercaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayModeText() As String
            Get
                Return ResourceManager.GetString("PlayModeText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
