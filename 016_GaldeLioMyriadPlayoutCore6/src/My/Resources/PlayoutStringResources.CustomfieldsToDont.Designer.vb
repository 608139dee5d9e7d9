Namespace My.Resources
    
    Partial Public Class PlayoutStringResources
        
        Public Shared ReadOnly Property CustomfieldsCannotBeSetToNullText() As String
            Get
                Return ResourceManager.GetString("CustomfieldsCannotBeSetToNullText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CustomGainBeingAppliedText() As String
            Get
                Return ResourceManager.GetString("CustomGainBeingAppliedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CustomisePersonalPreferencesMenuText() As String
            Get
                Return ResourceManager.GetString("CustomisePersonalPreferencesMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CustomisePersonalPreferencesText() As String
            Get
                Return ResourceManager.GetString("CustomisePersonalPreferencesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Cut0ItemsToClipboardText() As String
            Get
                Return ResourceManager.GetString("Cut0ItemsToClipboardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CutItemSCtrlXText() As String
            Get
                Return ResourceManager.GetString("CutItemSCtrlXText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CutMenuText() As String
            Get
                Return ResourceManager.GetString("CutMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CutsCurrentlySelectedItemSOntoMyriadClipboardText() As String
            Get
                Return ResourceManager.GetString("CutsCurrentlySelectedItemSOntoMyriadClipboardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CutSelectionToSmoothEditClipAreaTooltip() As String
            Get
                Return ResourceManager.GetString("CutSelectionToSmoothEditClipAreaTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CuttingEllipsisText() As String
            Get
                Return ResourceManager.GetString("CuttingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DalekText() As String
            Get
                Return ResourceManager.GetString("DalekText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Dashboard0ForItem1Text() As String
            Get
                Return ResourceManager.GetString("Dashboard0ForItem1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DashboardDisplayPreferencesColonText() As String
            Get
                Return ResourceManager.GetString("DashboardDisplayPreferencesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DashboardItemColonText() As String
            Get
                Return ResourceManager.GetString("DashboardItemColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DashboardText() As String
            Get
                Return ResourceManager.GetString("DashboardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Database0NotValidMyriadPlayoutV4DatabaseSoCannotBeImportedFromText() As String
            Get
                Return ResourceManager.GetString("Database0NotValidMyriadPlayoutV4DatabaseSoCannotBeImportedFromText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DatabaseConnectionCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("DatabaseConnectionCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DatabaseFileStatisticsMenuText() As String
            Get
                Return ResourceManager.GetString("DatabaseFileStatisticsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DatabaseHasBeenConfiguredByMyriadScheduleToOnlyWorkWith3RdPartyPlayoutSystemsText() As String
            Get
                Return ResourceManager.GetString("DatabaseHasBeenConfiguredByMyriadScheduleToOnlyWorkWith3RdPartyPlayoutSystemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DatabaseInfoColonText() As String
            Get
                Return ResourceManager.GetString("DatabaseInfoColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DatabaseSelectionText() As String
            Get
                Return ResourceManager.GetString("DatabaseSelectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DatabaseSettingsMenuText() As String
            Get
                Return ResourceManager.GetString("DatabaseSettingsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DatabaseStatusText() As String
            Get
                Return ResourceManager.GetString("DatabaseStatusText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DateRangesText() As String
            Get
                Return ResourceManager.GetString("DateRangesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DbDecibelsParenthesesText() As String
            Get
                Return ResourceManager.GetString("DbDecibelsParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DecompressingOpusEllipsisText() As String
            Get
                Return ResourceManager.GetString("DecompressingOpusEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DecompressingOpusText() As String
            Get
                Return ResourceManager.GetString("DecompressingOpusText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DelayedPlayerCloseEjectButtonsMustBeHeldDownForShortWhileText() As String
            Get
                Return ResourceManager.GetString("DelayedPlayerCloseEjectButtonsMustBeHeldDownForShortWhileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DelayingEllipsisText() As String
            Get
                Return ResourceManager.GetString("DelayingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DelayLevelColonText() As String
            Get
                Return ResourceManager.GetString("DelayLevelColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DelayRepeatLevelColonText() As String
            Get
                Return ResourceManager.GetString("DelayRepeatLevelColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DelayTimeColonText() As String
            Get
                Return ResourceManager.GetString("DelayTimeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteAfterColonText() As String
            Get
                Return ResourceManager.GetString("DeleteAfterColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteAllExistingNotesText() As String
            Get
                Return ResourceManager.GetString("DeleteAllExistingNotesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteAllUnusedArtistSText() As String
            Get
                Return ResourceManager.GetString("DeleteAllUnusedArtistSText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteAllUnusedTitleSText() As String
            Get
                Return ResourceManager.GetString("DeleteAllUnusedTitleSText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteAllVoiceTracksPromptText() As String
            Get
                Return ResourceManager.GetString("DeleteAllVoiceTracksPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteArtistGroupText() As String
            Get
                Return ResourceManager.GetString("DeleteArtistGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteArtistSText() As String
            Get
                Return ResourceManager.GetString("DeleteArtistSText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteBulletinValueRejectedNoEditPermissionText() As String
            Get
                Return ResourceManager.GetString("DeleteBulletinValueRejectedNoEditPermissionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteDateCannotBeBeforeEndDateText() As String
            Get
                Return ResourceManager.GetString("DeleteDateCannotBeBeforeEndDateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteDateCannotBeBeforeStartDateText() As String
            Get
                Return ResourceManager.GetString("DeleteDateCannotBeBeforeStartDateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteDateColonText() As String
            Get
                Return ResourceManager.GetString("DeleteDateColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteDateText() As String
            Get
                Return ResourceManager.GetString("DeleteDateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletedAtItemValueText() As String
            Get
                Return ResourceManager.GetString("DeletedAtItemValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletedHoursFromLogValueToValueSuccessText() As String
            Get
                Return ResourceManager.GetString("DeletedHoursFromLogValueToValueSuccessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletedLocalDirectoryUser0Text() As String
            Get
                Return ResourceManager.GetString("DeletedLocalDirectoryUser0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletedMediaItem0FromRemoteMediawallText() As String
            Get
                Return ResourceManager.GetString("DeletedMediaItem0FromRemoteMediawallText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletedMediaItemFromLocalMediawallText() As String
            Get
                Return ResourceManager.GetString("DeletedMediaItemFromLocalMediawallText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletedRemoteDirectoryUser0Text() As String
            Get
                Return ResourceManager.GetString("DeletedRemoteDirectoryUser0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletedStationExportText() As String
            Get
                Return ResourceManager.GetString("DeletedStationExportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletedStationValueText() As String
            Get
                Return ResourceManager.GetString("DeletedStationValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletedValuePresetValueText() As String
            Get
                Return ResourceManager.GetString("DeletedValuePresetValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteItemFromLogMenuText() As String
            Get
                Return ResourceManager.GetString("DeleteItemFromLogMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteItemMenuText() As String
            Get
                Return ResourceManager.GetString("DeleteItemMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteItemTitleText() As String
            Get
                Return ResourceManager.GetString("DeleteItemTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteMediaItemValueFailedText() As String
            Get
                Return ResourceManager.GetString("DeleteMediaItemValueFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("DeleteMediaItemValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteMenuText() As String
            Get
                Return ResourceManager.GetString("DeleteMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletePacketText() As String
            Get
                Return ResourceManager.GetString("DeletePacketText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletePlaylistText() As String
            Get
                Return ResourceManager.GetString("DeletePlaylistText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteSelectedArtistGroupText() As String
            Get
                Return ResourceManager.GetString("DeleteSelectedArtistGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteSelectedArtistSAsLongAsTheyAreNoLongerInUsedOnAnyMediaItemsText() As String
            Get
                Return ResourceManager.GetString("DeleteSelectedArtistSAsLongAsTheyAreNoLongerInUsedOnAnyMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteSelectedItemText() As String
            Get
                Return ResourceManager.GetString("DeleteSelectedItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteSelectedItemTitlegroupText() As String
            Get
                Return ResourceManager.GetString("DeleteSelectedItemTitlegroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteSelectedMediaItemsText() As String
            Get
                Return ResourceManager.GetString("DeleteSelectedMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteSelectedMediaPacketText() As String
            Get
                Return ResourceManager.GetString("DeleteSelectedMediaPacketText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteStagedFileValueFailedText() As String
            Get
                Return ResourceManager.GetString("DeleteStagedFileValueFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteStagedFileValueText() As String
            Get
                Return ResourceManager.GetString("DeleteStagedFileValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteStoryValueRejectedNoEditPermissionText() As String
            Get
                Return ResourceManager.GetString("DeleteStoryValueRejectedNoEditPermissionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteThePresetValuePromptText() As String
            Get
                Return ResourceManager.GetString("DeleteThePresetValuePromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteTheSelectedMediaPacketText() As String
            Get
                Return ResourceManager.GetString("DeleteTheSelectedMediaPacketText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteTheSelectionTooltip() As String
            Get
                Return ResourceManager.GetString("DeleteTheSelectionTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteThisEntireHourFromLogMenuText() As String
            Get
                Return ResourceManager.GetString("DeleteThisEntireHourFromLogMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteThisPresetTextTooltip() As String
            Get
                Return ResourceManager.GetString("DeleteThisPresetTextTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteThisSetText() As String
            Get
                Return ResourceManager.GetString("DeleteThisSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Deleting0Text() As String
            Get
                Return ResourceManager.GetString("Deleting0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingArtistsText() As String
            Get
                Return ResourceManager.GetString("DeletingArtistsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingClockAssignmentSetValueText() As String
            Get
                Return ResourceManager.GetString("DeletingClockAssignmentSetValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingClockValueText() As String
            Get
                Return ResourceManager.GetString("DeletingClockValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingContactValueText() As String
            Get
                Return ResourceManager.GetString("DeletingContactValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingEllipsisText() As String
            Get
                Return ResourceManager.GetString("DeletingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingExistingMediaItemValueInMediaIdValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("DeletingExistingMediaItemValueInMediaIdValueEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingExpiredMediaItemsText() As String
            Get
                Return ResourceManager.GetString("DeletingExpiredMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingItemTitlesText() As String
            Get
                Return ResourceManager.GetString("DeletingItemTitlesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingLogItemText() As String
            Get
                Return ResourceManager.GetString("DeletingLogItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingMediaPacket0Text() As String
            Get
                Return ResourceManager.GetString("DeletingMediaPacket0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingOldFile0Text() As String
            Get
                Return ResourceManager.GetString("DeletingOldFile0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingOldFileValueErrorText() As String
            Get
                Return ResourceManager.GetString("DeletingOldFileValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingPlaylistText() As String
            Get
                Return ResourceManager.GetString("DeletingPlaylistText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingPresetFile0Text() As String
            Get
                Return ResourceManager.GetString("DeletingPresetFile0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingSilenceEllipsisText() As String
            Get
                Return ResourceManager.GetString("DeletingSilenceEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingStationRulesValueText() As String
            Get
                Return ResourceManager.GetString("DeletingStationRulesValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingStoryReferenceValueText() As String
            Get
                Return ResourceManager.GetString("DeletingStoryReferenceValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingTheFileTemplateValueErrorText() As String
            Get
                Return ResourceManager.GetString("DeletingTheFileTemplateValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingTheFileText() As String
            Get
                Return ResourceManager.GetString("DeletingTheFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DestinationStationsColonText() As String
            Get
                Return ResourceManager.GetString("DestinationStationsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DetailsOnlyText() As String
            Get
                Return ResourceManager.GetString("DetailsOnlyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DetectBestGainBasedOnMediaRangeTooltip() As String
            Get
                Return ResourceManager.GetString("DetectBestGainBasedOnMediaRangeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DetectedArtistMightBe2OrMoreJoinedInfo1Text() As String
            Get
                Return ResourceManager.GetString("DetectedArtistMightBe2OrMoreJoinedInfo1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DetectedArtistMightBe2OrMoreJoinedInfo2Text() As String
            Get
                Return ResourceManager.GetString("DetectedArtistMightBe2OrMoreJoinedInfo2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DetectedArtistMightBe2OrMoreJoinedInfo3Text() As String
            Get
                Return ResourceManager.GetString("DetectedArtistMightBe2OrMoreJoinedInfo3Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DetectedArtistMightBe2OrMoreJoinedInfo4Text() As String
            Get
                Return ResourceManager.GetString("DetectedArtistMightBe2OrMoreJoinedInfo4Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DidNotSignInWithOTPRefusedListingOfStationInfoText() As String
            Get
                Return ResourceManager.GetString("DidNotSignInWithOTPRefusedListingOfStationInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisabledDueToSelectionOnMoreTabWatermarkText() As String
            Get
                Return ResourceManager.GetString("DisabledDueToSelectionOnMoreTabWatermarkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisabledPlayerCloseEjectButtonsAreDisabledText() As String
            Get
                Return ResourceManager.GetString("DisabledPlayerCloseEjectButtonsAreDisabledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DiscrepanciesText() As String
            Get
                Return ResourceManager.GetString("DiscrepanciesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DismissSupportExpiryNotificationForValueDaysText() As String
            Get
                Return ResourceManager.GetString("DismissSupportExpiryNotificationForValueDaysText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DismissSupportExpiryNotificationIndefinitelyText() As String
            Get
                Return ResourceManager.GetString("DismissSupportExpiryNotificationIndefinitelyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DismissThisWarningText() As String
            Get
                Return ResourceManager.GetString("DismissThisWarningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayAllRemoteStationAttributesText() As String
            Get
                Return ResourceManager.GetString("DisplayAllRemoteStationAttributesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayArtistHistoryText() As String
            Get
                Return ResourceManager.GetString("DisplayArtistHistoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayAttributeHistoryText() As String
            Get
                Return ResourceManager.GetString("DisplayAttributeHistoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayAvailableCommandProcessorMacroCommandsText() As String
            Get
                Return ResourceManager.GetString("DisplayAvailableCommandProcessorMacroCommandsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayAvailableCommandsText() As String
            Get
                Return ResourceManager.GetString("DisplayAvailableCommandsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayBrLoginOnlyText() As String
            Get
                Return ResourceManager.GetString("DisplayBrLoginOnlyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayInformationAboutDownloadServiceText() As String
            Get
                Return ResourceManager.GetString("DisplayInformationAboutDownloadServiceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayInformationAboutSelectedItemIncludingItsPlaceInScheduledLogForCurrentlyOpenStationText() As String
            Get
                Return ResourceManager.GetString("DisplayInformationAboutSelectedItemIncludingItsPlaceInScheduledLogForCurrentlyOpenStatio" &
                        "nText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingDatabaseFileInformationReportErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingDatabaseFileInformationReportErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingDatabaseStationInformationReportErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingDatabaseStationInformationReportErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingDatabaseStatisticsReportErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingDatabaseStatisticsReportErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingSaveAsDialogToExportMediaFileToErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingSaveAsDialogToExportMediaFileToErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingSaveAsDialogToExportTransportFileToErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingSaveAsDialogToExportTransportFileToErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingSaveAsDialogWindowToDetermineLocationToExportMixdownFileToText() As String
            Get
                Return ResourceManager.GetString("DisplayingSaveAsDialogWindowToDetermineLocationToExportMixdownFileToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingSaveAsDialogWindowToDetermineLocationToMixItemsToText() As String
            Get
                Return ResourceManager.GetString("DisplayingSaveAsDialogWindowToDetermineLocationToMixItemsToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingSaveAsDialogWindowToDetermineLocationToSaveHourToText() As String
            Get
                Return ResourceManager.GetString("DisplayingSaveAsDialogWindowToDetermineLocationToSaveHourToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingSaveAsDialogWindowToDetermineLocationToSavePadToText() As String
            Get
                Return ResourceManager.GetString("DisplayingSaveAsDialogWindowToDetermineLocationToSavePadToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingSoftwareLocationReportErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingSoftwareLocationReportErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingTheMediaUsedByErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheMediaUsedByErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingTheScheduleDiscrepancyReportErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheScheduleDiscrepancyReportErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingTheScheduledMediaItemReportErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheScheduledMediaItemReportErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayItemInformationCtrlKTooltip() As String
            Get
                Return ResourceManager.GetString("DisplayItemInformationCtrlKTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayItemInformationMenuText() As String
            Get
                Return ResourceManager.GetString("DisplayItemInformationMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayLayoutPreferencesColonText() As String
            Get
                Return ResourceManager.GetString("DisplayLayoutPreferencesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayMediaItemAlbumInformationText() As String
            Get
                Return ResourceManager.GetString("DisplayMediaItemAlbumInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayMediaItemHistoryText() As String
            Get
                Return ResourceManager.GetString("DisplayMediaItemHistoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayMediaItemImagesText() As String
            Get
                Return ResourceManager.GetString("DisplayMediaItemImagesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayMediaItemInfoWindowMenuText() As String
            Get
                Return ResourceManager.GetString("DisplayMediaItemInfoWindowMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayMediaPreviewText() As String
            Get
                Return ResourceManager.GetString("DisplayMediaPreviewText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayModeText() As String
            Get
                Return ResourceManager.GetString("DisplayModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplaysAnEstimatedPlayPatternBasedOnWhichHoursCategoryWasUsedInDuringPreviousWeekText() As String
            Get
                Return ResourceManager.GetString("DisplaysAnEstimatedPlayPatternBasedOnWhichHoursCategoryWasUsedInDuringPreviousWeekText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplaysCategoryAnalysisWindowText() As String
            Get
                Return ResourceManager.GetString("DisplaysCategoryAnalysisWindowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplaysCategoryHistoryWindowText() As String
            Get
                Return ResourceManager.GetString("DisplaysCategoryHistoryWindowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplaysDetailedInformationForCurrentlyHighlitItemTooltip() As String
            Get
                Return ResourceManager.GetString("DisplaysDetailedInformationForCurrentlyHighlitItemTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplaySearchTabText() As String
            Get
                Return ResourceManager.GetString("DisplaySearchTabText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplaySearchText() As String
            Get
                Return ResourceManager.GetString("DisplaySearchText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplaysListPotentialReplacementsForThisItemText() As String
            Get
                Return ResourceManager.GetString("DisplaysListPotentialReplacementsForThisItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplaysLogUsingAnAdvancedDisplaySuitableForProgrammeManagementText() As String
            Get
                Return ResourceManager.GetString("DisplaysLogUsingAnAdvancedDisplaySuitableForProgrammeManagementText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplaySmartInfoWindowMenuText() As String
            Get
                Return ResourceManager.GetString("DisplaySmartInfoWindowMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayText() As String
            Get
                Return ResourceManager.GetString("DisplayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayThisItemsInformationText() As String
            Get
                Return ResourceManager.GetString("DisplayThisItemsInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayTitleAsColonText() As String
            Get
                Return ResourceManager.GetString("DisplayTitleAsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayUsingCategoryColoursText() As String
            Get
                Return ResourceManager.GetString("DisplayUsingCategoryColoursText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayUsingItemTypeColoursText() As String
            Get
                Return ResourceManager.GetString("DisplayUsingItemTypeColoursText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DivertColonText() As String
            Get
                Return ResourceManager.GetString("DivertColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoesNotHaveAnItemBoundToText() As String
            Get
                Return ResourceManager.GetString("DoesNotHaveAnItemBoundToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoesNotHaveItemFollowAttributesText() As String
            Get
                Return ResourceManager.GetString("DoesNotHaveItemFollowAttributesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoesNotHaveThrowDepthText() As String
            Get
                Return ResourceManager.GetString("DoesNotHaveThrowDepthText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoNotAllowToBeTimeStretchedText() As String
            Get
                Return ResourceManager.GetString("DoNotAllowToBeTimeStretchedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoNotHavePermissionsToDeleteContactsText() As String
            Get
                Return ResourceManager.GetString("DoNotHavePermissionsToDeleteContactsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoNotHaveTheCorrectPermissionsToAccessThisStationText() As String
            Get
                Return ResourceManager.GetString("DoNotHaveTheCorrectPermissionsToAccessThisStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoNotSaveThisRecordingTooltip() As String
            Get
                Return ResourceManager.GetString("DoNotSaveThisRecordingTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHaveCorrectPermissionsConfigureOTPInfoErrorText() As String
            Get
                Return ResourceManager.GetString("DontHaveCorrectPermissionsConfigureOTPInfoErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHaveCorrectPermissionsEditStationAttributesText() As String
            Get
                Return ResourceManager.GetString("DontHaveCorrectPermissionsEditStationAttributesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHaveCorrectPermissionsToEditAppOrDatabaseSettingsCannotRunHousekeepingText() As String
            Get
                Return ResourceManager.GetString("DontHaveCorrectPermissionsToEditAppOrDatabaseSettingsCannotRunHousekeepingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHaveCorrectPermissionsToEditAppOrDatabaseSettingsCannotSeeCurrentStorageUsageText() As String
            Get
                Return ResourceManager.GetString("DontHaveCorrectPermissionsToEditAppOrDatabaseSettingsCannotSeeCurrentStorageUsageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHaveCorrectPermissionsToEditAppOrDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("DontHaveCorrectPermissionsToEditAppOrDatabaseSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHaveCorrectPermissionsToEditDatabaseSettingsCannotDeleteAStationText() As String
            Get
                Return ResourceManager.GetString("DontHaveCorrectPermissionsToEditDatabaseSettingsCannotDeleteAStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHaveCorrectPermissionsToEditDatabaseSettingsCannotEditTheAISystemPromptsText() As String
            Get
                Return ResourceManager.GetString("DontHaveCorrectPermissionsToEditDatabaseSettingsCannotEditTheAISystemPromptsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHaveCorrectPermissionsToEditDatabaseSettingsSoCannotEditAIVoiceLinkPhrasesText() As String
            Get
                Return ResourceManager.GetString("DontHaveCorrectPermissionsToEditDatabaseSettingsSoCannotEditAIVoiceLinkPhrasesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHaveCorrectPermissionsToEditDatabaseSettingsSoCannotEditAIVoiceLinkReplacementWordsText() As String
            Get
                Return ResourceManager.GetString("DontHaveCorrectPermissionsToEditDatabaseSettingsSoCannotEditAIVoiceLinkReplacementWordsText" &
                        "", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHaveCorrectPermissionsToEditStationAttributesText() As String
            Get
                Return ResourceManager.GetString("DontHaveCorrectPermissionsToEditStationAttributesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHaveCorrectPermissionsToEditUsersRemotelyText() As String
            Get
                Return ResourceManager.GetString("DontHaveCorrectPermissionsToEditUsersRemotelyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHavePermissionsToEditMediaItemSchedulingInfoCannotChangeCategoryText() As String
            Get
                Return ResourceManager.GetString("DontHavePermissionsToEditMediaItemSchedulingInfoCannotChangeCategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHavePermissionsToEditMediaItemSchedulingInfoCannotReadDeckShiftInfoText() As String
            Get
                Return ResourceManager.GetString("DontHavePermissionsToEditMediaItemSchedulingInfoCannotReadDeckShiftInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DontHavePermissionsToEditMediaItemsSchedulingInfoCannotChangeAutomaticDeckKicksShufflesText() As String
            Get
                Return ResourceManager.GetString("DontHavePermissionsToEditMediaItemsSchedulingInfoCannotChangeAutomaticDeckKicksShufflesT" &
                        "ext", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
