Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property RejectedCopyMediaAttributesMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedCopyMediaAttributesMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedCopyMediaAttributesNoEditableMediaIDsSuppliedErrorText() As String
            Get
                Return ResourceManager.GetString("RejectedCopyMediaAttributesNoEditableMediaIDsSuppliedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedCopyMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedCopyMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedCopyMediaItemAttributesMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedCopyMediaItemAttributesMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedCopyMediaItemAttributesNoMediaItemWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("RejectedCopyMediaItemAttributesNoMediaItemWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedCopyMediaUserDoesNotHavePermissionsEditDestinationItemText() As String
            Get
                Return ResourceManager.GetString("RejectedCopyMediaUserDoesNotHavePermissionsEditDestinationItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedCreateStationRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedCreateStationRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedDeleteLiveReadScriptRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedDeleteLiveReadScriptRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedDeleteRemoveMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedDeleteRemoveMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedDeleteRemoveMediaNoWritePermissionsErrorText() As String
            Get
                Return ResourceManager.GetString("RejectedDeleteRemoveMediaNoWritePermissionsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedDeleteStationRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedDeleteStationRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedEmptyRecycleBinMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedEmptyRecycleBinMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedImportStagedMediaFileToValueNoPermissionsToEditDestinationItemText() As String
            Get
                Return ResourceManager.GetString("RejectedImportStagedMediaFileToValueNoPermissionsToEditDestinationItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedImportStagedMediaImageNoPermissionsToEditDestinationItemText() As String
            Get
                Return ResourceManager.GetString("RejectedImportStagedMediaImageNoPermissionsToEditDestinationItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedImportStagedTransportFileToValueNpPermissionsToEditDestinationItemText() As String
            Get
                Return ResourceManager.GetString("RejectedImportStagedTransportFileToValueNpPermissionsToEditDestinationItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedMoveMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedMoveMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedMoveMediaUserDoesNotHavePermissionsEditDestinationItemText() As String
            Get
                Return ResourceManager.GetString("RejectedMoveMediaUserDoesNotHavePermissionsEditDestinationItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedMoveMediaUserDoesNotHavePermissionsEditSourceItemText() As String
            Get
                Return ResourceManager.GetString("RejectedMoveMediaUserDoesNotHavePermissionsEditSourceItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedNormaliseMediaMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedNormaliseMediaMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedNormaliseMediaNoPermissionsToEditDestinationItemText() As String
            Get
                Return ResourceManager.GetString("RejectedNormaliseMediaNoPermissionsToEditDestinationItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedReadCopyrightFormatsRequestMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedReadCopyrightFormatsRequestMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedReadDirectorySettingsRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedReadDirectorySettingsRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedReadingNotificationChannelsRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedReadingNotificationChannelsRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedReadingNotificationSubscriptionsRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedReadingNotificationSubscriptionsRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedReadPlayLogItemsRequestMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedReadPlayLogItemsRequestMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedReadStationConnectionsRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedReadStationConnectionsRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedReadStationExportRemoteAdministrationNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedReadStationExportRemoteAdministrationNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedReadStationExportsRemoteAdministrationNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedReadStationExportsRemoteAdministrationNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedReadStationExportsStationNotEnabledForMyriadScheduleProText() As String
            Get
                Return ResourceManager.GetString("RejectedReadStationExportsStationNotEnabledForMyriadScheduleProText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedReadStationExportStationNotEnabledForMyriadScheduleProText() As String
            Get
                Return ResourceManager.GetString("RejectedReadStationExportStationNotEnabledForMyriadScheduleProText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedRemoveMediaImageNoPermissionsToEditDestinationItemText() As String
            Get
                Return ResourceManager.GetString("RejectedRemoveMediaImageNoPermissionsToEditDestinationItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedReplaceMediaWithStagedFileNoPermissionsToEditDestinationItemText() As String
            Get
                Return ResourceManager.GetString("RejectedReplaceMediaWithStagedFileNoPermissionsToEditDestinationItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedRestoreMediaIntoMediaIDNoPermissionsToDeleteItemText() As String
            Get
                Return ResourceManager.GetString("RejectedRestoreMediaIntoMediaIDNoPermissionsToDeleteItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedRestoreMediaMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedRestoreMediaMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedSchedulingValueDaysMoreThanLimitOfValueDaysText() As String
            Get
                Return ResourceManager.GetString("RejectedSchedulingValueDaysMoreThanLimitOfValueDaysText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteAdvertLinesaMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteAdvertLinesaMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteAdvertLinesForMediaNoPermissionsToWriteToItemText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteAdvertLinesForMediaNoPermissionsToWriteToItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteAiPhrasesRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteAiPhrasesRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteAiReplacementWordsDictionaryRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteAiReplacementWordsDictionaryRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteAiSystemPromptRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteAiSystemPromptRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteConnectionsRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteConnectionsRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteDatabaseSettingsRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteDatabaseSettingsRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteDirectoryCategoriesRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteDirectoryCategoriesRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteDirectorySecurityGroupsRemoteAdminNotEnabled() As String
            Get
                Return ResourceManager.GetString("RejectedWriteDirectorySecurityGroupsRemoteAdminNotEnabled", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteDirectorySettingsRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteDirectorySettingsRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteMediaCustomFieldTypesRemoteAdministrationNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteMediaCustomFieldTypesRemoteAdministrationNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteMediaRangesRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteMediaRangesRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteNotificationChannelsRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteNotificationChannelsRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteSplitGroupsMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteSplitGroupsMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteSplitGroupsRangesMediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteSplitGroupsRangesMediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteStationAttributesRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteStationAttributesRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteStationExportRemoteAdministrationNotEnabledInEnablerCodeText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteStationExportRemoteAdministrationNotEnabledInEnablerCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteStationExportRemoteAdministrationNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteStationExportRemoteAdministrationNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteStationInfoRemoteAdminNotEnabled() As String
            Get
                Return ResourceManager.GetString("RejectedWriteStationInfoRemoteAdminNotEnabled", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RejectedWriteStationSettingsRemoteAdminNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteStationSettingsRemoteAdminNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReleaseModeColonText() As String
            Get
                Return ResourceManager.GetString("ReleaseModeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReleaseYearColonText() As String
            Get
                Return ResourceManager.GetString("ReleaseYearColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReloadInformationText() As String
            Get
                Return ResourceManager.GetString("ReloadInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReloadStationSettingsFromDatabaseMenuText() As String
            Get
                Return ResourceManager.GetString("ReloadStationSettingsFromDatabaseMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReloadText() As String
            Get
                Return ResourceManager.GetString("ReloadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemainColonText() As String
            Get
                Return ResourceManager.GetString("RemainColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RememberThisPageText() As String
            Get
                Return ResourceManager.GetString("RememberThisPageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteAttributesToMatchDuringImportColonText() As String
            Get
                Return ResourceManager.GetString("RemoteAttributesToMatchDuringImportColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteAttributeText() As String
            Get
                Return ResourceManager.GetString("RemoteAttributeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteCheckCreateTransportFileEllipsisText() As String
            Get
                Return ResourceManager.GetString("RemoteCheckCreateTransportFileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteComputerDoesNotHaveOnAirControlText() As String
            Get
                Return ResourceManager.GetString("RemoteComputerDoesNotHaveOnAirControlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteComputerFailedToGoText() As String
            Get
                Return ResourceManager.GetString("RemoteComputerFailedToGoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteConnectionFromColon0Text() As String
            Get
                Return ResourceManager.GetString("RemoteConnectionFromColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteConnectionsText() As String
            Get
                Return ResourceManager.GetString("RemoteConnectionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteControlOptionsColonText() As String
            Get
                Return ResourceManager.GetString("RemoteControlOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteDatabaseSettingsNotSetToStoreAdditionalInfoToAllowDatabaseContentsToBeReplicatedCannotUseChangedmediaSyncOptionText() As String
            Get
                Return ResourceManager.GetString("RemoteDatabaseSettingsNotSetToStoreAdditionalInfoToAllowDatabaseContentsToBeReplicat" &
                        "edCannotUseChangedmediaSyncOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteDirectorySettingsAreNotSetToStoreAdditionalInfoToAllowReplicationToOtherLocationsSoYouCannotUseReplicateUsersContactsText() As String
            Get
                Return ResourceManager.GetString("RemoteDirectorySettingsAreNotSetToStoreAdditionalInfoToAllowReplicationToOtherLocatio" &
                        "nsSoYouCannotUseReplicateUsersContactsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteHourEditedSinceScheduledRemoveAndReplacePromptText() As String
            Get
                Return ResourceManager.GetString("RemoteHourEditedSinceScheduledRemoveAndReplacePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteLogAlreadyContainsEntriesRemoveExistingReplaceWithLocalHourPromptText() As String
            Get
                Return ResourceManager.GetString("RemoteLogAlreadyContainsEntriesRemoveExistingReplaceWithLocalHourPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteMediaItemsText() As String
            Get
                Return ResourceManager.GetString("RemoteMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteMediaLibrary0Text() As String
            Get
                Return ResourceManager.GetString("RemoteMediaLibrary0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteServerFailedToCreateTransportFileText() As String
            Get
                Return ResourceManager.GetString("RemoteServerFailedToCreateTransportFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteStationSyncViaMyriadAnywhereNotEnabledErrorText() As String
            Get
                Return ResourceManager.GetString("RemoteStationSyncViaMyriadAnywhereNotEnabledErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteTo0IdColon1Text() As String
            Get
                Return ResourceManager.GetString("RemoteTo0IdColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteUserDidNotSignInWithOTPSoRefusedOpenDatabaseText() As String
            Get
                Return ResourceManager.GetString("RemoteUserDidNotSignInWithOTPSoRefusedOpenDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveAnyDCBiasColonText() As String
            Get
                Return ResourceManager.GetString("RemoveAnyDCBiasColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveAnySilenceFromEndRecordingAutoTailText() As String
            Get
                Return ResourceManager.GetString("RemoveAnySilenceFromEndRecordingAutoTailText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveAnySilenceFromStartRecordingAutoTopBelowColonText() As String
            Get
                Return ResourceManager.GetString("RemoveAnySilenceFromStartRecordingAutoTopBelowColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveArtistColonText() As String
            Get
                Return ResourceManager.GetString("RemoveArtistColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveArtistFromGroupText() As String
            Get
                Return ResourceManager.GetString("RemoveArtistFromGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovedLinkToLiveRoomForLocationValueText() As String
            Get
                Return ResourceManager.GetString("RemovedLinkToLiveRoomForLocationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovedMediaImageFromValueText() As String
            Get
                Return ResourceManager.GetString("RemovedMediaImageFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveFromMediaPacketTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveFromMediaPacketTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveFromSchedulingText() As String
            Get
                Return ResourceManager.GetString("RemoveFromSchedulingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveHoursText() As String
            Get
                Return ResourceManager.GetString("RemoveHoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveItemDeleteText() As String
            Get
                Return ResourceManager.GetString("RemoveItemDeleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveItemText() As String
            Get
                Return ResourceManager.GetString("RemoveItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveLoopText() As String
            Get
                Return ResourceManager.GetString("RemoveLoopText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveMediaItemAssignedToThisStationText() As String
            Get
                Return ResourceManager.GetString("RemoveMediaItemAssignedToThisStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveMediaItemContentValueFailedText() As String
            Get
                Return ResourceManager.GetString("RemoveMediaItemContentValueFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveMediaItemContentValueText() As String
            Get
                Return ResourceManager.GetString("RemoveMediaItemContentValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveOneOrMoreHoursFromScheduledLogText() As String
            Get
                Return ResourceManager.GetString("RemoveOneOrMoreHoursFromScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveSelectedAttributeMappingsText() As String
            Get
                Return ResourceManager.GetString("RemoveSelectedAttributeMappingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveSelectedAttributeText() As String
            Get
                Return ResourceManager.GetString("RemoveSelectedAttributeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveSelectedItemFromPadText() As String
            Get
                Return ResourceManager.GetString("RemoveSelectedItemFromPadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveSelectedTagsColonText() As String
            Get
                Return ResourceManager.GetString("RemoveSelectedTagsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveSilencesFromTheSelectionTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveSilencesFromTheSelectionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovesItemFromPacketReturnsToDeckTooltip() As String
            Get
                Return ResourceManager.GetString("RemovesItemFromPacketReturnsToDeckTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisArtistFromThisGroupText() As String
            Get
                Return ResourceManager.GetString("RemoveThisArtistFromThisGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisImageImmediatelyPromptText() As String
            Get
                Return ResourceManager.GetString("RemoveThisImageImmediatelyPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisItemFromListText() As String
            Get
                Return ResourceManager.GetString("RemoveThisItemFromListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisJumpButtonTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveThisJumpButtonTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAdvertsEllipsisText() As String
            Get
                Return ResourceManager.GetString("RemovingAdvertsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAdvertsFromBreaksFromValueToValueText() As String
            Get
                Return ResourceManager.GetString("RemovingAdvertsFromBreaksFromValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingAdvertsFromLogText() As String
            Get
                Return ResourceManager.GetString("RemovingAdvertsFromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingExistingLayoutFile0Text() As String
            Get
                Return ResourceManager.GetString("RemovingExistingLayoutFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingFromValueToValueText() As String
            Get
                Return ResourceManager.GetString("RemovingFromValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingHoursFromLog01Text() As String
            Get
                Return ResourceManager.GetString("RemovingHoursFromLog01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingHoursFromLogValueText() As String
            Get
                Return ResourceManager.GetString("RemovingHoursFromLogValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingItemFromMediaPacket1Text() As String
            Get
                Return ResourceManager.GetString("RemovingItemFromMediaPacket1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingMediaImageFromValueText() As String
            Get
                Return ResourceManager.GetString("RemovingMediaImageFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingOTPForValueText() As String
            Get
                Return ResourceManager.GetString("RemovingOTPForValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameArtistGroupText() As String
            Get
                Return ResourceManager.GetString("RenameArtistGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameArtistText() As String
            Get
                Return ResourceManager.GetString("RenameArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameFavouritesSetText() As String
            Get
                Return ResourceManager.GetString("RenameFavouritesSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameItemTitleText() As String
            Get
                Return ResourceManager.GetString("RenameItemTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameLayoutFileText() As String
            Get
                Return ResourceManager.GetString("RenameLayoutFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameLayoutText() As String
            Get
                Return ResourceManager.GetString("RenameLayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameThisItemTitleAllMediaItemsWithThisTitleWillShowNewTitleText() As String
            Get
                Return ResourceManager.GetString("RenameThisItemTitleAllMediaItemsWithThisTitleWillShowNewTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenamingEllipsisText() As String
            Get
                Return ResourceManager.GetString("RenamingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenamingTheFileText() As String
            Get
                Return ResourceManager.GetString("RenamingTheFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceAllExistingArtistsText() As String
            Get
                Return ResourceManager.GetString("ReplaceAllExistingArtistsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceAudioMenuText() As String
            Get
                Return ResourceManager.GetString("ReplaceAudioMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceAudioText() As String
            Get
                Return ResourceManager.GetString("ReplaceAudioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceContentMediaItemKeepingExistingTitlingCategorisationEtcText() As String
            Get
                Return ResourceManager.GetString("ReplaceContentMediaItemKeepingExistingTitlingCategorisationEtcText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceHighlitItemCtrlRText() As String
            Get
                Return ResourceManager.GetString("ReplaceHighlitItemCtrlRText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceInsertItemText() As String
            Get
                Return ResourceManager.GetString("ReplaceInsertItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceItemText() As String
            Get
                Return ResourceManager.GetString("ReplaceItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceMediaWithStagedMediaFileIntoValueFailedText() As String
            Get
                Return ResourceManager.GetString("ReplaceMediaWithStagedMediaFileIntoValueFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceMediaWithStagedMediaFileIntoValueText() As String
            Get
                Return ResourceManager.GetString("ReplaceMediaWithStagedMediaFileIntoValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceText() As String
            Get
                Return ResourceManager.GetString("ReplaceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceTheBracketsInTheTitleWithChevronsHelpSmartInfoText() As String
            Get
                Return ResourceManager.GetString("ReplaceTheBracketsInTheTitleWithChevronsHelpSmartInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplacingAudioEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReplacingAudioEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplacingEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReplacingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplacingMediaItemText() As String
            Get
                Return ResourceManager.GetString("ReplacingMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicateDataWithRemoteStationDatabaseMenuText() As String
            Get
                Return ResourceManager.GetString("ReplicateDataWithRemoteStationDatabaseMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicateDataWithRemoteStationMenuText() As String
            Get
                Return ResourceManager.GetString("ReplicateDataWithRemoteStationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicatedSettingsFromRemoteStationText() As String
            Get
                Return ResourceManager.GetString("ReplicatedSettingsFromRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicateInformationWithRemoteDatabase0Text() As String
            Get
                Return ResourceManager.GetString("ReplicateInformationWithRemoteDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicateInformationWithRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReplicateInformationWithRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicateThisHourToFromRemoteStationText() As String
            Get
                Return ResourceManager.GetString("ReplicateThisHourToFromRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicatingWithRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReplicatingWithRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicatingWithRemoteStationText() As String
            Get
                Return ResourceManager.GetString("ReplicatingWithRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicatingWithRemoteSystemValueText() As String
            Get
                Return ResourceManager.GetString("ReplicatingWithRemoteSystemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicationDirectionColonText() As String
            Get
                Return ResourceManager.GetString("ReplicationDirectionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicationExportText() As String
            Get
                Return ResourceManager.GetString("ReplicationExportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicationSettingsBulletText() As String
            Get
                Return ResourceManager.GetString("ReplicationSettingsBulletText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReportText() As String
            Get
                Return ResourceManager.GetString("ReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RepresentsOneOrMoreScheduledPlaysAnotherItemBySameArtistText() As String
            Get
                Return ResourceManager.GetString("RepresentsOneOrMoreScheduledPlaysAnotherItemBySameArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestCouldNotBeProcessedAsDataWasLostDuringProcessingText() As String
            Get
                Return ResourceManager.GetString("RequestCouldNotBeProcessedAsDataWasLostDuringProcessingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestedPlaysColonText() As String
            Get
                Return ResourceManager.GetString("RequestedPlaysColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestingDateRangeOrPrintingLogColonText() As String
            Get
                Return ResourceManager.GetString("RequestingDateRangeOrPrintingLogColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestingLogGoText() As String
            Get
                Return ResourceManager.GetString("RequestingLogGoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestingRemoteImportInto0Text() As String
            Get
                Return ResourceManager.GetString("RequestingRemoteImportInto0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestingText() As String
            Get
                Return ResourceManager.GetString("RequestingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestMediaIncludesMediaIdSThatAreHigherThanMaximumMediaIdForLocalMediawall0Text() As String
            Get
                Return ResourceManager.GetString("RequestMediaIncludesMediaIdSThatAreHigherThanMaximumMediaIdForLocalMediawall0Text", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
