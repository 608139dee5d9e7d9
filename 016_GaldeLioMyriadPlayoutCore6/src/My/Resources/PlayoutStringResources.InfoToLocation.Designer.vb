Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property InfoYouHaveMediaIdsAssignedToBeTriggeredAtIntroStartAndOrIntroMidPointsCurrentlyHiddenBecausePlayAsSweeperOptionTurnedOnAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InfoYouHaveMediaIdsAssignedToBeTriggeredAtIntroStartAndOrIntroMidPointsCurrentlyH" & _
                            "iddenBecausePlayAsSweeperOptionTurnedOnAreYouSureYouWantToContinueQuestionText", _
                        resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InitialisingPadEllipsisText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InitialisingPadEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InMultiStationModeMustSelectAtLeastOneStationToOpenText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InMultiStationModeMustSelectAtLeastOneStationToOpenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InMultiStationModeMyriadPlayoutCanPlayMultipleScheduledLogsInfo1Text() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InMultiStationModeMyriadPlayoutCanPlayMultipleScheduledLogsInfo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InMultiStationModeMyriadPlayoutCanPlayMultipleScheduledLogsInfo2Text() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InMultiStationModeMyriadPlayoutCanPlayMultipleScheduledLogsInfo2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertAFileText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertAFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertAnotherEntireMediaItemText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertAnotherEntireMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertedFromFilenameMediaTitleText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertedFromFilenameMediaTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertEncodedStringText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertEncodedStringText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertFileEllipsisText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertFileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertFileText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertingNoiseEllipsisText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertingNoiseEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertingSilenceEllipsisText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertingSilenceEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertLocationNotFoundText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertLocationNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertNoiseText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertNoiseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertPadEllipsisText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertPadEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertPadText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertPadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertPauseAtHighlightedPositionInPadText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertPauseAtHighlightedPositionInPadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertPauseText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertPauseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertPositionCouldNotBeCreatedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertPositionCouldNotBeCreatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertSilenceText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertSilenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertSilentAudioReplacesAnySelectedAudioTooltip() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertSilentAudioReplacesAnySelectedAudioTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertTheEntirePadMixdownText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertTheEntirePadMixdownText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InsertWhiteNoiseReplacesAnySelectedAudioTooltip() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InsertWhiteNoiseReplacesAnySelectedAudioTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InSingleStationModeMyriadPlayoutWillOnlyOpenSingleStationText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InSingleStationModeMyriadPlayoutWillOnlyOpenSingleStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InstalledLayoutsMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InstalledLayoutsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InstallingMediaPackValueText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InstallingMediaPackValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InstallMediaPackMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InstallMediaPackMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InstallPreBuiltLayoutMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InstallPreBuiltLayoutMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InternalFailureText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InternalFailureText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InternationalStandardRecordingCodeText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InternationalStandardRecordingCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InterpolatedValueText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InterpolatedValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IntroCannotBeSetToNullText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("IntroCannotBeSetToNullText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IntroLengthColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("IntroLengthColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IntroMidCannotBeGreaterThanIntroEndText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("IntroMidCannotBeGreaterThanIntroEndText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IntroStartMiddleEndTimesCannotBeLessThanZeroText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("IntroStartMiddleEndTimesCannotBeLessThanZeroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IntroStartTimeCannotBeGreaterThanEndTimeText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("IntroStartTimeCannotBeGreaterThanEndTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IntroText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("IntroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidActiontypeText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidActiontypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidAIProviderSpecifiedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidAIProviderSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidClockAssignmentSetText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidClockAssignmentSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidContactReferenceSpecifiedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidContactReferenceSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidContactSpecifiedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidContactSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidCountdowntimeformatText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidCountdowntimeformatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidCredentialsTypeText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidCredentialsTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidExporttypeWasSuppliedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidExporttypeWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidFilenameSpecifiedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidFilenameSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidFirstmediaidText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidFirstmediaidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidLastmediaidText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidLastmediaidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidLoghoursequenceText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidLoghoursequenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidMediaIdSpecifiedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidMediaIdSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidMediaIdsSpecifiedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidMediaIdsSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidNotificationChannelWasSuppliedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidNotificationChannelWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidOrMissingMediaFileText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidOrMissingMediaFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidOrMissingMediaText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidOrMissingMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidOutputReferenceText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidOutputReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidParserStringText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidParserStringText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidPlayerNumberText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidPlayerNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidSettingsSpecifiedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidSettingsSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidSourceReferenceText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidSourceReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidStartsequencebaseText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidStartsequencebaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidStationidSuppliedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidStationidSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidStationRulesReferenceText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidStationRulesReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidStationRulesText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidStationRulesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidTimeformatText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InvalidTimeformatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InValueText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InviteToJoinTheRoomDidNotGetAResponseText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InviteToJoinTheRoomDidNotGetAResponseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InviteToJoinTheRoomWasRejectedValueText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("InviteToJoinTheRoomWasRejectedValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IpAddressComputerNameColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("IpAddressComputerNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IpAddressComputerNameText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("IpAddressComputerNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IsAnIncrediblyPowerfulToolThatSearchesTheInternetAndDownloadsTheLatestInformationAboutTheArtistText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("IsAnIncrediblyPowerfulToolThatSearchesTheInternetAndDownloadsTheLatestInformationAboutT" & _
                            "heArtistText", _
                        resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IsControllerColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("IsControllerColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IShouldBeSoLuckyRadioEditWouldBeBetterAsText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("IShouldBeSoLuckyRadioEditWouldBeBetterAsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemCannotBeDroppedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemCannotBeDroppedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemColonValuePreviewText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemColonValuePreviewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemColonValueText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemColonValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemDetailsText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemDetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemHasBeenExportedToValueText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemHasBeenExportedToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemHistoryMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemHistoryMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemHistoryValueText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemHistoryValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemindexDidNotReferToValidItemText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemindexDidNotReferToValidItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemindexNotValidText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemindexNotValidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemIsAlreadyInUseReplacedWithAudioFromRemoteDatabasePromptText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemIsAlreadyInUseReplacedWithAudioFromRemoteDatabasePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemMustBeSavedBeforeRMSNormaliseSaveNowPromptText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemMustBeSavedBeforeRMSNormaliseSaveNowPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemNotesColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemNotesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemNotFoundInTheScheduledLogText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemNotFoundInTheScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemPlayingCloseWarningPromptText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemPlayingCloseWarningPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemRecordingCloseWarningPromptText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemRecordingCloseWarningPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemsColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemsCouldNotBeReadFromDatabaseText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemsCouldNotBeReadFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemsHookMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemsHookMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemsInCategoryText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemsInCategoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemtitleCannotBeAnEmptyStringOmitThisFieldToLeaveExistingItemtitleInPlaceText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemtitleCannotBeAnEmptyStringOmitThisFieldToLeaveExistingItemtitleInPlaceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemtitleCannotBeSetToNullOrAnEmptyStringText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemtitleCannotBeSetToNullOrAnEmptyStringText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemtitleNameColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemtitleNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemtitleNameText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemtitleNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemTitlesHaveBeenMerged0MediaItemsWereUpdatedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemTitlesHaveBeenMerged0MediaItemsWereUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemTitlesInSongsText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemTitlesInSongsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemTitlesInUseText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemTitlesInUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemTitlesNotInUseText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemTitlesNotInUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemTitlesText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemTitlesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemTrimmedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemTrimmedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemType0WasNotRecognisedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemType0WasNotRecognisedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemUserHistoryText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemUserHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemValueSuccessfulText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemValueSuccessfulText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemWillAutomaticallyPlayOverIntroFollowingItemText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ItemWillAutomaticallyPlayOverIntroFollowingItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpButtonsText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpButtonsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpCtrlJTooltip() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpCtrlJTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpHomeCtrlHomeText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpHomeCtrlHomeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpLogDisplayToSelectedDateHourTooltip() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpLogDisplayToSelectedDateHourTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToAnotherLocationOnMediawallTooltip() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpToAnotherLocationOnMediawallTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToMediaIdText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpToMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToMostRecentItemYouHaveRecordedOrImportedOnThisDeviceText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpToMostRecentItemYouHaveRecordedOrImportedOnThisDeviceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToMostRecentLocallyCreatedNewItemMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpToMostRecentLocallyCreatedNewItemMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToMostRecentNewItemText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpToMostRecentNewItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToMyHomeMediaItemText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpToMyHomeMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToNowTooltip() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpToNowTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToNowWhenDraggingItemOverHomeButtonOnVerticalNavigationButtonsText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpToNowWhenDraggingItemOverHomeButtonOnVerticalNavigationButtonsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpToSpecificDateTimeTooltip() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("JumpToSpecificDateTimeTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property KeepExistingNotesText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("KeepExistingNotesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property KeepLoginNameOfLastLoggedInUserInLoginWindowText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("KeepLoginNameOfLastLoggedInUserInLoginWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property KeyboardShortcutsColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("KeyboardShortcutsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LanguageText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LanguageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LargestDriveParenthesesText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LargestDriveParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LastmodifieddatetimeutcFieldCannotBeModifiedText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LastmodifieddatetimeutcFieldCannotBeModifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LayoutEditorMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LayoutEditorMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LayoutFile0NotCompatibleWithThisVersionMyriadText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LayoutFile0NotCompatibleWithThisVersionMyriadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LayoutFile0NotValidText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LayoutFile0NotValidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LayoutMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LayoutMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LayoutNumberColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LayoutNumberColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LdapServerSettingsText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LdapServerSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LeftColumnColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LeftColumnColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LeftText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LeftText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LevelTriggerRecordingThresholdColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LevelTriggerRecordingThresholdColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicenseDetailsMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LicenseDetailsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicenseDoesNotIncludeLogFeaturesRequiredToUseMyriadScheduleText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LicenseDoesNotIncludeLogFeaturesRequiredToUseMyriadScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicensingMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LicensingMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicensingText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LicensingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LimitNumberScreensMyriadPlayoutWillUseColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LimitNumberScreensMyriadPlayoutWillUseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LimitThisLinkSoCanOnlyBeScheduledBeforeSongsWithAllFollowingAttributesColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LimitThisLinkSoCanOnlyBeScheduledBeforeSongsWithAllFollowingAttributesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LineAssignmentText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LineAssignmentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinesColonText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LinesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkCategoryDeckText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LinkCategoryDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkLogRef0LinkLengthColon1Text() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LinkLogRef0LinkLengthColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListenerRequestSlotText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ListenerRequestSlotText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListExistingArtistsCouldNotBeReadFromDatabaseText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ListExistingArtistsCouldNotBeReadFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListingAvailableStationsRequiresOpenMyriadDatabaseText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("ListingAvailableStationsRequiresOpenMyriadDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LiveAssistMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LiveAssistMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LiveMenuText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LiveMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LiveModeText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LiveModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LiveReadScriptHyphenText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LiveReadScriptHyphenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadedAutoPlayerSettingsFromValueText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LoadedAutoPlayerSettingsFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingHardwareManagerEllipsisText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LoadingHardwareManagerEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingMediaEngine01EllipsisText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LoadingMediaEngine01EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingMediaEngineSettingsEllipsisText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LoadingMediaEngineSettingsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingPlayoutSettingsEllipsisText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LoadingPlayoutSettingsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingSharedSettingsForProfileValueText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LoadingSharedSettingsForProfileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingTheModernCommandEditorErrorText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LoadingTheModernCommandEditorErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingUserSecurityDatabaseEllipsisText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LoadingUserSecurityDatabaseEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadListText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LoadListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalAttributeText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalAttributeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalDatabaseSettingsNotSetToStoreAdditionalInfoToAllowDatabaseContentsToBeReplicatedCannotUseChangedmediaSyncOptionText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalDatabaseSettingsNotSetToStoreAdditionalInfoToAllowDatabaseContentsToBeReplicated" & _
                            "CannotUseChangedmediaSyncOptionText", _
                        resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalDBCouldNotBeInstalledWithErrorCodeText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalDBCouldNotBeInstalledWithErrorCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalDirectorySettingsAreNotSetToStoreAdditionalInfoToAllowReplicationToOtherLocationsSoYouCannotUseReplicateUsersContactsText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalDirectorySettingsAreNotSetToStoreAdditionalInfoToAllowReplicationToOtherLocationsSo" & _
                            "YouCannotUseReplicateUsersContactsText", _
                        resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalDriveValueIsRunningLowOnSpaceText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalDriveValueIsRunningLowOnSpaceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalHourEditedSinceScheduledRemoveAndReplacePromptText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalHourEditedSinceScheduledRemoveAndReplacePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalLayoutsPathCouldNotBeFoundText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalLayoutsPathCouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalLogAlreadyContainsEntriesRemoveExistingReplaceWithRemoteHourPromptText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalLogAlreadyContainsEntriesRemoveExistingReplaceWithRemoteHourPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalMediaItemsText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalOrRemoteDirectorySettingsCouldNotBeReadText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalOrRemoteDirectorySettingsCouldNotBeReadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalStationIdColon0Text() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalStationIdColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalStationSettingsCouldNotBeReadFromLocalDatabase0Text() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalStationSettingsCouldNotBeReadFromLocalDatabase0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalSyncToolNotFoundInLocationBelowSoLocalMediaCachingNotAvailableText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalSyncToolNotFoundInLocationBelowSoLocalMediaCachingNotAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocalText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocatingDataForPacketItemToUpdateInDatabaseText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocatingDataForPacketItemToUpdateInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocatingMicPlayerStateText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocatingMicPlayerStateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocatingMyriadPlayerStateText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocatingMyriadPlayerStateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocationHasNotBeenConnectedToALiveRoomText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocationHasNotBeenConnectedToALiveRoomText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocationHasNotNotBeenCorrectlyRegisteredWithTheLiveRoomText() As String
            Get
                Return Global.GaldeLio.MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ResourceManager.GetString("LocationHasNotNotBeenCorrectlyRegisteredWithTheLiveRoomText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
