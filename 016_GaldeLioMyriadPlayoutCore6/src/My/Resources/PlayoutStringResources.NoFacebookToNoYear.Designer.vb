Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property NoFacebookPageWithThisIdText() As String
            Get
                Return ResourceManager.GetString("NoFacebookPageWithThisIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoFavouritesSplitGroupsText() As String
            Get
                Return ResourceManager.GetString("NoFavouritesSplitGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoFreeMediaItemsInTheValueRangeText() As String
            Get
                Return ResourceManager.GetString("NoFreeMediaItemsInTheValueRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoGroupWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoGroupWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoHardwareManagerText() As String
            Get
                Return ResourceManager.GetString("NoHardwareManagerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoHonestlyAreYouAbsolutelyPositiveThatYouWantToDeleteSelectedMediaItemsText() As String
            Get
                Return ResourceManager.GetString("NoHonestlyAreYouAbsolutelyPositiveThatYouWantToDeleteSelectedMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoImageText() As String
            Get
                Return ResourceManager.GetString("NoImageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoIncidentsText() As String
            Get
                Return ResourceManager.GetString("NoIncidentsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoInfoObjectWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoInfoObjectWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoInformationReceivedText() As String
            Get
                Return ResourceManager.GetString("NoInformationReceivedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoInformationWasReceivedText() As String
            Get
                Return ResourceManager.GetString("NoInformationWasReceivedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoItemsReadFromLogText() As String
            Get
                Return ResourceManager.GetString("NoItemsReadFromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoItemsWereAddedToCurrentFavouritesSetText() As String
            Get
                Return ResourceManager.GetString("NoItemsWereAddedToCurrentFavouritesSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoItemsWereChosenByMyriadScheduleToAddToPadText() As String
            Get
                Return ResourceManager.GetString("NoItemsWereChosenByMyriadScheduleToAddToPadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoItemsWereDownloadedFromRemoteDatabase0Text() As String
            Get
                Return ResourceManager.GetString("NoItemsWereDownloadedFromRemoteDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoItemTitleSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoItemTitleSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoItemTypeSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoItemTypeSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoJumpsSuppliedToWriteToThePersonalJumpsText() As String
            Get
                Return ResourceManager.GetString("NoJumpsSuppliedToWriteToThePersonalJumpsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoJumpsSuppliedToWriteToTheSharedJumpsText() As String
            Get
                Return ResourceManager.GetString("NoJumpsSuppliedToWriteToTheSharedJumpsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLevelInformationAvailableText() As String
            Get
                Return ResourceManager.GetString("NoLevelInformationAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoListenerRequestWasFoundToReplaceThisItemText() As String
            Get
                Return ResourceManager.GetString("NoListenerRequestWasFoundToReplaceThisItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLocalMediaIdFoundToImport0IntoText() As String
            Get
                Return ResourceManager.GetString("NoLocalMediaIdFoundToImport0IntoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLoginNameWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoLoginNameWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLogOpenText() As String
            Get
                Return ResourceManager.GetString("NoLogOpenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLogReferenceSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoLogReferenceSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLogVoiceLinkItemSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoLogVoiceLinkItemSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMatchingItemsFoundNothingToExportText() As String
            Get
                Return ResourceManager.GetString("NoMatchingItemsFoundNothingToExportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMatchingItemsFoundNothingToImportText() As String
            Get
                Return ResourceManager.GetString("NoMatchingItemsFoundNothingToImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMatchingStationCouldBeFoundInRemoteDatabaseWithStationReference0Text() As String
            Get
                Return ResourceManager.GetString("NoMatchingStationCouldBeFoundInRemoteDatabaseWithStationReference0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaEngineFoundForStation0Text() As String
            Get
                Return ResourceManager.GetString("NoMediaEngineFoundForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediagridViewAvailableText() As String
            Get
                Return ResourceManager.GetString("NoMediagridViewAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaIdItemSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoMediaIdItemSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaIdsText() As String
            Get
                Return ResourceManager.GetString("NoMediaIdsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaIdSuppliedOrExternalReferenceCouldNotBeResolvedText() As String
            Get
                Return ResourceManager.GetString("NoMediaIdSuppliedOrExternalReferenceCouldNotBeResolvedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaIdSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoMediaIdSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaItemsSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoMediaItemsSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaItemSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoMediaItemSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaItemsWereFoundInSpecifiedRangeText() As String
            Get
                Return ResourceManager.GetString("NoMediaItemsWereFoundInSpecifiedRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaItemText() As String
            Get
                Return ResourceManager.GetString("NoMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaItemWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoMediaItemWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediawallFoundText() As String
            Get
                Return ResourceManager.GetString("NoMediawallFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMoreSetsCanBeCreatedInFolder0Text() As String
            Get
                Return ResourceManager.GetString("NoMoreSetsCanBeCreatedInFolder0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMyriadDatabaseObjectText() As String
            Get
                Return ResourceManager.GetString("NoMyriadDatabaseObjectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoneOfTheSuppliedMediaItemsCanBeEditedText() As String
            Get
                Return ResourceManager.GetString("NoneOfTheSuppliedMediaItemsCanBeEditedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoNetworkSetsAvailableText() As String
            Get
                Return ResourceManager.GetString("NoNetworkSetsAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoNewsDatabaseOpenText() As String
            Get
                Return ResourceManager.GetString("NoNewsDatabaseOpenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoNormalisationSettingsForMediaRangeText() As String
            Get
                Return ResourceManager.GetString("NoNormalisationSettingsForMediaRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoNotesText() As String
            Get
                Return ResourceManager.GetString("NoNotesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoNotificationChannelsWereSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoNotificationChannelsWereSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoNotificationChannelWasSuppliedErrorText() As String
            Get
                Return ResourceManager.GetString("NoNotificationChannelWasSuppliedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoNotificationDestinationsWereSuppliedErrorText() As String
            Get
                Return ResourceManager.GetString("NoNotificationDestinationsWereSuppliedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoNotificationSubscriptionsWereSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoNotificationSubscriptionsWereSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NonSchedulableText() As String
            Get
                Return ResourceManager.GetString("NonSchedulableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NonStopText() As String
            Get
                Return ResourceManager.GetString("NonStopText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoOCPStationSettingsFoundText() As String
            Get
                Return ResourceManager.GetString("NoOCPStationSettingsFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPacketSelectedToDeleteText() As String
            Get
                Return ResourceManager.GetString("NoPacketSelectedToDeleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsMoveTheSourceMediaItemErrorText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsMoveTheSourceMediaItemErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToAssignClocksText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToAssignClocksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToConnectToTheStudioForCurrentHourText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToConnectToTheStudioForCurrentHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToCreateOrModifyItemsOfThisTypeTooltip() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToCreateOrModifyItemsOfThisTypeTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToDeleteRemoveMediaIDValueText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToDeleteRemoveMediaIDValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditBulletinsText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditBulletinsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditDestinationMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditDestinationMediaItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditMediaItemSchedulingCannotCheckDeckIntegrityText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditMediaItemSchedulingCannotCheckDeckIntegrityText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditMediaItemSchedulingCannotShuffleDeckText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditMediaItemSchedulingCannotShuffleDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditMediaItemSchedulingInfoCannotChangeTheDeckText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditMediaItemSchedulingInfoCannotChangeTheDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditMediaItemSchedulingInfoCannotSquashDeckText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditMediaItemSchedulingInfoCannotSquashDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditOtherUsersSecurityTokensText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditOtherUsersSecurityTokensText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditStationAttributesText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditStationAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditStationRulesText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditStationRulesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditStoriesText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditStoriesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditTheMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditTheMediaItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEmptyTheRecycleBinNeedEditDatabaseSettingsPermissionsText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEmptyTheRecycleBinNeedEditDatabaseSettingsPermissionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToMassChangeAnyOfTheseItemsText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToMassChangeAnyOfTheseItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToMassChangeValueOfTheseItemsText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToMassChangeValueOfTheseItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToMassEditLogRemotelyByAddingANewHourText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToMassEditLogRemotelyByAddingANewHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToReadWriteSecurityGroupsNeedDirectorySettingsPermissionText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToReadWriteSecurityGroupsNeedDirectorySettingsPermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToRestoreIntoMediaIDValueText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToRestoreIntoMediaIDValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToSaveTheMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToSaveTheMediaItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToUseMyriadAnywhereNewsText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToUseMyriadAnywhereNewsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsWereSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsWereSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionToAccessThisStationText() As String
            Get
                Return ResourceManager.GetString("NoPermissionToAccessThisStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionToConnectToStudioRoomForCurrentHourContactSysAdminText() As String
            Get
                Return ResourceManager.GetString("NoPermissionToConnectToStudioRoomForCurrentHourContactSysAdminText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionToEditDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("NoPermissionToEditDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionToEditDatabaseSettingsToUpdateAISystemPromptText() As String
            Get
                Return ResourceManager.GetString("NoPermissionToEditDatabaseSettingsToUpdateAISystemPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionToImportMediaPacksText() As String
            Get
                Return ResourceManager.GetString("NoPermissionToImportMediaPacksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionToUpdateTheSharedJumpsText() As String
            Get
                Return ResourceManager.GetString("NoPermissionToUpdateTheSharedJumpsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionToUpdateYourPersonalJumpsText() As String
            Get
                Return ResourceManager.GetString("NoPermissionToUpdateYourPersonalJumpsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPlayLogsCouldBeReadFromThePlayHistoryText() As String
            Get
                Return ResourceManager.GetString("NoPlayLogsCouldBeReadFromThePlayHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPreviousVersionsOfThisMediaItemAvailableText() As String
            Get
                Return ResourceManager.GetString("NoPreviousVersionsOfThisMediaItemAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoQaeObjectAvailableText() As String
            Get
                Return ResourceManager.GetString("NoQaeObjectAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoQaeQaeNotRunningText() As String
            Get
                Return ResourceManager.GetString("NoQaeQaeNotRunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoQaeText() As String
            Get
                Return ResourceManager.GetString("NoQaeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRangesWereSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoRangesWereSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoReferenceText() As String
            Get
                Return ResourceManager.GetString("NoReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormalisationTargetOfValueAdjustmentWouldBeValueDBSoBeenLimitedToText() As String
            Get
                Return ResourceManager.GetString("NormalisationTargetOfValueAdjustmentWouldBeValueDBSoBeenLimitedToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormalisationTargetOfValueNoGainNeededText() As String
            Get
                Return ResourceManager.GetString("NormalisationTargetOfValueNoGainNeededText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormalisationTargetOfValueSuggestedAdjustmentIsValueText() As String
            Get
                Return ResourceManager.GetString("NormalisationTargetOfValueSuggestedAdjustmentIsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormaliseMediaToDatabaseDefaultText() As String
            Get
                Return ResourceManager.GetString("NormaliseMediaToDatabaseDefaultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormaliseTheSelectionToASetVolumeTooltip() As String
            Get
                Return ResourceManager.GetString("NormaliseTheSelectionToASetVolumeTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormaliseVolumeEntireRecordingToColonText() As String
            Get
                Return ResourceManager.GetString("NormaliseVolumeEntireRecordingToColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormalisingEllipsisText() As String
            Get
                Return ResourceManager.GetString("NormalisingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormalisingTheAudioErrorText() As String
            Get
                Return ResourceManager.GetString("NormalisingTheAudioErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormalisingToValueDecibelsEllipsisText() As String
            Get
                Return ResourceManager.GetString("NormalisingToValueDecibelsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormalPlayerCloseEjectButtonsWorkNormallyText() As String
            Get
                Return ResourceManager.GetString("NormalPlayerCloseEjectButtonsWorkNormallyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRulesSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoRulesSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRulesSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoRulesSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSearchResultsFoundText() As String
            Get
                Return ResourceManager.GetString("NoSearchResultsFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSecurityGroupsWereSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoSecurityGroupsWereSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSerializationStringWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoSerializationStringWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSettingsWereSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoSettingsWereSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSourceSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoSourceSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSplitExternalReferenceSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoSplitExternalReferenceSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSplitGroupRangesSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoSplitGroupRangesSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSplitGroupsSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoSplitGroupsSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSplitmanagerObjectAvailableText() As String
            Get
                Return ResourceManager.GetString("NoSplitmanagerObjectAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationDbOpen0Text() As String
            Get
                Return ResourceManager.GetString("NoStationDbOpen0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationExportSettingsWereSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoStationExportSettingsWereSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationInformationWasFoundForSpecifiedStationText() As String
            Get
                Return ResourceManager.GetString("NoStationInformationWasFoundForSpecifiedStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationInformationWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoStationInformationWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationOpenedText() As String
            Get
                Return ResourceManager.GetString("NoStationOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationSettingsCouldBeFoundText() As String
            Get
                Return ResourceManager.GetString("NoStationSettingsCouldBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationSettingsFoundText() As String
            Get
                Return ResourceManager.GetString("NoStationSettingsFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationsOpenText() As String
            Get
                Return ResourceManager.GetString("NoStationsOpenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStatsFoundText() As String
            Get
                Return ResourceManager.GetString("NoStatsFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStorySuppliedText() As String
            Get
                Return ResourceManager.GetString("NoStorySuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoTagsAvailableInDatabaseText() As String
            Get
                Return ResourceManager.GetString("NoTagsAvailableInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotAllowedInMultistationModeText() As String
            Get
                Return ResourceManager.GetString("NotAllowedInMultistationModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotAllowedToBeScheduledText() As String
            Get
                Return ResourceManager.GetString("NotAllowedToBeScheduledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotAllowedToEditPersonalSetsText() As String
            Get
                Return ResourceManager.GetString("NotAllowedToEditPersonalSetsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotAllowedToEditSharedSetsText() As String
            Get
                Return ResourceManager.GetString("NotAllowedToEditSharedSetsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotAllowedToEditThatSetTypeText() As String
            Get
                Return ResourceManager.GetString("NotAllowedToEditThatSetTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotANews6DatabaseText() As String
            Get
                Return ResourceManager.GetString("NotANews6DatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotAssignedText() As String
            Get
                Return ResourceManager.GetString("NotAssignedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotAssignedToAnyActionsOrStatusDisplayText() As String
            Get
                Return ResourceManager.GetString("NotAssignedToAnyActionsOrStatusDisplayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotAValidSetTypeText() As String
            Get
                Return ResourceManager.GetString("NotAValidSetTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotConfiguredWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NotConfiguredWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotConfiguredWithSplitManagerText() As String
            Get
                Return ResourceManager.GetString("NotConfiguredWithSplitManagerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotConnectedToCompatibleSplitManagerText() As String
            Get
                Return ResourceManager.GetString("NotConnectedToCompatibleSplitManagerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotConnectedToCompatibleSplitPlayerText() As String
            Get
                Return ResourceManager.GetString("NotConnectedToCompatibleSplitPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotConnectedToMyriadLocationForStudioControlText() As String
            Get
                Return ResourceManager.GetString("NotConnectedToMyriadLocationForStudioControlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotConnectedToSplitManagerText() As String
            Get
                Return ResourceManager.GetString("NotConnectedToSplitManagerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotConnectionControllerText() As String
            Get
                Return ResourceManager.GetString("NotConnectionControllerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotCurrentlyConnectedToPlayoutLocationsMediaEngineText() As String
            Get
                Return ResourceManager.GetString("NotCurrentlyConnectedToPlayoutLocationsMediaEngineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotCurrentlyConnectedToThePlayoutLocationText() As String
            Get
                Return ResourceManager.GetString("NotCurrentlyConnectedToThePlayoutLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotEnabledForOTPAuthErrorText() As String
            Get
                Return ResourceManager.GetString("NotEnabledForOTPAuthErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotEnabledForSplitBreakPlayoutText() As String
            Get
                Return ResourceManager.GetString("NotEnabledForSplitBreakPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotEnabledForSplitGroupPlayoutText() As String
            Get
                Return ResourceManager.GetString("NotEnabledForSplitGroupPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotEnteredTheMediaIDToBindToThisItemText() As String
            Get
                Return ResourceManager.GetString("NotEnteredTheMediaIDToBindToThisItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteThisApplyNextLoginParenthesesText() As String
            Get
                Return ResourceManager.GetString("NoteThisApplyNextLoginParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteToEnableCategorisationOptionsYouMustTurnOnItemTypeOptionText() As String
            Get
                Return ResourceManager.GetString("NoteToEnableCategorisationOptionsYouMustTurnOnItemTypeOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteToEnableSchedulingOptionsYouMustTurnOnItemTypeOptionText() As String
            Get
                Return ResourceManager.GetString("NoteToEnableSchedulingOptionsYouMustTurnOnItemTypeOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteToEnableTheseHourRestrictionsOptionsYouMustTurnOnIncludeDateTimeRestrictedItemsOptionText() As String
            Get
                Return ResourceManager.GetString("NoteToEnableTheseHourRestrictionsOptionsYouMustTurnOnIncludeDateTimeRestrictedItemsOpt" & _
                        "ionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteToEnableTheseSchedulingOptionsYouMustTurnOnItemTypeOptionRestrictToSongOrLinkText() As String
            Get
                Return ResourceManager.GetString("NoteToEnableTheseSchedulingOptionsYouMustTurnOnItemTypeOptionRestrictToSongOrLinkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteTypeColonText() As String
            Get
                Return ResourceManager.GetString("NoteTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotFoundWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NotFoundWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NothingOnTheClipboardToPasteText() As String
            Get
                Return ResourceManager.GetString("NothingOnTheClipboardToPasteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NothingToImportText() As String
            Get
                Return ResourceManager.GetString("NothingToImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotHourRestrictedText() As String
            Get
                Return ResourceManager.GetString("NotHourRestrictedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Notification0Is1Text() As String
            Get
                Return ResourceManager.GetString("Notification0Is1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotificationSettingsBulletText() As String
            Get
                Return ResourceManager.GetString("NotificationSettingsBulletText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoTitleText() As String
            Get
                Return ResourceManager.GetString("NoTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotRightNowText() As String
            Get
                Return ResourceManager.GetString("NotRightNowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotSpecifiedAnAudioEditorInAppSettingsButEditorFoundUseItPromptText() As String
            Get
                Return ResourceManager.GetString("NotSpecifiedAnAudioEditorInAppSettingsButEditorFoundUseItPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotStreamingText() As String
            Get
                Return ResourceManager.GetString("NotStreamingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotValidHardwareDeviceindexText() As String
            Get
                Return ResourceManager.GetString("NotValidHardwareDeviceindexText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotValidLogitemText() As String
            Get
                Return ResourceManager.GetString("NotValidLogitemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoUserDatabaseOpenText() As String
            Get
                Return ResourceManager.GetString("NoUserDatabaseOpenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoUsernameWasProvidedErrorText() As String
            Get
                Return ResourceManager.GetString("NoUsernameWasProvidedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoUsersInSecurityDatabaseAllowedToUseMyriadNewsText() As String
            Get
                Return ResourceManager.GetString("NoUsersInSecurityDatabaseAllowedToUseMyriadNewsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoValidEndmediaidWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoValidEndmediaidWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoValidMediaidWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoValidMediaidWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoValidStartmediaidWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoValidStartmediaidWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowPlayingInformationNotFoundText() As String
            Get
                Return ResourceManager.GetString("NowPlayingInformationNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowTextUpper() As String
            Get
                Return ResourceManager.GetString("NowTextUpper", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoYearText() As String
            Get
                Return ResourceManager.GetString("NoYearText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
