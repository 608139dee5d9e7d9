Namespace My.Resources

    Partial Public Class GeneralResources

        Public Shared ReadOnly Property ValueNewNamesWereAddToListText() As String
            Get
                Return ResourceManager.GetString("ValueNewNamesWereAddToListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueNotesText() As String
            Get
                Return ResourceManager.GetString("ValueNotesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueOptionsColonText() As String
            Get
                Return ResourceManager.GetString("ValueOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueRangeText() As String
            Get
                Return ResourceManager.GetString("ValueRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueSelectedText() As String
            Get
                Return ResourceManager.GetString("ValueSelectedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueStatusText() As String
            Get
                Return ResourceManager.GetString("ValueStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueText() As String
            Get
                Return ResourceManager.GetString("ValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueTimeMarkerText() As String
            Get
                Return ResourceManager.GetString("ValueTimeMarkerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueUntilRestartRequiredText() As String
            Get
                Return ResourceManager.GetString("ValueUntilRestartRequiredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueValueConnectedSinceUtcText() As String
            Get
                Return ResourceManager.GetString("ValueValueConnectedSinceUtcText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueVs12To3DaysEitherSideText() As String
            Get
                Return ResourceManager.GetString("ValueVs12To3DaysEitherSideText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueVs1LastNextWeekendText() As String
            Get
                Return ResourceManager.GetString("ValueVs1LastNextWeekendText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueVs1ValueDayEitherSideText() As String
            Get
                Return ResourceManager.GetString("ValueVs1ValueDayEitherSideText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Variable0NotFoundText() As String
            Get
                Return ResourceManager.GetString("Variable0NotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Version0V1Text() As String
            Get
                Return ResourceManager.GetString("Version0V1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VersionColonText() As String
            Get
                Return ResourceManager.GetString("VersionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VersionHistoryText() As String
            Get
                Return ResourceManager.GetString("VersionHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VersionHistoryWindowText() As String
            Get
                Return ResourceManager.GetString("VersionHistoryWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewMenuText() As String
            Get
                Return ResourceManager.GetString("ViewMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewReportEllipsisText() As String
            Get
                Return ResourceManager.GetString("ViewReportEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewText() As String
            Get
                Return ResourceManager.GetString("ViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VisitBRWebsitePrivacyPolicyText() As String
            Get
                Return ResourceManager.GetString("VisitBRWebsitePrivacyPolicyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VolumeText() As String
            Get
                Return ResourceManager.GetString("VolumeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitForProcessToCompleteText() As String
            Get
                Return ResourceManager.GetString("WaitForProcessToCompleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitingForMessagesEllipsisText() As String
            Get
                Return ResourceManager.GetString("WaitingForMessagesEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitingToUpdateWithBracketsText() As String
            Get
                Return ResourceManager.GetString("WaitingToUpdateWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningColonText() As String
            Get
                Return ResourceManager.GetString("WarningColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningLicenseExpiryImminentText() As String
            Get
                Return ResourceManager.GetString("WarningLicenseExpiryImminentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningLicenseExpirySomeDaysText() As String
            Get
                Return ResourceManager.GetString("WarningLicenseExpirySomeDaysText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningText() As String
            Get
                Return ResourceManager.GetString("WarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningYourSupportContractExpiredOnText() As String
            Get
                Return ResourceManager.GetString("WarningYourSupportContractExpiredOnText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningYourSupportContractExpiresOnText() As String
            Get
                Return ResourceManager.GetString("WarningYourSupportContractExpiresOnText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WavImaAdpcmWithBracketsText() As String
            Get
                Return ResourceManager.GetString("WavImaAdpcmWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WavLinearWithBracketsText() As String
            Get
                Return ResourceManager.GetString("WavLinearWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WeightText() As String
            Get
                Return ResourceManager.GetString("WeightText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenAddingNewHoursToLogColonText() As String
            Get
                Return ResourceManager.GetString("WhenAddingNewHoursToLogColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhereToImportFromColonText() As String
            Get
                Return ResourceManager.GetString("WhereToImportFromColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhereToImportIntoColonText() As String
            Get
                Return ResourceManager.GetString("WhereToImportIntoColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhileTcpSocketWasConnectedTo01Error2Text() As String
            Get
                Return ResourceManager.GetString("WhileTcpSocketWasConnectedTo01Error2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WindowOptionsColonText() As String
            Get
                Return ResourceManager.GetString("WindowOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WindowsLoginUpperCaseText() As String
            Get
                Return ResourceManager.GetString("WindowsLoginUpperCaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WordsText() As String
            Get
                Return ResourceManager.GetString("WordsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WorkingEllipsisText() As String
            Get
                Return ResourceManager.GetString("WorkingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WorkstationText() As String
            Get
                Return ResourceManager.GetString("WorkstationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WouldYouLikeToUpdateYourLicenseDetailsQuestionText() As String
            Get
                Return ResourceManager.GetString("WouldYouLikeToUpdateYourLicenseDetailsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteLogsAsynchronouslyThisReducesPerformanceImpactAtExpenseHavingLessInformationApplicationExitsUnexpectedlyText() As String
            Get
                Return ResourceManager.GetString("WriteLogsAsynchronouslyThisReducesPerformanceImpactAtExpenseHavingLessInfo" &
                        "rmationApplicationExitsUnexpectedlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingAnEntry0ToLogFile1Text() As String
            Get
                Return ResourceManager.GetString("WritingAnEntry0ToLogFile1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingPreferencesToTemporaryFile0Text() As String
            Get
                Return ResourceManager.GetString("WritingPreferencesToTemporaryFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingReceivedSiteLicenseToFileCacheText() As String
            Get
                Return ResourceManager.GetString("WritingReceivedSiteLicenseToFileCacheText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YearModeText() As String
            Get
                Return ResourceManager.GetString("YearModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YesText() As String
            Get
                Return ResourceManager.GetString("YesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YForYesText() As String
            Get
                Return ResourceManager.GetString("YForYesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouAreOnDay0OfYour1DayEvaluationText() As String
            Get
                Return ResourceManager.GetString("YouAreOnDay0OfYour1DayEvaluationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanIncludeFollowingVariablesInTextColonText() As String
            Get
                Return ResourceManager.GetString("YouCanIncludeFollowingVariablesInTextColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotAddAnotherBackupDestinationText() As String
            Get
                Return ResourceManager.GetString("YouCannotAddAnotherBackupDestinationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotCloseThisWindowUntilCurrentTaskHasFinishedText() As String
            Get
                Return ResourceManager.GetString("YouCannotCloseThisWindowUntilCurrentTaskHasFinishedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotHaveMoreThan01ItemsText() As String
            Get
                Return ResourceManager.GetString("YouCannotHaveMoreThan01ItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotUseTheRootFolderOfValueText() As String
            Get
                Return ResourceManager.GetString("YouCannotUseTheRootFolderOfValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveNotEnteredValidCaptionText() As String
            Get
                Return ResourceManager.GetString("YouHaveNotEnteredValidCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMayNeedToRestartForChangesToYourLicensedFeaturesToTakeEffectText() As String
            Get
                Return ResourceManager.GetString("YouMayNeedToRestartForChangesToYourLicensedFeaturesToTakeEffectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMayNeedToRestartThisApplicationText() As String
            Get
                Return ResourceManager.GetString("YouMayNeedToRestartThisApplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterLocationNameForLocationText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterLocationNameForLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidAddressWithNoSpacesText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidAddressWithNoSpacesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidPathToAddToListText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidPathToAddToListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAnAttributeText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAnAttributeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectCategoryToChooseFromText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectCategoryToChooseFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSpecifyBothStartidEndidText() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyBothStartidEndidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToLoginToFacebookToAuthoriseThisApplicationToPostText() As String
            Get
                Return ResourceManager.GetString("YouNeedToLoginToFacebookToAuthoriseThisApplicationToPostText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourEvaluationTimeHasExpired0WillNowCloseText() As String
            Get
                Return ResourceManager.GetString("YourEvaluationTimeHasExpired0WillNowCloseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourLicenseNoLongerValidPleaseContactSystemAdministratorOrGaldeLioText() As String
            Get
                Return ResourceManager.GetString("YourLicenseNoLongerValidPleaseContactSystemAdministratorOrGaldeLioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourPresetHasBeenSavedAsValueText() As String
            Get
                Return ResourceManager.GetString("YourPresetHasBeenSavedAsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourRecFileHasBeenWrittenToValueText() As String
            Get
                Return ResourceManager.GetString("YourRecFileHasBeenWrittenToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourSettingsHaveBeenSavedText() As String
            Get
                Return ResourceManager.GetString("YourSettingsHaveBeenSavedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZeroItemsText() As String
            Get
                Return ResourceManager.GetString("ZeroItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZipTransportFileWithBracketsText() As String
            Get
                Return ResourceManager.GetString("ZipTransportFileWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZoomInText() As String
            Get
                Return ResourceManager.GetString("ZoomInText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZoomInViewText() As String
            Get
                Return ResourceManager.GetString("ZoomInViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZoomOutText() As String
            Get
                Return ResourceManager.GetString("ZoomOutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZoomOutViewText() As String
            Get
                Return ResourceManager.GetString("ZoomOutViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZoomText() As String
            Get
                Return ResourceManager.GetString("ZoomText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoundSystemSettingsText() As String
            Get
                Return ResourceManager.GetString("SoundSystemSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OkButtonText() As String
            Get
                Return ResourceManager.GetString("OkButtonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OK() As String
            Get
                Return ResourceManager.GetString("OK", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CancelButtonText() As String
            Get
                Return ResourceManager.GetString("CancelButtonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenMenuText() As String
            Get
                Return ResourceManager.GetString("OpenMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteMenuText() As String
            Get
                Return ResourceManager.GetString("DeleteMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintMenuText() As String
            Get
                Return ResourceManager.GetString("PrintMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreMenuText() As String
            Get
                Return ResourceManager.GetString("RestoreMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FilterTextColon() As String
            Get
                Return ResourceManager.GetString("FilterTextColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddressSymbol() As String
            Get
                Return ResourceManager.GetString("AddressSymbol", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AlbumTitleText() As String
            Get
                Return ResourceManager.GetString("AlbumTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArtistText() As String
            Get
                Return ResourceManager.GetString("ArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioFormatText() As String
            Get
                Return ResourceManager.GetString("AudioFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoDetectText() As String
            Get
                Return ResourceManager.GetString("AutoDetectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ComposersText() As String
            Get
                Return ResourceManager.GetString("ComposersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyrightTitleText() As String
            Get
                Return ResourceManager.GetString("CopyrightTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DateTextSymbol() As String
            Get
                Return ResourceManager.GetString("DateTextSymbol", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteDateText() As String
            Get
                Return ResourceManager.GetString("DeleteDateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DynamicEgCodeDisplay() As String
            Get
                Return ResourceManager.GetString("DynamicEgCodeDisplay", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DynamicLpCodeDisplay() As String
            Get
                Return ResourceManager.GetString("DynamicLpCodeDisplay", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DynamicPsCodeDisplay() As String
            Get
                Return ResourceManager.GetString("DynamicPsCodeDisplay", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DynamicPtyCodeDisplay() As String
            Get
                Return ResourceManager.GetString("DynamicPtyCodeDisplay", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndDateText() As String
            Get
                Return ResourceManager.GetString("EndDateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeneralText() As String
            Get
                Return ResourceManager.GetString("GeneralText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InternetSearchArtistTooltip() As String
            Get
                Return ResourceManager.GetString("InternetSearchArtistTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InternetSearchDescriptionTooltip() As String
            Get
                Return ResourceManager.GetString("InternetSearchDescriptionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InternetSearchTitleTooltip() As String
            Get
                Return ResourceManager.GetString("InternetSearchTitleTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemTypeText() As String
            Get
                Return ResourceManager.GetString("ItemTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicenceText() As String
            Get
                Return ResourceManager.GetString("LicenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LyricistsText() As String
            Get
                Return ResourceManager.GetString("LyricistsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MusicBrainzText() As String
            Get
                Return ResourceManager.GetString("MusicBrainzText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PRSVerbose() As String
            Get
                Return ResourceManager.GetString("PRSVerbose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PerformersAnnouncementText() As String
            Get
                Return ResourceManager.GetString("PerformersAnnouncementText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayGainText() As String
            Get
                Return ResourceManager.GetString("PlayGainText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PromoterText() As String
            Get
                Return ResourceManager.GetString("PromoterText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublisherText() As String
            Get
                Return ResourceManager.GetString("PublisherText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RDSCustomText() As String
            Get
                Return ResourceManager.GetString("RDSCustomText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecordLabelText() As String
            Get
                Return ResourceManager.GetString("RecordLabelText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecordingToneCodeText() As String
            Get
                Return ResourceManager.GetString("RecordingToneCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplayGainReadjustmentTextSymbol() As String
            Get
                Return ResourceManager.GetString("ReplayGainReadjustmentTextSymbol", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RescanWaveformButtonToolTipText() As String
            Get
                Return ResourceManager.GetString("RescanWaveformButtonToolTipText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartDateText() As String
            Get
                Return ResourceManager.GetString("StartDateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SwapArtistDescriptionTooltip() As String
            Get
                Return ResourceManager.GetString("SwapArtistDescriptionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SwapTitleArtistTooltip() As String
            Get
                Return ResourceManager.GetString("SwapTitleArtistTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TitleText() As String
            Get
                Return ResourceManager.GetString("TitleText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
