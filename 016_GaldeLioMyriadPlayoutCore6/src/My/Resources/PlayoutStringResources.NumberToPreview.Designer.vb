Namespace My.Resources
    
    Partial Public Class PlayoutStringResources
        
        Public Shared ReadOnly Property NumberColsColonText() As String
            Get
                Return ResourceManager.GetString("NumberColsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberConnectionsColonText() As String
            Get
                Return ResourceManager.GetString("NumberConnectionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberItemsColon0Text() As String
            Get
                Return ResourceManager.GetString("NumberItemsColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberItemsInThisPacketTooltip() As String
            Get
                Return ResourceManager.GetString("NumberItemsInThisPacketTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberLinesColonText() As String
            Get
                Return ResourceManager.GetString("NumberLinesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberOfColumnsColonText() As String
            Get
                Return ResourceManager.GetString("NumberOfColumnsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberOfRowsColonText() As String
            Get
                Return ResourceManager.GetString("NumberOfRowsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberSecondsToHearFirstItemColonText() As String
            Get
                Return ResourceManager.GetString("NumberSecondsToHearFirstItemColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberSecondsToShowBeforeAfterSegueColonText() As String
            Get
                Return ResourceManager.GetString("NumberSecondsToShowBeforeAfterSegueColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberShowsHowManyTimesThisItemHasScheduledInThatHourText() As String
            Get
                Return ResourceManager.GetString("NumberShowsHowManyTimesThisItemHasScheduledInThatHourText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OcpBrEncoderConnectionSettingsBulletText() As String
            Get
                Return ResourceManager.GetString("OcpBrEncoderConnectionSettingsBulletText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OCPLocationForThisStationCouldNotBeFoundInTheDatabaseText() As String
            Get
                Return ResourceManager.GetString("OCPLocationForThisStationCouldNotBeFoundInTheDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OfColonText() As String
            Get
                Return ResourceManager.GetString("OfColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OffAirText() As String
            Get
                Return ResourceManager.GetString("OffAirText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OffDisplaySlioText() As String
            Get
                Return ResourceManager.GetString("OffDisplaySlioText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OkLastChanceDontGoRunningToYourEngineerOrGaldeLioIfYouGetThisWrongAbsolutelyPositiveThatYouWantToDeleteText() As String
            Get
                Return ResourceManager.GetString("OkLastChanceDontGoRunningToYourEngineerOrGaldeLioIfYouGetThisWrongAbsolut" &
                        "elyPositiveThatYouWantToDeleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OkToSaveNowQuestionText() As String
            Get
                Return ResourceManager.GetString("OkToSaveNowQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnAirControllerSlioNumberStatusColonText() As String
            Get
                Return ResourceManager.GetString("OnAirControllerSlioNumberStatusColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnAirControlStatusText() As String
            Get
                Return ResourceManager.GetString("OnAirControlStatusText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnAirControlText() As String
            Get
                Return ResourceManager.GetString("OnAirControlText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnAirSlioMappingsColonText() As String
            Get
                Return ResourceManager.GetString("OnAirSlioMappingsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnDisplaySlioText() As String
            Get
                Return ResourceManager.GetString("OnDisplaySlioText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OneItemWasAddedToCurrentFavouritesSetText() As String
            Get
                Return ResourceManager.GetString("OneItemWasAddedToCurrentFavouritesSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OneLogItemText() As String
            Get
                Return ResourceManager.GetString("OneLogItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OneMediaItemWasUpdatedText() As String
            Get
                Return ResourceManager.GetString("OneMediaItemWasUpdatedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OneOfSelectedMediaItemsNotAnAudioMediaItemText() As String
            Get
                Return ResourceManager.GetString("OneOfSelectedMediaItemsNotAnAudioMediaItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyAllowMediaItemDroppedIntoPlayerIfPlayerNotPlayingText() As String
            Get
                Return ResourceManager.GetString("OnlyAllowMediaItemDroppedIntoPlayerIfPlayerNotPlayingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyAllowMediaItemToBeClosedIfNotPlayingText() As String
            Get
                Return ResourceManager.GetString("OnlyAllowMediaItemToBeClosedIfNotPlayingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyAllowMyriadToBeClosedUserLoggedInText() As String
            Get
                Return ResourceManager.GetString("OnlyAllowMyriadToBeClosedUserLoggedInText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyShowValidItemsText() As String
            Get
                Return ResourceManager.GetString("OnlyShowValidItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyUseHooksItemsIfSetText() As String
            Get
                Return ResourceManager.GetString("OnlyUseHooksItemsIfSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenAnAdditionalLogWindowMyriadScheduleProText() As String
            Get
                Return ResourceManager.GetString("OpenAnAdditionalLogWindowMyriadScheduleProText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenapiUrlColonText() As String
            Get
                Return ResourceManager.GetString("OpenapiUrlColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenBlueskyText() As String
            Get
                Return ResourceManager.GetString("OpenBlueskyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenForFullEditingText() As String
            Get
                Return ResourceManager.GetString("OpenForFullEditingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningCommandProcessorSerialPortBecauseComPortSpecifiedCannotBeFoundText() As String
            Get
                Return ResourceManager.GetString("OpeningCommandProcessorSerialPortBecauseComPortSpecifiedCannotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningCommandProcessorSerialPortBecauseConfigurationNotValidText() As String
            Get
                Return ResourceManager.GetString("OpeningCommandProcessorSerialPortBecauseConfigurationNotValidText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningCommandProcessorSerialPortBecauseConnectionAlreadyInUseByAnotherApplicationText() As String
            Get
                Return ResourceManager.GetString("OpeningCommandProcessorSerialPortBecauseConnectionAlreadyInUseByAnotherApplicatio" &
                        "nText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningCommandProcessorSerialPortText() As String
            Get
                Return ResourceManager.GetString("OpeningCommandProcessorSerialPortText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningConnectionToConfigured0MixerDeviceText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToConfigured0MixerDeviceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningConnectionToMyriadDatabaseToResetAutofadePlayMarkersText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToMyriadDatabaseToResetAutofadePlayMarkersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningConnectionToMyriadDatabaseToResetPlayMarkersText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToMyriadDatabaseToResetPlayMarkersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("OpeningDatabaseColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningMediaEditorWindowErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningMediaEditorWindowErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningRecycleFolderValueText() As String
            Get
                Return ResourceManager.GetString("OpeningRecycleFolderValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningRemoteDatabaseEllipsisText() As String
            Get
                Return ResourceManager.GetString("OpeningRemoteDatabaseEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningSilenceNotificationUrl0Text() As String
            Get
                Return ResourceManager.GetString("OpeningSilenceNotificationUrl0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningStationId0BecauseYourLicenseAllowsMaximumStationsToBeOpenedText() As String
            Get
                Return ResourceManager.GetString("OpeningStationId0BecauseYourLicenseAllowsMaximumStationsToBeOpenedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningTheDirectoryDatabaseText() As String
            Get
                Return ResourceManager.GetString("OpeningTheDirectoryDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningWebsiteToShowInformationText() As String
            Get
                Return ResourceManager.GetString("OpeningWebsiteToShowInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenItemOnMusicBrainzWebsiteTooltip() As String
            Get
                Return ResourceManager.GetString("OpenItemOnMusicBrainzWebsiteTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenLayout0Text() As String
            Get
                Return ResourceManager.GetString("OpenLayout0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenLogDisplayWindowText() As String
            Get
                Return ResourceManager.GetString("OpenLogDisplayWindowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenMediaImportWizardMenuText() As String
            Get
                Return ResourceManager.GetString("OpenMediaImportWizardMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenMediaItemRecycleBinMenuText() As String
            Get
                Return ResourceManager.GetString("OpenMediaItemRecycleBinMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenMediaUpdateInformationWizardText() As String
            Get
                Return ResourceManager.GetString("OpenMediaUpdateInformationWizardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenMyriadAutoplayerPlaylistMenuText() As String
            Get
                Return ResourceManager.GetString("OpenMyriadAutoplayerPlaylistMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenPlayoutStationsInformationColonText() As String
            Get
                Return ResourceManager.GetString("OpenPlayoutStationsInformationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenRemoteStationFailedValueErrorText() As String
            Get
                Return ResourceManager.GetString("OpenRemoteStationFailedValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenSegueeditorWhenDoubleClickingAnItemText() As String
            Get
                Return ResourceManager.GetString("OpenSegueeditorWhenDoubleClickingAnItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpensLogAnalysisForSelectedHourText() As String
            Get
                Return ResourceManager.GetString("OpensLogAnalysisForSelectedHourText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenSplitStationsInformationColonText() As String
            Get
                Return ResourceManager.GetString("OpenSplitStationsInformationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpensPopupSegueEditorWindowText() As String
            Get
                Return ResourceManager.GetString("OpensPopupSegueEditorWindowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenStationInformationColonText() As String
            Get
                Return ResourceManager.GetString("OpenStationInformationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenStationMenuText() As String
            Get
                Return ResourceManager.GetString("OpenStationMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenUdpPortToAllowVgpoSignalsForFavouritesLogControlTurnThisOffUsingBrHardwareServiceText() As String
            Get
                Return ResourceManager.GetString("OpenUdpPortToAllowVgpoSignalsForFavouritesLogControlTurnThisOffUsingBrHardwareSe" &
                        "rviceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenUpdateMediaInformationWizardMenuText() As String
            Get
                Return ResourceManager.GetString("OpenUpdateMediaInformationWizardMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenWikipediaPageTooltip() As String
            Get
                Return ResourceManager.GetString("OpenWikipediaPageTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OptionalCommandLineOptionsColonText() As String
            Get
                Return ResourceManager.GetString("OptionalCommandLineOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OriginalAudioLevelColonText() As String
            Get
                Return ResourceManager.GetString("OriginalAudioLevelColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OriginalExtensionText() As String
            Get
                Return ResourceManager.GetString("OriginalExtensionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OriginalFileColonText() As String
            Get
                Return ResourceManager.GetString("OriginalFileColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OriginalLengthColonText() As String
            Get
                Return ResourceManager.GetString("OriginalLengthColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OriginalLocationText() As String
            Get
                Return ResourceManager.GetString("OriginalLocationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OtherDetailsColonText() As String
            Get
                Return ResourceManager.GetString("OtherDetailsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OtherDisplayOptionsColonText() As String
            Get
                Return ResourceManager.GetString("OtherDisplayOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OtherFieldsColonText() As String
            Get
                Return ResourceManager.GetString("OtherFieldsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OtherRemoteConnectionsColonText() As String
            Get
                Return ResourceManager.GetString("OtherRemoteConnectionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OtherReportsText() As String
            Get
                Return ResourceManager.GetString("OtherReportsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OtherTabCaptionText() As String
            Get
                Return ResourceManager.GetString("OtherTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutCueColonText() As String
            Get
                Return ResourceManager.GetString("OutCueColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverColonText() As String
            Get
                Return ResourceManager.GetString("OverColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverrunningText() As String
            Get
                Return ResourceManager.GetString("OverrunningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverUnderunColonText() As String
            Get
                Return ResourceManager.GetString("OverUnderunColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverwriteExistingItemText() As String
            Get
                Return ResourceManager.GetString("OverwriteExistingItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverwriteValuePromptText() As String
            Get
                Return ResourceManager.GetString("OverwriteValuePromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Packet0HasUnsavedChangesDoYouWantToSaveThemNowQuestionText() As String
            Get
                Return ResourceManager.GetString("Packet0HasUnsavedChangesDoYouWantToSaveThemNowQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PacketDetailsColonText() As String
            Get
                Return ResourceManager.GetString("PacketDetailsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PacketItemsColonText() As String
            Get
                Return ResourceManager.GetString("PacketItemsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PacketNameColonText() As String
            Get
                Return ResourceManager.GetString("PacketNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PacketsText() As String
            Get
                Return ResourceManager.GetString("PacketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PacketWithBracketsText() As String
            Get
                Return ResourceManager.GetString("PacketWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PadCouldNotBeSentToLogStationIdMeStationIdAsCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("PadCouldNotBeSentToLogStationIdMeStationIdAsCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PadListHasBeenExportedAsTransportFilesInto011DoYouWantToSeeInExplorerQuestionText() As String
            Get
                Return ResourceManager.GetString("PadListHasBeenExportedAsTransportFilesInto011DoYouWantToSeeInExplorerQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PadListMixdownText() As String
            Get
                Return ResourceManager.GetString("PadListMixdownText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PadMixdown0ItemsText() As String
            Get
                Return ResourceManager.GetString("PadMixdown0ItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PadPlaylistsText() As String
            Get
                Return ResourceManager.GetString("PadPlaylistsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PadText() As String
            Get
                Return ResourceManager.GetString("PadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PastedAudioLevelColonText() As String
            Get
                Return ResourceManager.GetString("PastedAudioLevelColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PasteFromSmoothEditClipAreaTooltip() As String
            Get
                Return ResourceManager.GetString("PasteFromSmoothEditClipAreaTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PasteFromTheWindowsClipboardText() As String
            Get
                Return ResourceManager.GetString("PasteFromTheWindowsClipboardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PasteItemSCtrlVTooltip() As String
            Get
                Return ResourceManager.GetString("PasteItemSCtrlVTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PasteMenuText() As String
            Get
                Return ResourceManager.GetString("PasteMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PastesContentsMyriadClipboardIntoLogText() As String
            Get
                Return ResourceManager.GetString("PastesContentsMyriadClipboardIntoLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PastingEllipsisText() As String
            Get
                Return ResourceManager.GetString("PastingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PausedUpperText() As String
            Get
                Return ResourceManager.GetString("PausedUpperText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PausePlayerValueSuccessText() As String
            Get
                Return ResourceManager.GetString("PausePlayerValueSuccessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PeakFileSettingsBulletText() As String
            Get
                Return ResourceManager.GetString("PeakFileSettingsBulletText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PerformingRightSocietyTooltip() As String
            Get
                Return ResourceManager.GetString("PerformingRightSocietyTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PerformProcessingOnMediaItemsText() As String
            Get
                Return ResourceManager.GetString("PerformProcessingOnMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PermanentlyDeleteItemFromLogShiftDeleteText() As String
            Get
                Return ResourceManager.GetString("PermanentlyDeleteItemFromLogShiftDeleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PermanentlyDeleteItemFromLogTooltip() As String
            Get
                Return ResourceManager.GetString("PermanentlyDeleteItemFromLogTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PermanentlyRemovesHighlitItemFromLogText() As String
            Get
                Return ResourceManager.GetString("PermanentlyRemovesHighlitItemFromLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PermissionsListCouldNotBeReadFromTheDirectoryText() As String
            Get
                Return ResourceManager.GetString("PermissionsListCouldNotBeReadFromTheDirectoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PersonalMediaRangeHomeMediaItemIdColonText() As String
            Get
                Return ResourceManager.GetString("PersonalMediaRangeHomeMediaItemIdColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PersonalSetsText() As String
            Get
                Return ResourceManager.GetString("PersonalSetsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PersonalSetValueCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("PersonalSetValueCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PersonalTooltip() As String
            Get
                Return ResourceManager.GetString("PersonalTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PerstationattributesFieldIncludedThenMustBeSetToValidArrayAlthoughThatCanBeEmptyText() As String
            Get
                Return ResourceManager.GetString("PerstationattributesFieldIncludedThenMustBeSetToValidArrayAlthoughThatCanBeEmptyT" &
                        "ext", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PerstationschedulingFieldIncludedThenMustBeSetToValidArrayAlthoughThatCanBeEmptyText() As String
            Get
                Return ResourceManager.GetString("PerstationschedulingFieldIncludedThenMustBeSetToValidArrayAlthoughThatCanBeEmptyT" &
                        "ext", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PinThisItemToKeepItsInformationDisplayedInSmartinfoText() As String
            Get
                Return ResourceManager.GetString("PinThisItemToKeepItsInformationDisplayedInSmartinfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PinThisItemToKeepItsInformationDisplayedTooltip() As String
            Get
                Return ResourceManager.GetString("PinThisItemToKeepItsInformationDisplayedTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PitchShiftingEllipsisText() As String
            Get
                Return ResourceManager.GetString("PitchShiftingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PitchShiftTheAudioTooltip() As String
            Get
                Return ResourceManager.GetString("PitchShiftTheAudioTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlacingVoicelinkText() As String
            Get
                Return ResourceManager.GetString("PlacingVoicelinkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayAsASweeperText() As String
            Get
                Return ResourceManager.GetString("PlayAsASweeperText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaybackModeTooltip() As String
            Get
                Return ResourceManager.GetString("PlaybackModeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaybackOptionsColonText() As String
            Get
                Return ResourceManager.GetString("PlaybackOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaybackRecordingTabCaptionText() As String
            Get
                Return ResourceManager.GetString("PlaybackRecordingTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaybackStartsInValueText() As String
            Get
                Return ResourceManager.GetString("PlaybackStartsInValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaybackVolumeGainColonText() As String
            Get
                Return ResourceManager.GetString("PlaybackVolumeGainColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayerChannelHasNoOnOffSlioSettingsText() As String
            Get
                Return ResourceManager.GetString("PlayerChannelHasNoOnOffSlioSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayerChannelNotFoundText() As String
            Get
                Return ResourceManager.GetString("PlayerChannelNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayerColonText() As String
            Get
                Return ResourceManager.GetString("PlayerColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayerStatusText() As String
            Get
                Return ResourceManager.GetString("PlayerStatusText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayFavouriteSplitGroupSuccessText() As String
            Get
                Return ResourceManager.GetString("PlayFavouriteSplitGroupSuccessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayFavouriteValueMediaSuccessText() As String
            Get
                Return ResourceManager.GetString("PlayFavouriteValueMediaSuccessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayHookMenuText() As String
            Get
                Return ResourceManager.GetString("PlayHookMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayHookSelectedItemText() As String
            Get
                Return ResourceManager.GetString("PlayHookSelectedItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayingColonText() As String
            Get
                Return ResourceManager.GetString("PlayingColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayingOnValueText() As String
            Get
                Return ResourceManager.GetString("PlayingOnValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayInstantlyText() As String
            Get
                Return ResourceManager.GetString("PlayInstantlyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayItemInPlayerValueSuccessText() As String
            Get
                Return ResourceManager.GetString("PlayItemInPlayerValueSuccessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayItemSegmentInPlayerValueSuccessText() As String
            Get
                Return ResourceManager.GetString("PlayItemSegmentInPlayerValueSuccessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Playlist01By2Text() As String
            Get
                Return ResourceManager.GetString("Playlist01By2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Playlist01Text() As String
            Get
                Return ResourceManager.GetString("Playlist01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Playlist0AlreadyExistsDoYouWantToOverwriteQuestionText() As String
            Get
                Return ResourceManager.GetString("Playlist0AlreadyExistsDoYouWantToOverwriteQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaylistColon0Text() As String
            Get
                Return ResourceManager.GetString("PlaylistColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaylistFile0CouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("PlaylistFile0CouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaylistsText() As String
            Get
                Return ResourceManager.GetString("PlaylistsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaylistText() As String
            Get
                Return ResourceManager.GetString("PlaylistText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayLiveAutohookNextListItem0Text() As String
            Get
                Return ResourceManager.GetString("PlayLiveAutohookNextListItem0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayLogsCopyrightReportText() As String
            Get
                Return ResourceManager.GetString("PlayLogsCopyrightReportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayLogsMenuText() As String
            Get
                Return ResourceManager.GetString("PlayLogsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayLoopEnded0Text() As String
            Get
                Return ResourceManager.GetString("PlayLoopEnded0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayLoopText() As String
            Get
                Return ResourceManager.GetString("PlayLoopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayMenuText() As String
            Get
                Return ResourceManager.GetString("PlayMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayNextListItemInPlayerValueText() As String
            Get
                Return ResourceManager.GetString("PlayNextListItemInPlayerValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayNowText() As String
            Get
                Return ResourceManager.GetString("PlayNowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayOnColonText() As String
            Get
                Return ResourceManager.GetString("PlayOnColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayPlayerValueSuccessText() As String
            Get
                Return ResourceManager.GetString("PlayPlayerValueSuccessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaySelectedItemText() As String
            Get
                Return ResourceManager.GetString("PlaySelectedItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaysMediaItem3001InSecondPlayerCommandCommentText() As String
            Get
                Return ResourceManager.GetString("PlaysMediaItem3001InSecondPlayerCommandCommentText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlaysPerWeekText() As String
            Get
                Return ResourceManager.GetString("PlaysPerWeekText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayWeightText() As String
            Get
                Return ResourceManager.GetString("PlayWeightText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PleaseCreateThisDirectoryToUseMyriadAutoplayerText() As String
            Get
                Return ResourceManager.GetString("PleaseCreateThisDirectoryToUseMyriadAutoplayerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PleaseSelectContainerFirstText() As String
            Get
                Return ResourceManager.GetString("PleaseSelectContainerFirstText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PleaseSelectScreenFirstText() As String
            Get
                Return ResourceManager.GetString("PleaseSelectScreenFirstText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PleaseSelectTileFirstText() As String
            Get
                Return ResourceManager.GetString("PleaseSelectTileFirstText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Plus1HText() As String
            Get
                Return ResourceManager.GetString("Plus1HText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Plus24HText() As String
            Get
                Return ResourceManager.GetString("Plus24HText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PredictedCategoryTurnoverTextUpper() As String
            Get
                Return ResourceManager.GetString("PredictedCategoryTurnoverTextUpper", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PredictedPatternDoesNotTakeIntoAccountRulesHourRestrictionsThrowDepthsAssumesEachItemWillScheduleAsSoonAsAvailableText() As String
            Get
                Return ResourceManager.GetString("PredictedPatternDoesNotTakeIntoAccountRulesHourRestrictionsThrowDepthsAssumesEach" &
                        "ItemWillScheduleAsSoonAsAvailableText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreferencesObjectWasEmptyText() As String
            Get
                Return ResourceManager.GetString("PreferencesObjectWasEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreScheduleValueHoursText() As String
            Get
                Return ResourceManager.GetString("PreScheduleValueHoursText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreserveThePitchOfTheAudioColonText() As String
            Get
                Return ResourceManager.GetString("PreserveThePitchOfTheAudioColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewExtroMenuText() As String
            Get
                Return ResourceManager.GetString("PreviewExtroMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewHookMenuText() As String
            Get
                Return ResourceManager.GetString("PreviewHookMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewItemsExtroCtrlOMenuText() As String
            Get
                Return ResourceManager.GetString("PreviewItemsExtroCtrlOMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewItemsHookCtrlHTooltip() As String
            Get
                Return ResourceManager.GetString("PreviewItemsHookCtrlHTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreViewMenuText() As String
            Get
                Return ResourceManager.GetString("PreViewMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewPlayerSlioText() As String
            Get
                Return ResourceManager.GetString("PreviewPlayerSlioText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewPlayText() As String
            Get
                Return ResourceManager.GetString("PreviewPlayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewsCreatedValueText() As String
            Get
                Return ResourceManager.GetString("PreviewsCreatedValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewsUpToDateValueText() As String
            Get
                Return ResourceManager.GetString("PreviewsUpToDateValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewTheItemInThePreviewPlayerText() As String
            Get
                Return ResourceManager.GetString("PreviewTheItemInThePreviewPlayerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewThisSegueTooltip() As String
            Get
                Return ResourceManager.GetString("PreviewThisSegueTooltip", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
