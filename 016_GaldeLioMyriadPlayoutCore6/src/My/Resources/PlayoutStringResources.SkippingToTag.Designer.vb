Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property SkippingSendAllLocalStationAttributesForStationToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText() As String
            Get
                Return ResourceManager.GetString("SkippingSendAllLocalStationAttributesForStationToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingSendAllLocalStationAttributesForStationToRemoteStationAsUserDoesNotHaveSyncWritePermissionText() As String
            Get
                Return ResourceManager.GetString("SkippingSendAllLocalStationAttributesForStationToRemoteStationAsUserDoesNotHaveSyncWrit" &
                        "ePermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingSendingAllLocalSecurityGroupsAsRemoteDatabaseNotLicensedToAllowUploadsText() As String
            Get
                Return ResourceManager.GetString("SkippingSendingAllLocalSecurityGroupsAsRemoteDatabaseNotLicensedToAllowUploadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingSendLocalArtistGroup0ToRemoteStationAsUserDoesNotHaveSyncWritePermissionText() As String
            Get
                Return ResourceManager.GetString("SkippingSendLocalArtistGroup0ToRemoteStationAsUserDoesNotHaveSyncWritePermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingSendLocalClock0ToRemoteStationAsUserDoesNotHaveSyncWritePermissionText() As String
            Get
                Return ResourceManager.GetString("SkippingSendLocalClock0ToRemoteStationAsUserDoesNotHaveSyncWritePermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingSendLocalClockAssignment0ToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SkippingSendLocalClockAssignment0ToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingSendLocalStationClockAssignment0ToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText() As String
            Get
                Return ResourceManager.GetString("SkippingSendLocalStationClockAssignment0ToRemoteStationAsRemoteStationNotLicensedToAllo" &
                        "wUploadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingSendLocalStationClockToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText() As String
            Get
                Return ResourceManager.GetString("SkippingSendLocalStationClockToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingSendLocalStationRule0ToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText() As String
            Get
                Return ResourceManager.GetString("SkippingSendLocalStationRule0ToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText" &
                        "", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingSendLocalStationRule0ToRemoteStationAsUserDoesNotHaveSyncWritePermissionText() As String
            Get
                Return ResourceManager.GetString("SkippingSendLocalStationRule0ToRemoteStationAsUserDoesNotHaveSyncWritePermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingStationAttributesForStationAsNoMatchingRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SkippingStationAttributesForStationAsNoMatchingRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingUploadingLogToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText() As String
            Get
                Return ResourceManager.GetString("SkippingUploadingLogToRemoteStationAsRemoteStationNotLicensedToAllowUploadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingUploadMediaItem0ToRemoteMediawallAsContentDoesNotAppearToBeValidText() As String
            Get
                Return ResourceManager.GetString("SkippingUploadMediaItem0ToRemoteMediawallAsContentDoesNotAppearToBeValidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingUploadMediaItem0ToRemoteMediawallAsCouldNotBeReLocatedToCheckContentValidText() As String
            Get
                Return ResourceManager.GetString("SkippingUploadMediaItem0ToRemoteMediawallAsCouldNotBeReLocatedToCheckContentValidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingUploadMediaItemToRemoteMediawallAsRemoteStationNotLicensedToAllowUploadsText() As String
            Get
                Return ResourceManager.GetString("SkippingUploadMediaItemToRemoteMediawallAsRemoteStationNotLicensedToAllowUploadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingUploadMediaItemToRemoteMediawallAsUserDoesNotHaveSyncWritePermissionText() As String
            Get
                Return ResourceManager.GetString("SkippingUploadMediaItemToRemoteMediawallAsUserDoesNotHaveSyncWritePermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingUploadPerStationMedialistItemToRemoteMediawallAsRemoteMediawallDoesNotSupportPerStationMedialistItemsText() As String
            Get
                Return ResourceManager.GetString("SkippingUploadPerStationMedialistItemToRemoteMediawallAsRemoteMediawallDoesNotSupportPe" &
                        "rStationMedialistItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkppingSendingLocalClockAssignment0ToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SkppingSendingLocalClockAssignment0ToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SmartinfoNotAvailableText() As String
            Get
                Return ResourceManager.GetString("SmartinfoNotAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SmartInformationText() As String
            Get
                Return ResourceManager.GetString("SmartInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoftDeletedTooltip() As String
            Get
                Return ResourceManager.GetString("SoftDeletedTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoftDeleteHighlitItemDeleteText() As String
            Get
                Return ResourceManager.GetString("SoftDeleteHighlitItemDeleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoftDeleteItemMenuText() As String
            Get
                Return ResourceManager.GetString("SoftDeleteItemMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoftDeletesOrRestoresHighlitItemText() As String
            Get
                Return ResourceManager.GetString("SoftDeletesOrRestoresHighlitItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoftDeleteText() As String
            Get
                Return ResourceManager.GetString("SoftDeleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoftwareVersionSummaryMenuText() As String
            Get
                Return ResourceManager.GetString("SoftwareVersionSummaryMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SongCategoryDeckText() As String
            Get
                Return ResourceManager.GetString("SongCategoryDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SongfactsNameText() As String
            Get
                Return ResourceManager.GetString("SongfactsNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SongfactsText() As String
            Get
                Return ResourceManager.GetString("SongfactsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SongLinkAdvertManagementText() As String
            Get
                Return ResourceManager.GetString("SongLinkAdvertManagementText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SongPacketsText() As String
            Get
                Return ResourceManager.GetString("SongPacketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SongsBasicItemsOnlyText() As String
            Get
                Return ResourceManager.GetString("SongsBasicItemsOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SortByCurrentDeckPositionText() As String
            Get
                Return ResourceManager.GetString("SortByCurrentDeckPositionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SortByPositionText() As String
            Get
                Return ResourceManager.GetString("SortByPositionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SourceMediaItemAttributesColonText() As String
            Get
                Return ResourceManager.GetString("SourceMediaItemAttributesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SourceReferenceColonText() As String
            Get
                Return ResourceManager.GetString("SourceReferenceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SpacebarTogglesPlayPauseText() As String
            Get
                Return ResourceManager.GetString("SpacebarTogglesPlayPauseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SpecificDevicesColonText() As String
            Get
                Return ResourceManager.GetString("SpecificDevicesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SpecifiedDatabaseNotAValidAutoTrackDatabaseText() As String
            Get
                Return ResourceManager.GetString("SpecifiedDatabaseNotAValidAutoTrackDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SpecifiedGuid0AlreadyInUseByAnotherMediaItemMediaId1Text() As String
            Get
                Return ResourceManager.GetString("SpecifiedGuid0AlreadyInUseByAnotherMediaItemMediaId1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SpecifiedItemsChainTypeCannotBeChangedText() As String
            Get
                Return ResourceManager.GetString("SpecifiedItemsChainTypeCannotBeChangedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SpecifiedToUseTailMediaItemAssignedTailItemWillBeRemovedContinuePromptText() As String
            Get
                Return ResourceManager.GetString("SpecifiedToUseTailMediaItemAssignedTailItemWillBeRemovedContinuePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SpecifiedToUseTailMediaItemButNotSetWhichErrorText() As String
            Get
                Return ResourceManager.GetString("SpecifiedToUseTailMediaItemButNotSetWhichErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SplitArtistNamesText() As String
            Get
                Return ResourceManager.GetString("SplitArtistNamesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SplitConnectionStatusText() As String
            Get
                Return ResourceManager.GetString("SplitConnectionStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SplitGroupsMenuText() As String
            Get
                Return ResourceManager.GetString("SplitGroupsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SplitGroupTooltip() As String
            Get
                Return ResourceManager.GetString("SplitGroupTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SplitManagerValueText() As String
            Get
                Return ResourceManager.GetString("SplitManagerValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SplitPlayoutSettingsBulletText() As String
            Get
                Return ResourceManager.GetString("SplitPlayoutSettingsBulletText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SplitStationText() As String
            Get
                Return ResourceManager.GetString("SplitStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SplitVtMustSelectStationPromptText() As String
            Get
                Return ResourceManager.GetString("SplitVtMustSelectStationPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SQLDatabaseFilesInformationMenuText() As String
            Get
                Return ResourceManager.GetString("SQLDatabaseFilesInformationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SquashContentsThisDeckText() As String
            Get
                Return ResourceManager.GetString("SquashContentsThisDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SquashingValueCategoryMediaDeckText() As String
            Get
                Return ResourceManager.GetString("SquashingValueCategoryMediaDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StandbyMenuText() As String
            Get
                Return ResourceManager.GetString("StandbyMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StandbyReason0Text() As String
            Get
                Return ResourceManager.GetString("StandbyReason0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StandbyText() As String
            Get
                Return ResourceManager.GetString("StandbyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartImportingText() As String
            Get
                Return ResourceManager.GetString("StartImportingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingLocalSyncApplicationText() As String
            Get
                Return ResourceManager.GetString("StartingLocalSyncApplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingOneTimePINEnrollmentForValueText() As String
            Get
                Return ResourceManager.GetString("StartingOneTimePINEnrollmentForValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingRecordingBecauseOfAProblemWithSoundcardErrorText() As String
            Get
                Return ResourceManager.GetString("StartingRecordingBecauseOfAProblemWithSoundcardErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingSplitPlayerText() As String
            Get
                Return ResourceManager.GetString("StartingSplitPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartLogPlaybackRunningText() As String
            Get
                Return ResourceManager.GetString("StartLogPlaybackRunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartLogPlaybackText() As String
            Get
                Return ResourceManager.GetString("StartLogPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartMassChangingMediaItemsText() As String
            Get
                Return ResourceManager.GetString("StartMassChangingMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartmediaidCannotBeHigherThanLastmediaidText() As String
            Get
                Return ResourceManager.GetString("StartmediaidCannotBeHigherThanLastmediaidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartNewPadListText() As String
            Get
                Return ResourceManager.GetString("StartNewPadListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartNewText() As String
            Get
                Return ResourceManager.GetString("StartNewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartNextItemPlayingTooltip() As String
            Get
                Return ResourceManager.GetString("StartNextItemPlayingTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartOfLoopMustBeAtLeast1SecondIntoAudioText() As String
            Get
                Return ResourceManager.GetString("StartOfLoopMustBeAtLeast1SecondIntoAudioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartPadRunningStopPadText() As String
            Get
                Return ResourceManager.GetString("StartPadRunningStopPadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartPlaybackText() As String
            Get
                Return ResourceManager.GetString("StartPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartPlayerSlioText() As String
            Get
                Return ResourceManager.GetString("StartPlayerSlioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartProcessingMediaText() As String
            Get
                Return ResourceManager.GetString("StartProcessingMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartRecordingCtrlSpaceTooltip() As String
            Get
                Return ResourceManager.GetString("StartRecordingCtrlSpaceTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartRecordingVoiceLinkTooltip() As String
            Get
                Return ResourceManager.GetString("StartRecordingVoiceLinkTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartReplicatingText() As String
            Get
                Return ResourceManager.GetString("StartReplicatingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartsequencebaseGreaterThanEndsequencebaseText() As String
            Get
                Return ResourceManager.GetString("StartsequencebaseGreaterThanEndsequencebaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartsNextItemInLogPlayingCommandCommentText() As String
            Get
                Return ResourceManager.GetString("StartsNextItemInLogPlayingCommandCommentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartStopPadCtrlRText() As String
            Get
                Return ResourceManager.GetString("StartStopPadCtrlRText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartStopText() As String
            Get
                Return ResourceManager.GetString("StartStopText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Station0CouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("Station0CouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Station0DoesNotDoesNotHaveAnywhereProFeaturesEnabledText() As String
            Get
                Return ResourceManager.GetString("Station0DoesNotDoesNotHaveAnywhereProFeaturesEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Station0DoesNotDoesNotHavePlayoutRemoteProFeaturesEnabledText() As String
            Get
                Return ResourceManager.GetString("Station0DoesNotDoesNotHavePlayoutRemoteProFeaturesEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Station0DoesNotHaveStationEnablerCodeText() As String
            Get
                Return ResourceManager.GetString("Station0DoesNotHaveStationEnablerCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Station0NotOpenedText() As String
            Get
                Return ResourceManager.GetString("Station0NotOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationColonValueText() As String
            Get
                Return ResourceManager.GetString("StationColonValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationDoesNotHaveAnEnablerCodeText() As String
            Get
                Return ResourceManager.GetString("StationDoesNotHaveAnEnablerCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationDoesNotHaveAnOnairControllerText() As String
            Get
                Return ResourceManager.GetString("StationDoesNotHaveAnOnairControllerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationDoesNotHaveQaeText() As String
            Get
                Return ResourceManager.GetString("StationDoesNotHaveQaeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationEnablerCodeNotAllowConnectionsFromMyriadAnywhereProText() As String
            Get
                Return ResourceManager.GetString("StationEnablerCodeNotAllowConnectionsFromMyriadAnywhereProText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationEnablerCodeNotAllowConnectionsFromMyriadPlayoutRemoteText() As String
            Get
                Return ResourceManager.GetString("StationEnablerCodeNotAllowConnectionsFromMyriadPlayoutRemoteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationEnablerHasExpiredText() As String
            Get
                Return ResourceManager.GetString("StationEnablerHasExpiredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationExport0NotSuitableForStationLogsText() As String
            Get
                Return ResourceManager.GetString("StationExport0NotSuitableForStationLogsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationId0Action1ReferenceColon2Text() As String
            Get
                Return ResourceManager.GetString("StationId0Action1ReferenceColon2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationIdAlreadyInUseBy1Text() As String
            Get
                Return ResourceManager.GetString("StationIdAlreadyInUseBy1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationIDDoesNotExistInThisDatabaseText() As String
            Get
                Return ResourceManager.GetString("StationIDDoesNotExistInThisDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationIDMustBeFrom0To999Text() As String
            Get
                Return ResourceManager.GetString("StationIDMustBeFrom0To999Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationIDRequiredByMyriadCloudCannotBeDeletedText() As String
            Get
                Return ResourceManager.GetString("StationIDRequiredByMyriadCloudCannotBeDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationIdUsuallySetTo1CommandCommentText() As String
            Get
                Return ResourceManager.GetString("StationIdUsuallySetTo1CommandCommentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationIDValueAlreadyExistsInThisDatabaseText() As String
            Get
                Return ResourceManager.GetString("StationIDValueAlreadyExistsInThisDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationIdValueIsInvalidText() As String
            Get
                Return ResourceManager.GetString("StationIdValueIsInvalidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationInformationMenuText() As String
            Get
                Return ResourceManager.GetString("StationInformationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationIsNotSchedulePlusEnabledText() As String
            Get
                Return ResourceManager.GetString("StationIsNotSchedulePlusEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationLogNotFoundText() As String
            Get
                Return ResourceManager.GetString("StationLogNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationLogText() As String
            Get
                Return ResourceManager.GetString("StationLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationMediaEngineNotFoundText() As String
            Get
                Return ResourceManager.GetString("StationMediaEngineNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationMenuText() As String
            Get
                Return ResourceManager.GetString("StationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationNotAvailableText() As String
            Get
                Return ResourceManager.GetString("StationNotAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationNotEnabledForScheduleProText() As String
            Get
                Return ResourceManager.GetString("StationNotEnabledForScheduleProText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationNotFound0Text() As String
            Get
                Return ResourceManager.GetString("StationNotFound0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationNotFoundByReference0Text() As String
            Get
                Return ResourceManager.GetString("StationNotFoundByReference0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationNotFoundNoOnairSystemText() As String
            Get
                Return ResourceManager.GetString("StationNotFoundNoOnairSystemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationNotRegisteredWithAnyMyriadOCPInstancesText() As String
            Get
                Return ResourceManager.GetString("StationNotRegisteredWithAnyMyriadOCPInstancesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationReferenceValueAlreadyExistsInThisDatabaseForStationValueText() As String
            Get
                Return ResourceManager.GetString("StationReferenceValueAlreadyExistsInThisDatabaseForStationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationReplicationText() As String
            Get
                Return ResourceManager.GetString("StationReplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationResearchPaneOptionsMyriadProStationsOnlyText() As String
            Get
                Return ResourceManager.GetString("StationResearchPaneOptionsMyriadProStationsOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationResearchPaneOptionsText() As String
            Get
                Return ResourceManager.GetString("StationResearchPaneOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationRulesForStationCouldNotBeReadFromRemoteStationReasonGivenWasText() As String
            Get
                Return ResourceManager.GetString("StationRulesForStationCouldNotBeReadFromRemoteStationReasonGivenWasText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationSelectBySplitExternalReferenceNotAllowedRESDoesThisText() As String
            Get
                Return ResourceManager.GetString("StationSelectBySplitExternalReferenceNotAllowedRESDoesThisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationSelectNotAllowedRESDoesThis() As String
            Get
                Return ResourceManager.GetString("StationSelectNotAllowedRESDoesThis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationSettingsCouldNotBeReadFromRemoteDatabase0Text() As String
            Get
                Return ResourceManager.GetString("StationSettingsCouldNotBeReadFromRemoteDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationSettingsMenuText() As String
            Get
                Return ResourceManager.GetString("StationSettingsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationSettingsReloadedFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("StationSettingsReloadedFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationSettingsWereNotReadFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("StationSettingsWereNotReadFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationsText() As String
            Get
                Return ResourceManager.GetString("StationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationsToOpenColonText() As String
            Get
                Return ResourceManager.GetString("StationsToOpenColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationTagLineSloganColonText() As String
            Get
                Return ResourceManager.GetString("StationTagLineSloganColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationTypeFor01NotValidForThisVersionMyriadSoCannotBeOpenedText() As String
            Get
                Return ResourceManager.GetString("StationTypeFor01NotValidForThisVersionMyriadSoCannotBeOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationValueAlreadyExistsInThisDatabaseText() As String
            Get
                Return ResourceManager.GetString("StationValueAlreadyExistsInThisDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationValueDoesNotExistInThisDatabaseText() As String
            Get
                Return ResourceManager.GetString("StationValueDoesNotExistInThisDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationValueIsNotEnabledSoCannotBeOpenedText() As String
            Get
                Return ResourceManager.GetString("StationValueIsNotEnabledSoCannotBeOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationValueSettingsChangeRefusedNoPermissionToEditDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("StationValueSettingsChangeRefusedNoPermissionToEditDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StopLogPlaybackText() As String
            Get
                Return ResourceManager.GetString("StopLogPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StopPlayerSlioText() As String
            Get
                Return ResourceManager.GetString("StopPlayerSlioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StopPreviewTooltip() As String
            Get
                Return ResourceManager.GetString("StopPreviewTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StopRecordingTooltip() As String
            Get
                Return ResourceManager.GetString("StopRecordingTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StopWaitAtEndMenuText() As String
            Get
                Return ResourceManager.GetString("StopWaitAtEndMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StreamingText() As String
            Get
                Return ResourceManager.GetString("StreamingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StreamLocationColonText() As String
            Get
                Return ResourceManager.GetString("StreamLocationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StreamOptionsColonText() As String
            Get
                Return ResourceManager.GetString("StreamOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StyleText() As String
            Get
                Return ResourceManager.GetString("StyleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SuccessfullyDeletedValueMediaItemsText() As String
            Get
                Return ResourceManager.GetString("SuccessfullyDeletedValueMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SuccessfullyDownloaded0ItemsFromRemoteDatabase1Text() As String
            Get
                Return ResourceManager.GetString("SuccessfullyDownloaded0ItemsFromRemoteDatabase1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SuggestionsToImproveArtistNamesAreEnteredTooltip() As String
            Get
                Return ResourceManager.GetString("SuggestionsToImproveArtistNamesAreEnteredTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SummaryTabShowNotesPaneText() As String
            Get
                Return ResourceManager.GetString("SummaryTabShowNotesPaneText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SummaryTabShowSongFactsPaneText() As String
            Get
                Return ResourceManager.GetString("SummaryTabShowSongFactsPaneText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SummaryTabShowSongFactsPaneThisMustAlsoBeEnabledInStationSettingsText() As String
            Get
                Return ResourceManager.GetString("SummaryTabShowSongFactsPaneThisMustAlsoBeEnabledInStationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SummaryTabShowTrafficPaneText() As String
            Get
                Return ResourceManager.GetString("SummaryTabShowTrafficPaneText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SummaryTabShowWeatherPaneText() As String
            Get
                Return ResourceManager.GetString("SummaryTabShowWeatherPaneText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SummaryTabShowWikipediaPaneTooltip() As String
            Get
                Return ResourceManager.GetString("SummaryTabShowWikipediaPaneTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SupportContractExpiredInfo1Text() As String
            Get
                Return ResourceManager.GetString("SupportContractExpiredInfo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SupportContractExpiredInfo2Text() As String
            Get
                Return ResourceManager.GetString("SupportContractExpiredInfo2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SupportContractExpiredInfo3Text() As String
            Get
                Return ResourceManager.GetString("SupportContractExpiredInfo3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SureYouWantToDeleteItemValuePromptText() As String
            Get
                Return ResourceManager.GetString("SureYouWantToDeleteItemValuePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SwapArtistAndDescriptionText() As String
            Get
                Return ResourceManager.GetString("SwapArtistAndDescriptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SwapMenuText() As String
            Get
                Return ResourceManager.GetString("SwapMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SwapSingleItemCtrlWText() As String
            Get
                Return ResourceManager.GetString("SwapSingleItemCtrlWText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SwapsPositionLastCutItemCurrentlyHighlitItemText() As String
            Get
                Return ResourceManager.GetString("SwapsPositionLastCutItemCurrentlyHighlitItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SwapTitleAndArtistText() As String
            Get
                Return ResourceManager.GetString("SwapTitleAndArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SweepDepthColonText() As String
            Get
                Return ResourceManager.GetString("SweepDepthColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SweeperColonText() As String
            Get
                Return ResourceManager.GetString("SweeperColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SweepOverIntroNextItemMenuText() As String
            Get
                Return ResourceManager.GetString("SweepOverIntroNextItemMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SyncCompleteText() As String
            Get
                Return ResourceManager.GetString("SyncCompleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SynchonisingLocalRemoteMediawallsText() As String
            Get
                Return ResourceManager.GetString("SynchonisingLocalRemoteMediawallsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SyncingScheduledLogFromToText() As String
            Get
                Return ResourceManager.GetString("SyncingScheduledLogFromToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SyncLogText() As String
            Get
                Return ResourceManager.GetString("SyncLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TabShowCustomTab1Text() As String
            Get
                Return ResourceManager.GetString("TabShowCustomTab1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TabShowLiveReadScriptsTabText() As String
            Get
                Return ResourceManager.GetString("TabShowLiveReadScriptsTabText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TabShowNotesTabText() As String
            Get
                Return ResourceManager.GetString("TabShowNotesTabText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TabShowSongFactsTabText() As String
            Get
                Return ResourceManager.GetString("TabShowSongFactsTabText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TabShowTrafficTabText() As String
            Get
                Return ResourceManager.GetString("TabShowTrafficTabText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TabShowWeatherTabText() As String
            Get
                Return ResourceManager.GetString("TabShowWeatherTabText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TabShowWikipediaTabText() As String
            Get
                Return ResourceManager.GetString("TabShowWikipediaTabText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TabText() As String
            Get
                Return ResourceManager.GetString("TabText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TagColonText() As String
            Get
                Return ResourceManager.GetString("TagColonText", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
