Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property SelectFileToInsertIntoThisAudioColonText() As String
            Get
                Return ResourceManager.GetString("SelectFileToInsertIntoThisAudioColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectingCorrectStationFromMyriadText() As String
            Get
                Return ResourceManager.GetString("SelectingCorrectStationFromMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectingDatabaseText() As String
            Get
                Return ResourceManager.GetString("SelectingDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectingStationText() As String
            Get
                Return ResourceManager.GetString("SelectingStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectInMediabrowserMediawallText() As String
            Get
                Return ResourceManager.GetString("SelectInMediabrowserMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectItemtitleToMergeAllOthersIntoText() As String
            Get
                Return ResourceManager.GetString("SelectItemtitleToMergeAllOthersIntoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectLayoutFileToImportColonText() As String
            Get
                Return ResourceManager.GetString("SelectLayoutFileToImportColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectMediaPackToImportColonText() As String
            Get
                Return ResourceManager.GetString("SelectMediaPackToImportColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectStartEndTimeLogToPrintText() As String
            Get
                Return ResourceManager.GetString("SelectStartEndTimeLogToPrintText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectText() As String
            Get
                Return ResourceManager.GetString("SelectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingControllerLocationInformationToMyriadOcpFor0Text() As String
            Get
                Return ResourceManager.GetString("SendingControllerLocationInformationToMyriadOcpFor0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingHourToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SendingHourToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingLogTo0Text() As String
            Get
                Return ResourceManager.GetString("SendingLogTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingLogToPlayoutStationText() As String
            Get
                Return ResourceManager.GetString("SendingLogToPlayoutStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingNowPlayingInformationHasBeenDisabledViaCommandOrHardwareLineText() As String
            Get
                Return ResourceManager.GetString("SendingNowPlayingInformationHasBeenDisabledViaCommandOrHardwareLineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendPadListToSinglePlayerText() As String
            Get
                Return ResourceManager.GetString("SendPadListToSinglePlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendPadToLogText() As String
            Get
                Return ResourceManager.GetString("SendPadToLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendSectionToPadText() As String
            Get
                Return ResourceManager.GetString("SendSectionToPadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendsSelectedHourOrDayToPlayoutSystemText() As String
            Get
                Return ResourceManager.GetString("SendsSelectedHourOrDayToPlayoutSystemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendText() As String
            Get
                Return ResourceManager.GetString("SendText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendToLogText() As String
            Get
                Return ResourceManager.GetString("SendToLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendToPlayoutMenuText() As String
            Get
                Return ResourceManager.GetString("SendToPlayoutMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendToScheduledLogText() As String
            Get
                Return ResourceManager.GetString("SendToScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendToValueText() As String
            Get
                Return ResourceManager.GetString("SendToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentAllLocalContactCategoriesToRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("SentAllLocalContactCategoriesToRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentAllLocalSecurityGroupsToRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("SentAllLocalSecurityGroupsToRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentAllLocalStationAttributesForStationToRemoteStation1Text() As String
            Get
                Return ResourceManager.GetString("SentAllLocalStationAttributesForStationToRemoteStation1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentFromPadText() As String
            Get
                Return ResourceManager.GetString("SentFromPadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentLocalArtistGroup0ToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SentLocalArtistGroup0ToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentLocalClock0ToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SentLocalClock0ToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentLocalClockAssignment0ToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SentLocalClockAssignment0ToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentLocalScheduledLogForToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SentLocalScheduledLogForToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentLocalStationRule0ToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SentLocalStationRule0ToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentNewArtistGroup0ToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SentNewArtistGroup0ToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentNewClock0ToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SentNewClock0ToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentNewClockAssignment0ToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SentNewClockAssignment0ToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentNewStationRule0ToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SentNewStationRule0ToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentNotificationToValueText() As String
            Get
                Return ResourceManager.GetString("SentNotificationToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentValueNotificationText() As String
            Get
                Return ResourceManager.GetString("SentValueNotificationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SeparationText() As String
            Get
                Return ResourceManager.GetString("SeparationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SerialPortColonText() As String
            Get
                Return ResourceManager.GetString("SerialPortColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServerText() As String
            Get
                Return ResourceManager.GetString("ServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetAllItemsToAutoMenuText() As String
            Get
                Return ResourceManager.GetString("SetAllItemsToAutoMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetAllItemsToStopMenuText() As String
            Get
                Return ResourceManager.GetString("SetAllItemsToStopMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetAllRemainingItemsToAutoChainTypeText() As String
            Get
                Return ResourceManager.GetString("SetAllRemainingItemsToAutoChainTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetAllRemainingItemsToStopChainTypeText() As String
            Get
                Return ResourceManager.GetString("SetAllRemainingItemsToStopChainTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetAllToAutoText() As String
            Get
                Return ResourceManager.GetString("SetAllToAutoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetAllToStopText() As String
            Get
                Return ResourceManager.GetString("SetAllToStopText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetChainTypeForAllItemsInThisHourToAutoTooltip() As String
            Get
                Return ResourceManager.GetString("SetChainTypeForAllItemsInThisHourToAutoTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetChainTypeForAllItemsInThisHourToStopTooltip() As String
            Get
                Return ResourceManager.GetString("SetChainTypeForAllItemsInThisHourToStopTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetChainTypeToAutoCtrlText() As String
            Get
                Return ResourceManager.GetString("SetChainTypeToAutoCtrlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetChainTypeToStopCtrlText() As String
            Get
                Return ResourceManager.GetString("SetChainTypeToStopCtrlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetChainTypeToSweepText() As String
            Get
                Return ResourceManager.GetString("SetChainTypeToSweepText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetExtroHereText() As String
            Get
                Return ResourceManager.GetString("SetExtroHereText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetExtroMediaItemsText() As String
            Get
                Return ResourceManager.GetString("SetExtroMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFavouriteMediaSuccessText() As String
            Get
                Return ResourceManager.GetString("SetFavouriteMediaSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetFocusStraightToTheMediaContentWaveformText() As String
            Get
                Return ResourceManager.GetString("SetFocusStraightToTheMediaContentWaveformText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetHighlightedItemAndEverythingUntilStartNextHourToAutoText() As String
            Get
                Return ResourceManager.GetString("SetHighlightedItemAndEverythingUntilStartNextHourToAutoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetHighlightedItemAndEverythingUntilStartNextHourToStopText() As String
            Get
                Return ResourceManager.GetString("SetHighlightedItemAndEverythingUntilStartNextHourToStopText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetItemTypeToAdvertRequiredText() As String
            Get
                Return ResourceManager.GetString("SetItemTypeToAdvertRequiredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetNowPlayingInformationMenuText() As String
            Get
                Return ResourceManager.GetString("SetNowPlayingInformationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetRestItemsInThisHourToMenuText() As String
            Get
                Return ResourceManager.GetString("SetRestItemsInThisHourToMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetThisHourToPlaybackInAutofadeModeText() As String
            Get
                Return ResourceManager.GetString("SetThisHourToPlaybackInAutofadeModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetThisHourToPlaybackInAutoModeText() As String
            Get
                Return ResourceManager.GetString("SetThisHourToPlaybackInAutoModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetThisHourToPlaybackInLiveModeText() As String
            Get
                Return ResourceManager.GetString("SetThisHourToPlaybackInLiveModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetThisItemMediaId0ToBeHomeItem() As String
            Get
                Return ResourceManager.GetString("SetThisItemMediaId0ToBeHomeItem", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingChainTypeToValueForAllItemsInHourText() As String
            Get
                Return ResourceManager.GetString("SettingChainTypeToValueForAllItemsInHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingClockAssignmentSetValueAsDefaultText() As String
            Get
                Return ResourceManager.GetString("SettingClockAssignmentSetValueAsDefaultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingCommandProcessorSerialPortToUse0Text() As String
            Get
                Return ResourceManager.GetString("SettingCommandProcessorSerialPortToUse0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingLogItemFlagsToValueText() As String
            Get
                Return ResourceManager.GetString("SettingLogItemFlagsToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingLogItemsChainTypeToValueText() As String
            Get
                Return ResourceManager.GetString("SettingLogItemsChainTypeToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingsHaveBeenImportedAndSavedText() As String
            Get
                Return ResourceManager.GetString("SettingsHaveBeenImportedAndSavedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingsToImportFromMyriadV4ColonText() As String
            Get
                Return ResourceManager.GetString("SettingsToImportFromMyriadV4ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingTheDefaultStationRulesToRulesReferenceText() As String
            Get
                Return ResourceManager.GetString("SettingTheDefaultStationRulesToRulesReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingUpAeqUdpConnectionToListenForUdpMessagesOnPortText() As String
            Get
                Return ResourceManager.GetString("SettingUpAeqUdpConnectionToListenForUdpMessagesOnPortText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingUpCommandProcessorToListenForUdpMessagesOnPort0Text() As String
            Get
                Return ResourceManager.GetString("SettingUpCommandProcessorToListenForUdpMessagesOnPort0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingUpMyriadErrorText() As String
            Get
                Return ResourceManager.GetString("SettingUpMyriadErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingUpMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("SettingUpMyriadPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetTypeColonText() As String
            Get
                Return ResourceManager.GetString("SetTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetupProgressText() As String
            Get
                Return ResourceManager.GetString("SetupProgressText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharedSetsText() As String
            Get
                Return ResourceManager.GetString("SharedSetsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharedSetValueCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("SharedSetValueCouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowAlbumInformationText() As String
            Get
                Return ResourceManager.GetString("ShowAlbumInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowAlbumTitleInsteadOfArtistNameText() As String
            Get
                Return ResourceManager.GetString("ShowAlbumTitleInsteadOfArtistNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowAllAvailableLinkPacketsText() As String
            Get
                Return ResourceManager.GetString("ShowAllAvailableLinkPacketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowAllAvailableSongPacketsText() As String
            Get
                Return ResourceManager.GetString("ShowAllAvailableSongPacketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowAllMediaPlayersForThisDashboardsMediaEngineText() As String
            Get
                Return ResourceManager.GetString("ShowAllMediaPlayersForThisDashboardsMediaEngineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowAnIconItemHasHookText() As String
            Get
                Return ResourceManager.GetString("ShowAnIconItemHasHookText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowAnIconItemNotDroppableText() As String
            Get
                Return ResourceManager.GetString("ShowAnIconItemNotDroppableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowButtonsText() As String
            Get
                Return ResourceManager.GetString("ShowButtonsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowCopyrightText() As String
            Get
                Return ResourceManager.GetString("ShowCopyrightText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowDeckPositionInformationText() As String
            Get
                Return ResourceManager.GetString("ShowDeckPositionInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowDisplayOptionsText() As String
            Get
                Return ResourceManager.GetString("ShowDisplayOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowFactsAboutSongText() As String
            Get
                Return ResourceManager.GetString("ShowFactsAboutSongText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowFactsForArtistText() As String
            Get
                Return ResourceManager.GetString("ShowFactsForArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowFastStationSwitcherMenuText() As String
            Get
                Return ResourceManager.GetString("ShowFastStationSwitcherMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowGroupByText() As String
            Get
                Return ResourceManager.GetString("ShowGroupByText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowHideText() As String
            Get
                Return ResourceManager.GetString("ShowHideText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowInfoText() As String
            Get
                Return ResourceManager.GetString("ShowInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowingFromColonText() As String
            Get
                Return ResourceManager.GetString("ShowingFromColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowInSmartInfoText() As String
            Get
                Return ResourceManager.GetString("ShowInSmartInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowItemInformationInSmartInfoText() As String
            Get
                Return ResourceManager.GetString("ShowItemInformationInSmartInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowItemInSmartinfoText() As String
            Get
                Return ResourceManager.GetString("ShowItemInSmartinfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowItemsMediaExternalReferenceText() As String
            Get
                Return ResourceManager.GetString("ShowItemsMediaExternalReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowItemsMediaIdText() As String
            Get
                Return ResourceManager.GetString("ShowItemsMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowItemsSchedulingCategoryText() As String
            Get
                Return ResourceManager.GetString("ShowItemsSchedulingCategoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowItemsSchedulingEraScheduleProOnlyText() As String
            Get
                Return ResourceManager.GetString("ShowItemsSchedulingEraScheduleProOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowItemsSchedulingGenderScheduleProOnlyText() As String
            Get
                Return ResourceManager.GetString("ShowItemsSchedulingGenderScheduleProOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowItemsSchedulingTypeScheduleProOnlyText() As String
            Get
                Return ResourceManager.GetString("ShowItemsSchedulingTypeScheduleProOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowItemUsingCategoryColoursText() As String
            Get
                Return ResourceManager.GetString("ShowItemUsingCategoryColoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowLargeTabsMenuText() As String
            Get
                Return ResourceManager.GetString("ShowLargeTabsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowLinkPacketsText() As String
            Get
                Return ResourceManager.GetString("ShowLinkPacketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowMediaItemPreviewText() As String
            Get
                Return ResourceManager.GetString("ShowMediaItemPreviewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowMostRecentPlayText() As String
            Get
                Return ResourceManager.GetString("ShowMostRecentPlayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowMostRecentTimeThisItemWasPlayedText() As String
            Get
                Return ResourceManager.GetString("ShowMostRecentTimeThisItemWasPlayedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowNameValueText() As String
            Get
                Return ResourceManager.GetString("ShowNameValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowNumberMyriadAnywhereRemoteConnectionsAtTopMainMyriadPlayoutWindowText() As String
            Get
                Return ResourceManager.GetString("ShowNumberMyriadAnywhereRemoteConnectionsAtTopMainMyriadPlayoutWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowPicturesForMediaItemsText() As String
            Get
                Return ResourceManager.GetString("ShowPicturesForMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowPicturesText() As String
            Get
                Return ResourceManager.GetString("ShowPicturesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowPlayerText() As String
            Get
                Return ResourceManager.GetString("ShowPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowPreviewMediaItemsWhenJumpingMenuText() As String
            Get
                Return ResourceManager.GetString("ShowPreviewMediaItemsWhenJumpingMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowRecentPlayInformationMenuText() As String
            Get
                Return ResourceManager.GetString("ShowRecentPlayInformationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowRecentPlayText() As String
            Get
                Return ResourceManager.GetString("ShowRecentPlayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowRecordingTitleAndSmallerTimingInfoText() As String
            Get
                Return ResourceManager.GetString("ShowRecordingTitleAndSmallerTimingInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowReferenceColonText() As String
            Get
                Return ResourceManager.GetString("ShowReferenceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowsDetailedBreakdownAllItemsInLogForSelectedHoursText() As String
            Get
                Return ResourceManager.GetString("ShowsDetailedBreakdownAllItemsInLogForSelectedHoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowsGridWithInformationForEachHourScheduledIntoLogText() As String
            Get
                Return ResourceManager.GetString("ShowsGridWithInformationForEachHourScheduledIntoLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowSharedJumpButtonsText() As String
            Get
                Return ResourceManager.GetString("ShowSharedJumpButtonsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowsListAllItemsThatWereDroppedOrSoftDeletedForEachSelectedHoursText() As String
            Get
                Return ResourceManager.GetString("ShowsListAllItemsThatWereDroppedOrSoftDeletedForEachSelectedHoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowSongfactsAboutSelectedArtistText() As String
            Get
                Return ResourceManager.GetString("ShowSongfactsAboutSelectedArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowSongfactsAboutSongText() As String
            Get
                Return ResourceManager.GetString("ShowSongfactsAboutSongText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowSongPacketsText() As String
            Get
                Return ResourceManager.GetString("ShowSongPacketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowsSimplePredictionPlayPatternAssumingEachCategoryWillBeSpecifiedNumberHoursText() As String
            Get
                Return ResourceManager.GetString("ShowsSimplePredictionPlayPatternAssumingEachCategoryWillBeSpecifiedNumberHoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowStationResearchPaneMenuText() As String
            Get
                Return ResourceManager.GetString("ShowStationResearchPaneMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowTheItemUsingItemTypeColoursText() As String
            Get
                Return ResourceManager.GetString("ShowTheItemUsingItemTypeColoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowTheMediaId() As String
            Get
                Return ResourceManager.GetString("ShowTheMediaId", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowTitleValueText() As String
            Get
                Return ResourceManager.GetString("ShowTitleValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowTopTitleArtistHeaderBarTooltip() As String
            Get
                Return ResourceManager.GetString("ShowTopTitleArtistHeaderBarTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowUsingCustomColoursEGMediaItemCustomColoursText() As String
            Get
                Return ResourceManager.GetString("ShowUsingCustomColoursEGMediaItemCustomColoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowUsingLargeFaderText() As String
            Get
                Return ResourceManager.GetString("ShowUsingLargeFaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowVerticalNavigationButtonsDownRightHandSideLogText() As String
            Get
                Return ResourceManager.GetString("ShowVerticalNavigationButtonsDownRightHandSideLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowVolumeControlOnMiniPlayersText() As String
            Get
                Return ResourceManager.GetString("ShowVolumeControlOnMiniPlayersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowVolumeControlText() As String
            Get
                Return ResourceManager.GetString("ShowVolumeControlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowVotingInformationMenuText() As String
            Get
                Return ResourceManager.GetString("ShowVotingInformationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowVUBarsText() As String
            Get
                Return ResourceManager.GetString("ShowVUBarsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowWaveformForMediaItemsText() As String
            Get
                Return ResourceManager.GetString("ShowWaveformForMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowWaveformsForMediaItemsText() As String
            Get
                Return ResourceManager.GetString("ShowWaveformsForMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowWaveformsForMediaItemsTooltip() As String
            Get
                Return ResourceManager.GetString("ShowWaveformsForMediaItemsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowWikipediaSongfactsInformationText() As String
            Get
                Return ResourceManager.GetString("ShowWikipediaSongfactsInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowYourJumpButtonsSetOnThisComputerText() As String
            Get
                Return ResourceManager.GetString("ShowYourJumpButtonsSetOnThisComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowYourPersonalJumpButtonsTooltip() As String
            Get
                Return ResourceManager.GetString("ShowYourPersonalJumpButtonsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShuffleContentsThisDeckText() As String
            Get
                Return ResourceManager.GetString("ShuffleContentsThisDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShuffleOrderAllItemsInThisCategoryText() As String
            Get
                Return ResourceManager.GetString("ShuffleOrderAllItemsInThisCategoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShufflesKicksText() As String
            Get
                Return ResourceManager.GetString("ShufflesKicksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShuffleText() As String
            Get
                Return ResourceManager.GetString("ShuffleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShuffleValueCategoryMediaDeckText() As String
            Get
                Return ResourceManager.GetString("ShuffleValueCategoryMediaDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SilenceIsDefinedAsWhereTheAudioLevelIsBelowColonText() As String
            Get
                Return ResourceManager.GetString("SilenceIsDefinedAsWhereTheAudioLevelIsBelowColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SimpleMixerViewText() As String
            Get
                Return ResourceManager.GetString("SimpleMixerViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SimplePageViewer0Text() As String
            Get
                Return ResourceManager.GetString("SimplePageViewer0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SimplePredictionText() As String
            Get
                Return ResourceManager.GetString("SimplePredictionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SingleHeightLogItemsText() As String
            Get
                Return ResourceManager.GetString("SingleHeightLogItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SingleItemText() As String
            Get
                Return ResourceManager.GetString("SingleItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SingleStationModeText() As String
            Get
                Return ResourceManager.GetString("SingleStationModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkipOverItemsText() As String
            Get
                Return ResourceManager.GetString("SkipOverItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkipOverItemText() As String
            Get
                Return ResourceManager.GetString("SkipOverItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippedNoProcessingToDoText() As String
            Get
                Return ResourceManager.GetString("SkippedNoProcessingToDoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippedPeakFilesAreSetToBeCreatedOnImportDatabaseSettingText() As String
            Get
                Return ResourceManager.GetString("SkippedPeakFilesAreSetToBeCreatedOnImportDatabaseSettingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippedPeaksFileAreCreatedOnImportDatabaseSettingText() As String
            Get
                Return ResourceManager.GetString("SkippedPeaksFileAreCreatedOnImportDatabaseSettingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingDeleteMediaItemFromLocalMediawallAsRemoteSystemDoesNotAllowAnyDownloadingChangesText() As String
            Get
                Return ResourceManager.GetString("SkippingDeleteMediaItemFromLocalMediawallAsRemoteSystemDoesNotAllowAnyDownloadingCha" &
                        "ngesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingDeleteMediaItemFromRemoteMediawallAsUserDoesNotHaveSyncWritePermissionText() As String
            Get
                Return ResourceManager.GetString("SkippingDeleteMediaItemFromRemoteMediawallAsUserDoesNotHaveSyncWritePermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingDeleteMediaItemFromRemoteMediawallRemoteSystemDoesNotAllowAnyUploadingChangesText() As String
            Get
                Return ResourceManager.GetString("SkippingDeleteMediaItemFromRemoteMediawallRemoteSystemDoesNotAllowAnyUploadingChanges" &
                        "Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingDownloadClock0ToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText() As String
            Get
                Return ResourceManager.GetString("SkippingDownloadClock0ToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingDownloadClockAssignment0ToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText() As String
            Get
                Return ResourceManager.GetString("SkippingDownloadClockAssignment0ToLocalStationAsRemoteStationNotLicensedToAllowDownloa" &
                        "dsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingDownloadClockAssignments0ToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText() As String
            Get
                Return ResourceManager.GetString("SkippingDownloadClockAssignments0ToLocalStationAsRemoteStationNotLicensedToAllowDownloa" &
                        "dsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingDownloadStationRule0ToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText() As String
            Get
                Return ResourceManager.GetString("SkippingDownloadStationRule0ToLocalStationAsRemoteStationNotLicensedToAllowDownloadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingSendAllLocalContactCategoriesAsRemoteDatabaseNotLicensedToAllowUploadsText() As String
            Get
                Return ResourceManager.GetString("SkippingSendAllLocalContactCategoriesAsRemoteDatabaseNotLicensedToAllowUploadsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingSendAllLocalContactCategoriesToRemoteDatabaseAsUserDoesNotHaveSyncWritePermissionText() As String
            Get
                Return ResourceManager.GetString("SkippingSendAllLocalContactCategoriesToRemoteDatabaseAsUserDoesNotHaveSyncWritePermiss" &
                        "ionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingSendAllLocalSecurityGroupsToRemoteDatabaseAsUserDoesNotHaveSyncWritePermissionText() As String
            Get
                Return ResourceManager.GetString("SkippingSendAllLocalSecurityGroupsToRemoteDatabaseAsUserDoesNotHaveSyncWritePermission" &
                        "Text", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
