Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class DatabaseSettingsResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.DatabaseSettingsResources", GetType(DatabaseSettingsResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property AbsoluteTimeItemsText() As String
            Get
                Return ResourceManager.GetString("AbsoluteTimeItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AccessToBrarivoNorwayTrafficDataRequiresRegistrationWithThemThroughWebsiteWouldYouLikeToDoThisNowQuestionText() As String
            Get
                Return ResourceManager.GetString("AccessToBrarivoNorwayTrafficDataRequiresRegistrationWithThemThroughWebsiteWouldYouLikeToDoThisNowQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivatesSmartTransferToAllowTransferringOrReceivingAPlayingStationLogFromAnotherLocationTooltip() As String
            Get
                Return ResourceManager.GetString("ActivatesSmartTransferToAllowTransferringOrReceivingAPlayingStationLogFromAnotherLocationTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddANewSplitPlayerStationText() As String
            Get
                Return ResourceManager.GetString("AddANewSplitPlayerStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddANewSplitPlayerStationTooltip() As String
            Get
                Return ResourceManager.GetString("AddANewSplitPlayerStationTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddANewStationText() As String
            Get
                Return ResourceManager.GetString("AddANewStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddANewStationToTheDatabaseTooltip() As String
            Get
                Return ResourceManager.GetString("AddANewStationToTheDatabaseTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddBrEncoderV1ConnectionText() As String
            Get
                Return ResourceManager.GetString("AddBrEncoderV1ConnectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddEntryToUserHistoryWheneverAnItemIsAddedOrPermanentlyDeletedFromScheduledLogText() As String
            Get
                Return ResourceManager.GetString("AddEntryToUserHistoryWheneverAnItemIsAddedOrPermanentlyDeletedFromScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdditionalExportOptionsText() As String
            Get
                Return ResourceManager.GetString("AdditionalExportOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdditionalImportOptionsText() As String
            Get
                Return ResourceManager.GetString("AdditionalImportOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdditionalNumberLogItemsAheadToCacheText() As String
            Get
                Return ResourceManager.GetString("AdditionalNumberLogItemsAheadToCacheText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddMediaRangeText() As String
            Get
                Return ResourceManager.GetString("AddMediaRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddMyriadOcpConnectionText() As String
            Get
                Return ResourceManager.GetString("AddMyriadOcpConnectionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddOrRemoveLogFilePathsTooltip() As String
            Get
                Return ResourceManager.GetString("AddOrRemoveLogFilePathsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddRemoteDatabaseConnectionTooltip() As String
            Get
                Return ResourceManager.GetString("AddRemoteDatabaseConnectionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddStationExportDestinationText() As String
            Get
                Return ResourceManager.GetString("AddStationExportDestinationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdvancedOptionsUseWithCautionText() As String
            Get
                Return ResourceManager.GetString("AdvancedOptionsUseWithCautionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdvertBreakManagementText() As String
            Get
                Return ResourceManager.GetString("AdvertBreakManagementText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdvertLogFileLocationColonText() As String
            Get
                Return ResourceManager.GetString("AdvertLogFileLocationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdvertSettingsColonText() As String
            Get
                Return ResourceManager.GetString("AdvertSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdvertSpotLogFormatsText() As String
            Get
                Return ResourceManager.GetString("AdvertSpotLogFormatsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdvisableToThoroughlyReviewEachGeneratedScriptToEnsureComplianceWithEditorialStandardsText() As String
            Get
                Return ResourceManager.GetString("AdvisableToThoroughlyReviewEachGeneratedScriptToEnsureComplianceWithEditorialStandardsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AfterRecordingANewVoiceLinkPromptTheUserToReviewTheNewExternalReferenceBeforeSavingText() As String
            Get
                Return ResourceManager.GetString("AfterRecordingANewVoiceLinkPromptTheUserToReviewTheNewExternalReferenceBeforeSavingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AfterRecordingVoiceLinkNormaliseVolumeToLevelSetInItsMediaRangeText() As String
            Get
                Return ResourceManager.GetString("AfterRecordingVoiceLinkNormaliseVolumeToLevelSetInItsMediaRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AfterRecordingVoiceTrackAttemptToAutoDetectEndAudioInVoiceTrackText() As String
            Get
                Return ResourceManager.GetString("AfterRecordingVoiceTrackAttemptToAutoDetectEndAudioInVoiceTrackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AlbumInformationOptionsColonText() As String
            Get
                Return ResourceManager.GetString("AlbumInformationOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowAdvertsToBeHookedText() As String
            Get
                Return ResourceManager.GetString("AllowAdvertsToBeHookedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowAnyItemToBeFadedEarlyRegardlessItsEndingTypeText() As String
            Get
                Return ResourceManager.GetString("AllowAnyItemToBeFadedEarlyRegardlessItsEndingTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowAudioItemsToBeHookedText() As String
            Get
                Return ResourceManager.GetString("AllowAudioItemsToBeHookedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowBoundItemsInsertNextToLinksText() As String
            Get
                Return ResourceManager.GetString("AllowBoundItemsInsertNextToLinksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowClocksToUseAlternativeSimulcastLogFileLocationSettingsText() As String
            Get
                Return ResourceManager.GetString("AllowClocksToUseAlternativeSimulcastLogFileLocationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowingOtherAppsToBeLaunchedByMyriadCouldBeASecurityRiskText() As String
            Get
                Return ResourceManager.GetString("AllowingOtherAppsToBeLaunchedByMyriadCouldBeASecurityRiskText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowLinksToBeHookedText() As String
            Get
                Return ResourceManager.GetString("AllowLinksToBeHookedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowReplicationWithAnotherMyriadSystemViaMyriadAnywhereOrMyriadRESText() As String
            Get
                Return ResourceManager.GetString("AllowReplicationWithAnotherMyriadSystemViaMyriadAnywhereOrMyriadRESText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowSongsToBeHookedText() As String
            Get
                Return ResourceManager.GetString("AllowSongsToBeHookedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowTimeStretchingSongsUpToColonText() As String
            Get
                Return ResourceManager.GetString("AllowTimeStretchingSongsUpToColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowUsersToManuallySetNowPlayingInfoSubjectToSecurityPermissionsText() As String
            Get
                Return ResourceManager.GetString("AllowUsersToManuallySetNowPlayingInfoSubjectToSecurityPermissionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowUsersToRecordNewVoiceTracksBetweenTwoLockedLogItemsText() As String
            Get
                Return ResourceManager.GetString("AllowUsersToRecordNewVoiceTracksBetweenTwoLockedLogItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllStationsShareCategoriesAndAttributesText() As String
            Get
                Return ResourceManager.GetString("AllStationsShareCategoriesAndAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AlternateItemColonText() As String
            Get
                Return ResourceManager.GetString("AlternateItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AlwaysDetectExtrosWhenImportingNewItemsText() As String
            Get
                Return ResourceManager.GetString("AlwaysDetectExtrosWhenImportingNewItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AlwaysJumpToNowBeforeStartingPlaybackText() As String
            Get
                Return ResourceManager.GetString("AlwaysJumpToNowBeforeStartingPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AlwaysShowExternalReferenceOptionsText() As String
            Get
                Return ResourceManager.GetString("AlwaysShowExternalReferenceOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ApiKeyText() As String
            Get
                Return ResourceManager.GetString("ApiKeyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ApproximateMaxNumberWordsToGenerateColonText() As String
            Get
                Return ResourceManager.GetString("ApproximateMaxNumberWordsToGenerateColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreaColonText() As String
            Get
                Return ResourceManager.GetString("AreaColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouAbsolutelySureYouWantToEmptyMediaRecyleBinRightNowImportantThisWillRemoveAllPreviousVersionsMediaItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouAbsolutelySureYouWantToEmptyMediaRecyleBinRightNowImportantThisWillRemoveAllPreviousVersionsMediaItemsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeleteThisStationExportQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteThisStationExportQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToEmptyMediaRecyleBinRightNowCannotBeUndoneQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToEmptyMediaRecyleBinRightNowCannotBeUndoneQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRemoveLinkBetweenThisLocation0GaldeLioLiveRoom1IfYouLaterWantToRePairWithRoomWillNeedToUseBrLiveText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveLinkBetweenThisLocation0GaldeLioLiveRoom1IfYouLaterWantToRePairWithRoomWillNeedToUseBrLiveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToStartHousekeepingRunNowQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToStartHousekeepingRunNowQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AssociatedMyriadNewsV6DatabaseColonText() As String
            Get
                Return ResourceManager.GetString("AssociatedMyriadNewsV6DatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AssumeTheFilenameIsArtistTitleText() As String
            Get
                Return ResourceManager.GetString("AssumeTheFilenameIsArtistTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AssumeTheFilenameIsTitleArtistText() As String
            Get
                Return ResourceManager.GetString("AssumeTheFilenameIsTitleArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AStationIsATotallySeparateStationDbSettingsInfoText() As String
            Get
                Return ResourceManager.GetString("AStationIsATotallySeparateStationDbSettingsInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AtColonText() As String
            Get
                Return ResourceManager.GetString("AtColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AudioFormatForNewFilesColonText() As String
            Get
                Return ResourceManager.GetString("AudioFormatForNewFilesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyAddSongsFromSettingsForCurrentHourInScheduleClockAssignmentGridText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyAddSongsFromSettingsForCurrentHourInScheduleClockAssignmentGridText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyCreatePreviewFilesAfterImportingNewAudioText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyCreatePreviewFilesAfterImportingNewAudioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyCreatePreviewFilesWhileRecordingNewAudioText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyCreatePreviewFilesWhileRecordingNewAudioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyDeleteItemsThatHavePassedTheirDeletionDateAndMoveThemToTheRecycledFolderText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyDeleteItemsThatHavePassedTheirDeletionDateAndMoveThemToTheRecycledFolderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyRemoveDeletedItemsFromTheRecycledFolderAfterColonText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyRemoveDeletedItemsFromTheRecycledFolderAfterColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyRemoveLogItemsAfterColonText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyRemoveLogItemsAfterColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyRemoveSilenceFromTheStartOfImportedFilesAutoTopText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyRemoveSilenceFromTheStartOfImportedFilesAutoTopText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyRemoveSplitAdvertBreaksFromDatabaseAfterColonText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyRemoveSplitAdvertBreaksFromDatabaseAfterColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyRunScheduleWarningsReportMissingItemsUnderrunningHoursAfterSchedulingImportingMainLogsText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyRunScheduleWarningsReportMissingItemsUnderrunningHoursAfterSchedulingImportingMainLogsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyScheduleImportMainLogsColonText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyScheduleImportMainLogsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallySetTheExternalReferenceToASuitableUniqueValueForAllNewMediaText() As String
            Get
                Return ResourceManager.GetString("AutomaticallySetTheExternalReferenceToASuitableUniqueValueForAllNewMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallySettingTheExternalReferenceText() As String
            Get
                Return ResourceManager.GetString("AutomaticallySettingTheExternalReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyStoreLocationInformationForEachItemEGWikipediaPageEtcText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyStoreLocationInformationForEachItemEGWikipediaPageEtcText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticExtroDetectionColonText() As String
            Get
                Return ResourceManager.GetString("AutomaticExtroDetectionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticExtroDetectionThresholdColonText() As String
            Get
                Return ResourceManager.GetString("AutomaticExtroDetectionThresholdColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticScheduleManagementColonText() As String
            Get
                Return ResourceManager.GetString("AutomaticScheduleManagementColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoTopDetectionThresholdColonText() As String
            Get
                Return ResourceManager.GetString("AutoTopDetectionThresholdColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoTopSettingsColonText() As String
            Get
                Return ResourceManager.GetString("AutoTopSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AzureDeploymentNameColonText() As String
            Get
                Return ResourceManager.GetString("AzureDeploymentNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AzureOpenaiApiKeyColonText() As String
            Get
                Return ResourceManager.GetString("AzureOpenaiApiKeyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AzureOpenaiEndpointColonText() As String
            Get
                Return ResourceManager.GetString("AzureOpenaiEndpointColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AzureRegionColonText() As String
            Get
                Return ResourceManager.GetString("AzureRegionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AzureSubscriptionKeyColonText() As String
            Get
                Return ResourceManager.GetString("AzureSubscriptionKeyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BasicHardwareControlledSplitPlayoutAdvertsOnlyColonText() As String
            Get
                Return ResourceManager.GetString("BasicHardwareControlledSplitPlayoutAdvertsOnlyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GaldeLioLtdAssumesNoLiabilityForContentCreatedByThirdPartyServicesText() As String
            Get
                Return ResourceManager.GetString("GaldeLioLtdAssumesNoLiabilityForContentCreatedByThirdPartyServicesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ByDefaultFadeOutNonSongItemsThatPrecedeVoiceTrackWhenNextItemStartsText() As String
            Get
                Return ResourceManager.GetString("ByDefaultFadeOutNonSongItemsThatPrecedeVoiceTrackWhenNextItemStartsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ByDefaultFadeOutSongsThatPrecedeVoiceTrackWhenNextItemStartsText() As String
            Get
                Return ResourceManager.GetString("ByDefaultFadeOutSongsThatPrecedeVoiceTrackWhenNextItemStartsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotRemoveLastMediaRangeAsYouHaveToHaveAtLeast1RangeText() As String
            Get
                Return ResourceManager.GetString("CannotRemoveLastMediaRangeAsYouHaveToHaveAtLeast1RangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanOnlyRemoveLastItemFromCustomMediaFieldsListText() As String
            Get
                Return ResourceManager.GetString("CanOnlyRemoveLastItemFromCustomMediaFieldsListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CautionUseOnlineGptServicesForScriptGenerationMayYieldUnpredictableOutcomesText() As String
            Get
                Return ResourceManager.GetString("CautionUseOnlineGptServicesForScriptGenerationMayYieldUnpredictableOutcomesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeUkMetOfficeApiKeyText() As String
            Get
                Return ResourceManager.GetString("ChangeUkMetOfficeApiKeyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangingTheseAddressesCouldAffectYourMyriadSystemConsultTechSupportText() As String
            Get
                Return ResourceManager.GetString("ChangingTheseAddressesCouldAffectYourMyriadSystemConsultTechSupportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChatGptScriptEngineColonText() As String
            Get
                Return ResourceManager.GetString("ChatGptScriptEngineColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearAllInfoAboutArtistSocialMediaLinksEtcText() As String
            Get
                Return ResourceManager.GetString("ClearAllInfoAboutArtistSocialMediaLinksEtcText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearArtistExtInfoPrompt1QuestionText() As String
            Get
                Return ResourceManager.GetString("ClearArtistExtInfoPrompt1QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearArtistExtInfoPrompt2QuestionText() As String
            Get
                Return ResourceManager.GetString("ClearArtistExtInfoPrompt2QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearDeletedMediaQuestionConfirmPart1Text() As String
            Get
                Return ResourceManager.GetString("ClearDeletedMediaQuestionConfirmPart1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearDeletedMediaQuestionConfirmPart2Text() As String
            Get
                Return ResourceManager.GetString("ClearDeletedMediaQuestionConfirmPart2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearDeletedMediaQuestionConfirmPart3Text() As String
            Get
                Return ResourceManager.GetString("ClearDeletedMediaQuestionConfirmPart3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearDeletedMediaQuestionPart1Text() As String
            Get
                Return ResourceManager.GetString("ClearDeletedMediaQuestionPart1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearDeletedMediaQuestionPart2Text() As String
            Get
                Return ResourceManager.GetString("ClearDeletedMediaQuestionPart2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearDeletedMediaQuestionPart3Text() As String
            Get
                Return ResourceManager.GetString("ClearDeletedMediaQuestionPart3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearingThisInformationRemovesAnyAmbiguityAndMeansThatOnlyTheAttributesFromStationZeroAreLeftInTheDatabaseText() As String
            Get
                Return ResourceManager.GetString("ClearingThisInformationRemovesAnyAmbiguityAndMeansThatOnlyTheAttributesFromStationZeroAreLeftInTheDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearNowPlayingInfoCurrentItemHasStopEndingHasCompletedText() As String
            Get
                Return ResourceManager.GetString("ClearNowPlayingInfoCurrentItemHasStopEndingHasCompletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickHereToSeeMoreInformationAboutFuturiIntegrationText() As String
            Get
                Return ResourceManager.GetString("ClickHereToSeeMoreInformationAboutFuturiIntegrationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickHereToSeeMoreInformationAboutMetOfficeWeatherDatahubText() As String
            Get
                Return ResourceManager.GetString("ClickHereToSeeMoreInformationAboutMetOfficeWeatherDatahubText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickOnIconForMoreInfoAboutSettingUpStationReplicationUsingReferencesText() As String
            Get
                Return ResourceManager.GetString("ClickOnIconForMoreInfoAboutSettingUpStationReplicationUsingReferencesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickToRemoveTheConnectionToTheGaldeLioLiveRoomTooltip() As String
            Get
                Return ResourceManager.GetString("ClickToRemoveTheConnectionToTheGaldeLioLiveRoomTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClientSecretColonText() As String
            Get
                Return ResourceManager.GetString("ClientSecretColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandOptionsColonText() As String
            Get
                Return ResourceManager.GetString("CommandOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommaSeparatedListWordsThatDescribePresentationStyleForThisLinkEGWarmFriendlyText() As String
            Get
                Return ResourceManager.GetString("CommaSeparatedListWordsThatDescribePresentationStyleForThisLinkEGWarmFriendlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ComputerNameIpAddressText() As String
            Get
                Return ResourceManager.GetString("ComputerNameIpAddressText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ComputerNameTcpIpAddressColonText() As String
            Get
                Return ResourceManager.GetString("ComputerNameTcpIpAddressColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConfigureMyriadDatabaseToWorkWithAudioIn3rdPartyPlayoutSystemsText() As String
            Get
                Return ResourceManager.GetString("ConfigureMyriadDatabaseToWorkWithAudioIn3rdPartyPlayoutSystemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConfigureTheMyriadDatabaseToUseAudioStoredInMyriadPlayoutCanAlsoSendLogsToOtherPlayoutSystemsText() As String
            Get
                Return ResourceManager.GetString("ConfigureTheMyriadDatabaseToUseAudioStoredInMyriadPlayoutCanAlsoSendLogsToOtherPlayoutSystemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToOtherSplitStationsRunningOnOtherComputersColonText() As String
            Get
                Return ResourceManager.GetString("ConnectingToOtherSplitStationsRunningOnOtherComputersColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionToOtherMyriadSoftwareColonText() As String
            Get
                Return ResourceManager.GetString("ConnectionToOtherMyriadSoftwareColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectToMyriadPlayoutSplitStationOverNetworkToActAsThisSplitsSplitControllerColonText() As String
            Get
                Return ResourceManager.GetString("ConnectToMyriadPlayoutSplitStationOverNetworkToActAsThisSplitsSplitControllerColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectToOneOrMoreSplitStationsColonText() As String
            Get
                Return ResourceManager.GetString("ConnectToOneOrMoreSplitStationsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectToParentStationColonText() As String
            Get
                Return ResourceManager.GetString("ConnectToParentStationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConsiderFadingBasicMediaItemsText() As String
            Get
                Return ResourceManager.GetString("ConsiderFadingBasicMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConsiderFadingSongsText() As String
            Get
                Return ResourceManager.GetString("ConsiderFadingSongsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactBrHelloForStationEnablerUpgradeInfoText() As String
            Get
                Return ResourceManager.GetString("ContactBrHelloForStationEnablerUpgradeInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyExportFileLocationText() As String
            Get
                Return ResourceManager.GetString("CopyExportFileLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyExportTemplateText() As String
            Get
                Return ResourceManager.GetString("CopyExportTemplateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingWeatherWatcherExportPathToClipboardText() As String
            Get
                Return ResourceManager.GetString("CopyingWeatherWatcherExportPathToClipboardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingWeatherWatcherExportTemplateToClipboardText() As String
            Get
                Return ResourceManager.GetString("CopyingWeatherWatcherExportTemplateToClipboardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyOutputFileLocationForCurrentStationText() As String
            Get
                Return ResourceManager.GetString("CopyOutputFileLocationForCurrentStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateDetailedDiagnosticLogsDuringSchedulingText() As String
            Get
                Return ResourceManager.GetString("CreateDetailedDiagnosticLogsDuringSchedulingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSnapshotDatabaseSettingsAlthoughYourSettingsHaveBeenSuccessfullySavedToDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSnapshotDatabaseSettingsAlthoughYourSettingsHaveBeenSuccessfullySavedToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingSnapshotStationSettingsAlthoughYourSettingsHaveBeenSuccessfullySavedToDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSnapshotStationSettingsAlthoughYourSettingsHaveBeenSuccessfullySavedToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingStationText() As String
            Get
                Return ResourceManager.GetString("CreatingStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CredentialsHaveBeenImportedTooltip() As String
            Get
                Return ResourceManager.GetString("CredentialsHaveBeenImportedTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CueFileFormatColonText() As String
            Get
                Return ResourceManager.GetString("CueFileFormatColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomMediaFieldsAreShownOnOtherTabInMediaEditorYouMustHaveAtLeastSixText() As String
            Get
                Return ResourceManager.GetString("CustomMediaFieldsAreShownOnOtherTabInMediaEditorYouMustHaveAtLeastSixText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomMediaFieldsColonText() As String
            Get
                Return ResourceManager.GetString("CustomMediaFieldsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomNotificationEventsAndSubscribersColonText() As String
            Get
                Return ResourceManager.GetString("CustomNotificationEventsAndSubscribersColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomTabOptionsColonText() As String
            Get
                Return ResourceManager.GetString("CustomTabOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseBasicConfigurationAndOptionsColonText() As String
            Get
                Return ResourceManager.GetString("DatabaseBasicConfigurationAndOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseConnectionsText() As String
            Get
                Return ResourceManager.GetString("DatabaseConnectionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseEnablerCodeHasExpiredTooltip() As String
            Get
                Return ResourceManager.GetString("DatabaseEnablerCodeHasExpiredTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseItemHistoryColonText() As String
            Get
                Return ResourceManager.GetString("DatabaseItemHistoryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseSettingsWindowTitleText() As String
            Get
                Return ResourceManager.GetString("DatabaseSettingsWindowTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DaysToDisplayColonText() As String
            Get
                Return ResourceManager.GetString("DaysToDisplayColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultExportFilenameFormatColonText() As String
            Get
                Return ResourceManager.GetString("DefaultExportFilenameFormatColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultNowPlayingImageFilenameColonText() As String
            Get
                Return ResourceManager.GetString("DefaultNowPlayingImageFilenameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DelayCueingNextItemUntilCurrentItemText() As String
            Get
                Return ResourceManager.GetString("DelayCueingNextItemUntilCurrentItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DelaySchedulingImportingAdvertsUntilDuringLastFewItemsPreviousHourText() As String
            Get
                Return ResourceManager.GetString("DelaySchedulingImportingAdvertsUntilDuringLastFewItemsPreviousHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingItemsFromTheMediaWallColonText() As String
            Get
                Return ResourceManager.GetString("DeletingItemsFromTheMediaWallColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DetectExtrosWhenRecordingNewAudioText() As String
            Get
                Return ResourceManager.GetString("DetectExtrosWhenRecordingNewAudioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayInformationAboutSubscriberStringFormatTooltip() As String
            Get
                Return ResourceManager.GetString("DisplayInformationAboutSubscriberStringFormatTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingInfoAboutAvailableVoicesText() As String
            Get
                Return ResourceManager.GetString("DisplayingInfoAboutAvailableVoicesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayTitlesFromMediaItemsInPreferenceToTitlesInScheduledLogText() As String
            Get
                Return ResourceManager.GetString("DisplayTitlesFromMediaItemsInPreferenceToTitlesInScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoNotAllowAnyItemsToBeFadedEarlyDuringNormalOperationText() As String
            Get
                Return ResourceManager.GetString("DoNotAllowAnyItemsToBeFadedEarlyDuringNormalOperationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontAutomaticallyAddAnyItemsToLogText() As String
            Get
                Return ResourceManager.GetString("DontAutomaticallyAddAnyItemsToLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadDisplaySongfactsFromGaldeLioForSelectedMediaLogItemsInSmartinfoViewsText() As String
            Get
                Return ResourceManager.GetString("DownloadDisplaySongfactsFromGaldeLioForSelectedMediaLogItemsInSmartinfoViewsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadImagesForEachDisplayedItemText() As String
            Get
                Return ResourceManager.GetString("DownloadImagesForEachDisplayedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingListLandsFromApiMetNoText() As String
            Get
                Return ResourceManager.GetString("DownloadingListLandsFromApiMetNoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingListMscSiteCodesFromCollaborationCmcEcGcCaText() As String
            Get
                Return ResourceManager.GetString("DownloadingListMscSiteCodesFromCollaborationCmcEcGcCaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingSiteListFromMetofficeWebsiteText() As String
            Get
                Return ResourceManager.GetString("DownloadingSiteListFromMetofficeWebsiteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadLatestGptOptimisationsText() As String
            Get
                Return ResourceManager.GetString("DownloadLatestGptOptimisationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadListVoicesFromElevenlabsText() As String
            Get
                Return ResourceManager.GetString("DownloadListVoicesFromElevenlabsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadSiteListText() As String
            Get
                Return ResourceManager.GetString("DownloadSiteListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadsLatestConfigToOptimiseResultsFromGptServicesText() As String
            Get
                Return ResourceManager.GetString("DownloadsLatestConfigToOptimiseResultsFromGptServicesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouUnderstandInformationAboveAreHappyToAcceptRisksUsingGptServiceQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouUnderstandInformationAboveAreHappyToAcceptRisksUsingGptServiceQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToCopyAllExistingMediaCategoryAndOtherAttributesAsWellAsRestrictionsFromAnExistingStationIntoThisNewStationQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToCopyAllExistingMediaCategoryAndOtherAttributesAsWellAsRestrictionsFromAnExistingStationIntoThisNewStationQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DropAnyPrecedingLinkText() As String
            Get
                Return ResourceManager.GetString("DropAnyPrecedingLinkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DropLastItemFromLongestContinuousRunText() As String
            Get
                Return ResourceManager.GetString("DropLastItemFromLongestContinuousRunText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DumpSplitItemsWhenPressingGoDuringSplitPlaybackText() As String
            Get
                Return ResourceManager.GetString("DumpSplitItemsWhenPressingGoDuringSplitPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EachExternalReferenceMustBeUniqueAndCanOnlyBeUsedOnASingleMediaItemText() As String
            Get
                Return ResourceManager.GetString("EachExternalReferenceMustBeUniqueAndCanOnlyBeUsedOnASingleMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditConnectionTooltip() As String
            Get
                Return ResourceManager.GetString("EditConnectionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditExportTooltip() As String
            Get
                Return ResourceManager.GetString("EditExportTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditingThisListOnlyRecommendedForAdvancedUsersCouldCauseInstabilityText() As String
            Get
                Return ResourceManager.GetString("EditingThisListOnlyRecommendedForAdvancedUsersCouldCauseInstabilityText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditListText() As String
            Get
                Return ResourceManager.GetString("EditListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditStationSettingsValueText() As String
            Get
                Return ResourceManager.GetString("EditStationSettingsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditThisStationsDetailsAndSetStationEnablerCodeTooltip() As String
            Get
                Return ResourceManager.GetString("EditThisStationsDetailsAndSetStationEnablerCodeTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditThisStationsSettingsTooltip() As String
            Get
                Return ResourceManager.GetString("EditThisStationsSettingsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EgAGpt4BasedDeploymentText() As String
            Get
                Return ResourceManager.GetString("EgAGpt4BasedDeploymentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EgNorwegianBokmalText() As String
            Get
                Return ResourceManager.GetString("EgNorwegianBokmalText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ElevenlabsApiKeyColonText() As String
            Get
                Return ResourceManager.GetString("ElevenlabsApiKeyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EmptyNowText() As String
            Get
                Return ResourceManager.GetString("EmptyNowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EmptyTheRecycleBinOfAllContentsNowText() As String
            Get
                Return ResourceManager.GetString("EmptyTheRecycleBinOfAllContentsNowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableExternalOpenAndRelatedCommandsToLaunchOtherAppsFromTheCommandScriptsText() As String
            Get
                Return ResourceManager.GetString("EnableExternalOpenAndRelatedCommandsToLaunchOtherAppsFromTheCommandScriptsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableListenerRequestsCheckBoxText() As String
            Get
                Return ResourceManager.GetString("EnableListenerRequestsCheckBoxText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableTimeStretchingShrinkingSongsColonText() As String
            Get
                Return ResourceManager.GetString("EnableTimeStretchingShrinkingSongsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableVirtualCategorySchedulingRequiresMyriadScheduleProDatabaseMustHaveEnhancedSchedulingFeaturesTurnedOnText() As String
            Get
                Return ResourceManager.GetString("EnableVirtualCategorySchedulingRequiresMyriadScheduleProDatabaseMustHaveEnhancedSchedulingFeaturesTurnedOnText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableWaveformPreviewFilesText() As String
            Get
                Return ResourceManager.GetString("EnableWaveformPreviewFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndItemColonText() As String
            Get
                Return ResourceManager.GetString("EndItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndSongFadingColonText() As String
            Get
                Return ResourceManager.GetString("EndSongFadingColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExampleFilenameColonText() As String
            Get
                Return ResourceManager.GetString("ExampleFilenameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExperimentalFeatureColonText() As String
            Get
                Return ResourceManager.GetString("ExperimentalFeatureColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFormatCurrentDateInLongFormatText() As String
            Get
                Return ResourceManager.GetString("ExportFormatCurrentDateInLongFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFormatCurrentDateInShortFormatText() As String
            Get
                Return ResourceManager.GetString("ExportFormatCurrentDateInShortFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFormatCurrentDateInYyyyMmDdText() As String
            Get
                Return ResourceManager.GetString("ExportFormatCurrentDateInYyyyMmDdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFormatCurrentDateTimeInXMLFormatText() As String
            Get
                Return ResourceManager.GetString("ExportFormatCurrentDateTimeInXMLFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFormatCurrentGMTDateTimeInXMLFormatText() As String
            Get
                Return ResourceManager.GetString("ExportFormatCurrentGMTDateTimeInXMLFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFormatCurrentTimeInHhMmSsFormatText() As String
            Get
                Return ResourceManager.GetString("ExportFormatCurrentTimeInHhMmSsFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFormatExternalReferenceText() As String
            Get
                Return ResourceManager.GetString("ExportFormatExternalReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFormatItemArtistsText() As String
            Get
                Return ResourceManager.GetString("ExportFormatItemArtistsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFormatItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("ExportFormatItemDescriptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFormatItemTitleText() As String
            Get
                Return ResourceManager.GetString("ExportFormatItemTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportFormatMediaIdText() As String
            Get
                Return ResourceManager.GetString("ExportFormatMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportTransportFilesWithTheMediaItemDirectlyInItsOwnFormatText() As String
            Get
                Return ResourceManager.GetString("ExportTransportFilesWithTheMediaItemDirectlyInItsOwnFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportTransportFilesWithTheMediaUsingADifferentFormatText() As String
            Get
                Return ResourceManager.GetString("ExportTransportFilesWithTheMediaUsingADifferentFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeAsMuchAsPossibleFromLastItemBeforeAnyOthersColonText() As String
            Get
                Return ResourceManager.GetString("FadeAsMuchAsPossibleFromLastItemBeforeAnyOthersColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeCurrentItemAfterGoPressedTakeColonText() As String
            Get
                Return ResourceManager.GetString("FadeCurrentItemAfterGoPressedTakeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeDurationsColonText() As String
            Get
                Return ResourceManager.GetString("FadeDurationsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeLittleFromEveryItemThenFadeAnyExtraStillNeededFromLastItemColonText() As String
            Get
                Return ResourceManager.GetString("FadeLittleFromEveryItemThenFadeAnyExtraStillNeededFromLastItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeOutWhenPressingplayToStartNextTakeColonText() As String
            Get
                Return ResourceManager.GetString("FadeOutWhenPressingplayToStartNextTakeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadeVeryLastItemRegardlessItsEndingTypeOverridingAboveOptionsText() As String
            Get
                Return ResourceManager.GetString("FadeVeryLastItemRegardlessItsEndingTypeOverridingAboveOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadingEarlyRulesColonText() As String
            Get
                Return ResourceManager.GetString("FadingEarlyRulesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadingOutItemsOnceTheyHaveReachedTheirExtrosText() As String
            Get
                Return ResourceManager.GetString("FadingOutItemsOnceTheyHaveReachedTheirExtrosText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadingSettingsColonText() As String
            Get
                Return ResourceManager.GetString("FadingSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FeaturesText() As String
            Get
                Return ResourceManager.GetString("FeaturesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FieldTypeText() As String
            Get
                Return ResourceManager.GetString("FieldTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FilenameDateFormatColonText() As String
            Get
                Return ResourceManager.GetString("FilenameDateFormatColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FilenameSuffixColonText() As String
            Get
                Return ResourceManager.GetString("FilenameSuffixColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FollowingSettingsDetermineHowLogPlaybackRunsToTimeUsingAutofadeText() As String
            Get
                Return ResourceManager.GetString("FollowingSettingsDetermineHowLogPlaybackRunsToTimeUsingAutofadeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForceAnyRemainingNonScheduledAdvertsIntoAnyAvailableBreakText() As String
            Get
                Return ResourceManager.GetString("ForceAnyRemainingNonScheduledAdvertsIntoAnyAvailableBreakText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForecastPeriodColonText() As String
            Get
                Return ResourceManager.GetString("ForecastPeriodColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForExampleCategoryTypeRequirementsRequiredForSomeSimulcastScenariosText() As String
            Get
                Return ResourceManager.GetString("ForExampleCategoryTypeRequirementsRequiredForSomeSimulcastScenariosText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForExampleYouMightNeedToReplicateStationAtThisSiteWithStationAtOtherSiteText() As String
            Get
                Return ResourceManager.GetString("ForExampleYouMightNeedToReplicateStationAtThisSiteWithStationAtOtherSiteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ForNextColonText() As String
            Get
                Return ResourceManager.GetString("ForNextColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeographicLatitudeColonText() As String
            Get
                Return ResourceManager.GetString("GeographicLatitudeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeographicLocationColonText() As String
            Get
                Return ResourceManager.GetString("GeographicLocationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetHelpAndMoreInfoAboutReplicationTooltip() As String
            Get
                Return ResourceManager.GetString("GetHelpAndMoreInfoAboutReplicationTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetHelpMoreInformationAboutExportingLogFilesTooltip() As String
            Get
                Return ResourceManager.GetString("GetHelpMoreInformationAboutExportingLogFilesTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GoogleCredentialsColonText() As String
            Get
                Return ResourceManager.GetString("GoogleCredentialsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HookOptionsColonText() As String
            Get
                Return ResourceManager.GetString("HookOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HousekeepingRunsAutomaticallyEveryFewHoursButThisWillStartTheProcessRunningNowText() As String
            Get
                Return ResourceManager.GetString("HousekeepingRunsAutomaticallyEveryFewHoursButThisWillStartTheProcessRunningNowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HowManySecondsInAdvanceShouldLogAutomaticallyCreateVoiceLinksColonText() As String
            Get
                Return ResourceManager.GetString("HowManySecondsInAdvanceShouldLogAutomaticallyCreateVoiceLinksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfTheFileDoesntContainTitlingInformationColonText() As String
            Get
                Return ResourceManager.GetString("IfTheFileDoesntContainTitlingInformationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IfYouClearThisInformationThenTheNextTimeAnAnywhereUserGoesToImportASongLinkAdvertText() As String
            Get
                Return ResourceManager.GetString("IfYouClearThisInformationThenTheNextTimeAnAnywhereUserGoesToImportASongLinkAdvertText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportFromLogFilesThenFallbackOnMyriadScheduleInAnEmergencyText() As String
            Get
                Return ResourceManager.GetString("ImportFromLogFilesThenFallbackOnMyriadScheduleInAnEmergencyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportingGoogleCredentialsFileIntoValueText() As String
            Get
                Return ResourceManager.GetString("ImportingGoogleCredentialsFileIntoValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportLogsFromLogFilesText() As String
            Get
                Return ResourceManager.GetString("ImportLogsFromLogFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportLogsUseDestHourOffsetText() As String
            Get
                Return ResourceManager.GetString("ImportLogsUseDestHourOffsetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportMainScheduledLogSongJinglesEtcFromLogFilesColonText() As String
            Get
                Return ResourceManager.GetString("ImportMainScheduledLogSongJinglesEtcFromLogFilesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IncidentRadiusColonText() As String
            Get
                Return ResourceManager.GetString("IncidentRadiusColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Include5DayForecastText() As String
            Get
                Return ResourceManager.GetString("Include5DayForecastText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Include5DayShippingForecastText() As String
            Get
                Return ResourceManager.GetString("Include5DayShippingForecastText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IncludeCurrentForecastText() As String
            Get
                Return ResourceManager.GetString("IncludeCurrentForecastText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IncludeCurrentShippingForecastText() As String
            Get
                Return ResourceManager.GetString("IncludeCurrentShippingForecastText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IncludeHiddenLocationsText() As String
            Get
                Return ResourceManager.GetString("IncludeHiddenLocationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IncludeTransportForLondonLineStatusText() As String
            Get
                Return ResourceManager.GetString("IncludeTransportForLondonLineStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InformationThisMustBeSetToSameValueOnMainStationThatControllingSplitsAlsoOnAllSplitsThatArePartThatStationsOutputText() As String
            Get
                Return ResourceManager.GetString("InformationThisMustBeSetToSameValueOnMainStationThatControllingSplitsAlsoOnAllSplitsThatArePartThatStationsOutputText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InternetServicesUrlsColonText() As String
            Get
                Return ResourceManager.GetString("InternetServicesUrlsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemSelectionCriteriaColonText() As String
            Get
                Return ResourceManager.GetString("ItemSelectionCriteriaColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property KeepAllItemsThatWereTestedRejectedThisCanHaveSignificantPerformanceImpactText() As String
            Get
                Return ResourceManager.GetString("KeepAllItemsThatWereTestedRejectedThisCanHaveSignificantPerformanceImpactText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property KeepSummaryListItemsTestedRejectedForEachPositionInScheduledLogForColonText() As String
            Get
                Return ResourceManager.GetString("KeepSummaryListItemsTestedRejectedForEachPositionInScheduledLogForColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property KilometersText() As String
            Get
                Return ResourceManager.GetString("KilometersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LastUsedText() As String
            Get
                Return ResourceManager.GetString("LastUsedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LatestOptimisationsFromValueHaveBeenDownloadedWillBeUsedForFutureGptScriptsText() As String
            Get
                Return ResourceManager.GetString("LatestOptimisationsFromValueHaveBeenDownloadedWillBeUsedForFutureGptScriptsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkingMediaItemsToAnAudioFileIsOptionalText() As String
            Get
                Return ResourceManager.GetString("LinkingMediaItemsToAnAudioFileIsOptionalText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListenerRequestArtistSeparationEnabledCheckboxText() As String
            Get
                Return ResourceManager.GetString("ListenerRequestArtistSeparationEnabledCheckboxText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListenerRequestOptionsText() As String
            Get
                Return ResourceManager.GetString("ListenerRequestOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListenerRequestsNeedBRAPIKeyWarningText() As String
            Get
                Return ResourceManager.GetString("ListenerRequestsNeedBRAPIKeyWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListenerRequestSongSeparationEnabledCheckboxText() As String
            Get
                Return ResourceManager.GetString("ListenerRequestSongSeparationEnabledCheckboxText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LiveRoomText() As String
            Get
                Return ResourceManager.GetString("LiveRoomText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalSplitsRunningWithinMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("LocalSplitsRunningWithinMyriadPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocationListDisplayFiltersColonText() As String
            Get
                Return ResourceManager.GetString("LocationListDisplayFiltersColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocationServicesAreDisabledOnThisDeviceSoLocationCannotBeFoundText() As String
            Get
                Return ResourceManager.GetString("LocationServicesAreDisabledOnThisDeviceSoLocationCannotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocationSmartinfoText() As String
            Get
                Return ResourceManager.GetString("LocationSmartinfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocationsRunningMyriadSoftwareColonText() As String
            Get
                Return ResourceManager.GetString("LocationsRunningMyriadSoftwareColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocationsText() As String
            Get
                Return ResourceManager.GetString("LocationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogDisplayPlaybackEditingOptionsColonText() As String
            Get
                Return ResourceManager.GetString("LogDisplayPlaybackEditingOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFileLocationTypeColonText() As String
            Get
                Return ResourceManager.GetString("LogFileLocationTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogImportExportText() As String
            Get
                Return ResourceManager.GetString("LogImportExportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogItemDisplayColonText() As String
            Get
                Return ResourceManager.GetString("LogItemDisplayColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogsDirectoriesColonText() As String
            Get
                Return ResourceManager.GetString("LogsDirectoriesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogsDirectoryColonText() As String
            Get
                Return ResourceManager.GetString("LogsDirectoryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogsLastSentColonText() As String
            Get
                Return ResourceManager.GetString("LogsLastSentColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogTransText() As String
            Get
                Return ResourceManager.GetString("LogTransText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainLogFormatsText() As String
            Get
                Return ResourceManager.GetString("MainLogFormatsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageDeploymentsText() As String
            Get
                Return ResourceManager.GetString("ManageDeploymentsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaximumExpectedDurationForSplitBreaksColonText() As String
            Get
                Return ResourceManager.GetString("MaximumExpectedDurationForSplitBreaksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaximumNumberOfMediaItemsColonText() As String
            Get
                Return ResourceManager.GetString("MaximumNumberOfMediaItemsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaximumNumberOfSearchResultsToReturnColonText() As String
            Get
                Return ResourceManager.GetString("MaximumNumberOfSearchResultsToReturnColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaximumNumberSecondsToFadeEachItemByColonText() As String
            Get
                Return ResourceManager.GetString("MaximumNumberSecondsToFadeEachItemByColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaximumNumberSecondsToFadeLastItemByColonText() As String
            Get
                Return ResourceManager.GetString("MaximumNumberSecondsToFadeLastItemByColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaximumNumberSecondsToOverlayVoiceLinkOverPreviousItemColonText() As String
            Get
                Return ResourceManager.GetString("MaximumNumberSecondsToOverlayVoiceLinkOverPreviousItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaCategorisationAndAttributeOptionsText() As String
            Get
                Return ResourceManager.GetString("MediaCategorisationAndAttributeOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaChangeInfoReplicationExplanationText() As String
            Get
                Return ResourceManager.GetString("MediaChangeInfoReplicationExplanationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaExternalReferenceOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MediaExternalReferenceOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaFieldInLogFileRefersToMediaItemsExternalReferenceInformationText() As String
            Get
                Return ResourceManager.GetString("MediaFieldInLogFileRefersToMediaItemsExternalReferenceInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemRangesColonText() As String
            Get
                Return ResourceManager.GetString("MediaItemRangesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemsAddedToScheduledLogWillOnlyBeConsideredForFadingIfColonText() As String
            Get
                Return ResourceManager.GetString("MediaItemsAddedToScheduledLogWillOnlyBeConsideredForFadingIfColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemsMustBeLinkedToAnAudioFileText() As String
            Get
                Return ResourceManager.GetString("MediaItemsMustBeLinkedToAnAudioFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemsOnlyHaveALengthAndAreNotLinkedToAFileText() As String
            Get
                Return ResourceManager.GetString("MediaItemsOnlyHaveALengthAndAreNotLinkedToAFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemTypeReservationsHaveBeenResetInDatabaseText() As String
            Get
                Return ResourceManager.GetString("MediaItemTypeReservationsHaveBeenResetInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemTypesConsiderationsWindowText() As String
            Get
                Return ResourceManager.GetString("MediaItemTypesConsiderationsWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MediaOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaPlaybackOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MediaPlaybackOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaRangeEndTooHighErrorText() As String
            Get
                Return ResourceManager.GetString("MediaRangeEndTooHighErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaRangesText() As String
            Get
                Return ResourceManager.GetString("MediaRangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaRecycleBinHasBeenEmptiedText() As String
            Get
                Return ResourceManager.GetString("MediaRecycleBinHasBeenEmptiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaSearchUrlsColonText() As String
            Get
                Return ResourceManager.GetString("MediaSearchUrlsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWallBasicOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MediaWallBasicOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MinimumSearchConfidenceColonText() As String
            Get
                Return ResourceManager.GetString("MinimumSearchConfidenceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MinimumSearchConfidenceDescriptionText() As String
            Get
                Return ResourceManager.GetString("MinimumSearchConfidenceDescriptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MinutesPastEachHourXx10ToXx50Text() As String
            Get
                Return ResourceManager.GetString("MinutesPastEachHourXx10ToXx50Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoreCreativeText() As String
            Get
                Return ResourceManager.GetString("MoreCreativeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoreInformationAboutAvailableVoicesText() As String
            Get
                Return ResourceManager.GetString("MoreInformationAboutAvailableVoicesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoreOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MoreOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MorePreciseText() As String
            Get
                Return ResourceManager.GetString("MorePreciseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveDeletedItemsToARecycledFolderText() As String
            Get
                Return ResourceManager.GetString("MoveDeletedItemsToARecycledFolderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustHaveAtLeast6MediaCustomFieldTypesText() As String
            Get
                Return ResourceManager.GetString("MustHaveAtLeast6MediaCustomFieldTypesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustHaveOneScheduleProStationToChangeDatabaseToOnlyBeUsedWith3RdPartyPlayoutText() As String
            Get
                Return ResourceManager.GetString("MustHaveOneScheduleProStationToChangeDatabaseToOnlyBeUsedWith3RdPartyPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCanUseAnExternalGptScriptGeneratorEgChatgptToAutomaticallyCreateOrReWriteScriptsColonText() As String
            Get
                Return ResourceManager.GetString("MyriadCanUseAnExternalGptScriptGeneratorEgChatgptToAutomaticallyCreateOrReWriteScriptsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadDatabaseSecurityDatabaseHousekeepingHaveBeenStartedWillRunInBackgroundText() As String
            Get
                Return ResourceManager.GetString("MyriadDatabaseSecurityDatabaseHousekeepingHaveBeenStartedWillRunInBackgroundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadItemTypeSettingsColonText() As String
            Get
                Return ResourceManager.GetString("MyriadItemTypeSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutBasedSplitOnRemoteComputerColonText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutBasedSplitOnRemoteComputerColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadScheduleSettingsColonText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadShutDownUnexpectedlyAutomaticallyRestartAfterColonText() As String
            Get
                Return ResourceManager.GetString("MyriadShutDownUnexpectedlyAutomaticallyRestartAfterColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoOptionsText() As String
            Get
                Return ResourceManager.GetString("NoOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRegionsWereDownloadedFromMetofficeWebsiteText() As String
            Get
                Return ResourceManager.GetString("NoRegionsWereDownloadedFromMetofficeWebsiteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSplitPlayoutText() As String
            Get
                Return ResourceManager.GetString("NoSplitPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteAutoSchedulingOnlyPerformedByOnAirComputerText() As String
            Get
                Return ResourceManager.GetString("NoteAutoSchedulingOnlyPerformedByOnAirComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteFullMyriadStationRunningEitherLocallyOrRemotelyCanAlsoAlwaysConnectToThisSplitBeItsSplitControllerNecessaryText() As String
            Get
                Return ResourceManager.GetString("NoteFullMyriadStationRunningEitherLocallyOrRemotelyCanAlsoAlwaysConnectToThisSplitBeItsSplitControllerNecessaryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteYouMayNeedToIncreaseNumberLogItemsAheadOnScheduledLogTabIfIncreaseThisToLongerDurationThanNormallyLoadedIntoDashboardText() As String
            Get
                Return ResourceManager.GetString("NoteYouMayNeedToIncreaseNumberLogItemsAheadOnScheduledLogTabIfIncreaseThisToLongerDurationThanNormallyLoadedIntoDashboardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteYouMustAlsoHaveEnteredYourGaldeLioApiKeyIntoEditStationDetailsWindowText() As String
            Get
                Return ResourceManager.GetString("NoteYouMustAlsoHaveEnteredYourGaldeLioApiKeyIntoEditStationDetailsWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotificationChannelsText() As String
            Get
                Return ResourceManager.GetString("NotificationChannelsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotificationEventsAndSubscribersColonText() As String
            Get
                Return ResourceManager.GetString("NotificationEventsAndSubscribersColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoVoiceInfoCouldBeDownloadedFromAzureCheckYourSubscriptionKeyStillHaveValidAccessText() As String
            Get
                Return ResourceManager.GetString("NoVoiceInfoCouldBeDownloadedFromAzureCheckYourSubscriptionKeyStillHaveValidAccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowPlayingDurationModeColonText() As String
            Get
                Return ResourceManager.GetString("NowPlayingDurationModeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowPlayingEnabledSendBreakInformationUsingTheseSettingsColonText() As String
            Get
                Return ResourceManager.GetString("NowPlayingEnabledSendBreakInformationUsingTheseSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowPlayingInformationOptionsColonText() As String
            Get
                Return ResourceManager.GetString("NowPlayingInformationOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberDaysAfterScheduledPlayoutToSetVoiceTracksToBeDeletedColonText() As String
            Get
                Return ResourceManager.GetString("NumberDaysAfterScheduledPlayoutToSetVoiceTracksToBeDeletedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberDaysAheadColonText() As String
            Get
                Return ResourceManager.GetString("NumberDaysAheadColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberHoursAheadColonText() As String
            Get
                Return ResourceManager.GetString("NumberHoursAheadColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberHoursAheadToCheckBreakLengthsColonText() As String
            Get
                Return ResourceManager.GetString("NumberHoursAheadToCheckBreakLengthsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberHoursAheadToCheckColonText() As String
            Get
                Return ResourceManager.GetString("NumberHoursAheadToCheckColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberItemsAheadToFullyCueIntoPlayersText() As String
            Get
                Return ResourceManager.GetString("NumberItemsAheadToFullyCueIntoPlayersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberItemsAheadToPreCueAndShowInDashboardText() As String
            Get
                Return ResourceManager.GetString("NumberItemsAheadToPreCueAndShowInDashboardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberNextItemsToSendColonText() As String
            Get
                Return ResourceManager.GetString("NumberNextItemsToSendColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberSecondsToLeaveBetweenEndVoiceLinkIntroEndNextItemColonText() As String
            Get
                Return ResourceManager.GetString("NumberSecondsToLeaveBetweenEndVoiceLinkIntroEndNextItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OcpCurrentWithBracketsText() As String
            Get
                Return ResourceManager.GetString("OcpCurrentWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OcpNextWithBracketsText() As String
            Get
                Return ResourceManager.GetString("OcpNextWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyAllowItemsWithFadeOrSlowFadeEndingsToBeFadedEarlyText() As String
            Get
                Return ResourceManager.GetString("OnlyAllowItemsWithFadeOrSlowFadeEndingsToBeFadedEarlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyAutoHookAsFarAsNextAutoHookText() As String
            Get
                Return ResourceManager.GetString("OnlyAutoHookAsFarAsNextAutoHookText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyFtpOrFtpsProtocolsAreSupportedWhenImportingMainScheduledLogsFromAnFtpServerText() As String
            Get
                Return ResourceManager.GetString("OnlyFtpOrFtpsProtocolsAreSupportedWhenImportingMainScheduledLogsFromAnFtpServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyShowMyriadPlayoutLocationsText() As String
            Get
                Return ResourceManager.GetString("OnlyShowMyriadPlayoutLocationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenaiApiKeyColonText() As String
            Get
                Return ResourceManager.GetString("OpenaiApiKeyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenaiModelColonText() As String
            Get
                Return ResourceManager.GetString("OpenaiModelColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenHereComPortalText() As String
            Get
                Return ResourceManager.GetString("OpenHereComPortalText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToRemoveAllArtistsExternalInformationText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToRemoveAllArtistsExternalInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToDatabaseToResetMediaItemTypeReservationsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToResetMediaItemTypeReservationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningConnectionToTheDatabaseToRemoveTheDisusedCategoryAttributeAssignments() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToTheDatabaseToRemoveTheDisusedCategoryAttributeAssignments", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OptionalUseThisFieldToSpecifyASpecificNameIPAddressToUseToConnectToThisLocationTooltip() As String
            Get
                Return ResourceManager.GetString("OptionalUseThisFieldToSpecifyASpecificNameIPAddressToUseToConnectToThisLocationTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OptionsWhenConnectedToSplitColonText() As String
            Get
                Return ResourceManager.GetString("OptionsWhenConnectedToSplitColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OverrideDefaultStationNameText() As String
            Get
                Return ResourceManager.GetString("OverrideDefaultStationNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OverrideDefaultStationTaglineText() As String
            Get
                Return ResourceManager.GetString("OverrideDefaultStationTaglineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OverrideTheNormalRecyclingSettingsTooltip() As String
            Get
                Return ResourceManager.GetString("OverrideTheNormalRecyclingSettingsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OverTimeThisCanLeadToSmallNumbersOfEmptyMediaItemsInTheMediaWallThatWillNeverBeSuggestedText() As String
            Get
                Return ResourceManager.GetString("OverTimeThisCanLeadToSmallNumbersOfEmptyMediaItemsInTheMediaWallThatWillNeverBeSuggestedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PeriodColonText() As String
            Get
                Return ResourceManager.GetString("PeriodColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PermanentlyDeleteItemsImmediatelyText() As String
            Get
                Return ResourceManager.GetString("PermanentlyDeleteItemsImmediatelyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayTheNextItemWhenTheCurrentHasFadedToText() As String
            Get
                Return ResourceManager.GetString("PlayTheNextItemWhenTheCurrentHasFadedToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PostcodeValueCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("PostcodeValueCouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreImportAnySplitBreakDurationsFromLogFilesDuringAdvertLogMergeText() As String
            Get
                Return ResourceManager.GetString("PreImportAnySplitBreakDurationsFromLogFilesDuringAdvertLogMergeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PresentationStyleKeywordsColonText() As String
            Get
                Return ResourceManager.GetString("PresentationStyleKeywordsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreserveAnySchedulingAttributesThatAreReadFromLogFilesText() As String
            Get
                Return ResourceManager.GetString("PreserveAnySchedulingAttributesThatAreReadFromLogFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProviderColonText() As String
            Get
                Return ResourceManager.GetString("ProviderColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProvinceColonText() As String
            Get
                Return ResourceManager.GetString("ProvinceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublicTransportColonText() As String
            Get
                Return ResourceManager.GetString("PublicTransportColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QaeRecalculationThresholdText() As String
            Get
                Return ResourceManager.GetString("QaeRecalculationThresholdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RangeStartToEndOverlapsWithOtherRangesText() As String
            Get
                Return ResourceManager.GetString("RangeStartToEndOverlapsWithOtherRangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingCategoriesAndAttributesEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingCategoriesAndAttributesEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationSettingsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingStationSettingsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingStationSettingsFromDatabaseForStationValueErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingStationSettingsFromDatabaseForStationValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadListenerVoteInfoFromGaldeLioRequiresYourApiKeyToBeEnteredInEditStationDetailsWindowText() As String
            Get
                Return ResourceManager.GetString("ReadListenerVoteInfoFromGaldeLioRequiresYourApiKeyToBeEnteredInEditStationDetailsWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecentPlayMinDuration10SecondsWarningText() As String
            Get
                Return ResourceManager.GetString("RecentPlayMinDuration10SecondsWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecFileSuffixColonText() As String
            Get
                Return ResourceManager.GetString("RecFileSuffixColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecycleOverrideText() As String
            Get
                Return ResourceManager.GetString("RecycleOverrideText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshTheLocationsListUsingTheseFilterOptionsText() As String
            Get
                Return ResourceManager.GetString("RefreshTheLocationsListUsingTheseFilterOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteAudioFormatsColonText() As String
            Get
                Return ResourceManager.GetString("RemoteAudioFormatsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteConnectionsSynchronisingAndReplicationColonText() As String
            Get
                Return ResourceManager.GetString("RemoteConnectionsSynchronisingAndReplicationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteConnectionsSynchronisingWithOtherMyriadSystemsColonText() As String
            Get
                Return ResourceManager.GetString("RemoteConnectionsSynchronisingWithOtherMyriadSystemsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteEditServerOptionsColonText() As String
            Get
                Return ResourceManager.GetString("RemoteEditServerOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteText() As String
            Get
                Return ResourceManager.GetString("RemoteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveAllChangedDeletedMediaItemInstructionsFromTheDatabaseText() As String
            Get
                Return ResourceManager.GetString("RemoveAllChangedDeletedMediaItemInstructionsFromTheDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveAnyAutomaticallyAddedItemsWhenStoppingLogOrChangingToLiveModeText() As String
            Get
                Return ResourceManager.GetString("RemoveAnyAutomaticallyAddedItemsWhenStoppingLogOrChangingToLiveModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveAnyLeftoverMediaAttributeAssignmentsFromSecondaryStationsText() As String
            Get
                Return ResourceManager.GetString("RemoveAnyLeftoverMediaAttributeAssignmentsFromSecondaryStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveConnectionTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveConnectionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveDisusedAttributesQuestionPart1Text() As String
            Get
                Return ResourceManager.GetString("RemoveDisusedAttributesQuestionPart1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveDisusedAttributesQuestionPart2Text() As String
            Get
                Return ResourceManager.GetString("RemoveDisusedAttributesQuestionPart2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveDisusedAttributesQuestionPart3Text() As String
            Get
                Return ResourceManager.GetString("RemoveDisusedAttributesQuestionPart3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveExportTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveExportTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveNewsDatabaseLinkText() As String
            Get
                Return ResourceManager.GetString("RemoveNewsDatabaseLinkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisMediaRangeTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveThisMediaRangeTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingArtistsExternalInformationFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("RemovingArtistsExternalInformationFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingMediaItemTypeReservationInformationText() As String
            Get
                Return ResourceManager.GetString("RemovingMediaItemTypeReservationInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplacementWordsColonText() As String
            Get
                Return ResourceManager.GetString("ReplacementWordsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplacementWordsInfoText() As String
            Get
                Return ResourceManager.GetString("ReplacementWordsInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplacementWordsListColonText() As String
            Get
                Return ResourceManager.GetString("ReplacementWordsListColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReportHoursThatAreLessThanColonText() As String
            Get
                Return ResourceManager.GetString("ReportHoursThatAreLessThanColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResAlwaysUsesTheOpusFormatSetForNewAudioAboveText() As String
            Get
                Return ResourceManager.GetString("ResAlwaysUsesTheOpusFormatSetForNewAudioAboveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResDurationOfAudioAfterTheIntroEndTooltip() As String
            Get
                Return ResourceManager.GetString("ResDurationOfAudioAfterTheIntroEndTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResDurationOfAudioBeforeTheExtroTooltip() As String
            Get
                Return ResourceManager.GetString("ResDurationOfAudioBeforeTheExtroTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResearchOptionsRequiresMyriadScheduleProText() As String
            Get
                Return ResourceManager.GetString("ResearchOptionsRequiresMyriadScheduleProText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetAllMediaRangeReservationsInTheDatabaseText() As String
            Get
                Return ResourceManager.GetString("ResetAllMediaRangeReservationsInTheDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetDefaultBackColourForThisRangeToMediaWallDefaultTooltip() As String
            Get
                Return ResourceManager.GetString("ResetDefaultBackColourForThisRangeToMediaWallDefaultTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetDefaultTextColourForThisRangeToMediaWallDefaultText() As String
            Get
                Return ResourceManager.GetString("ResetDefaultTextColourForThisRangeToMediaWallDefaultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetMediaReservationsQuestionPart1Text() As String
            Get
                Return ResourceManager.GetString("ResetMediaReservationsQuestionPart1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetMediaReservationsQuestionPart2Text() As String
            Get
                Return ResourceManager.GetString("ResetMediaReservationsQuestionPart2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetMediaReservationsQuestionPart3Text() As String
            Get
                Return ResourceManager.GetString("ResetMediaReservationsQuestionPart3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetMediaReservationsQuestionPart4Text() As String
            Get
                Return ResourceManager.GetString("ResetMediaReservationsQuestionPart4Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResExtroLeadInDurationColonText() As String
            Get
                Return ResourceManager.GetString("ResExtroLeadInDurationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResHighQualityAudioFormatIncludingForUploadsColonText() As String
            Get
                Return ResourceManager.GetString("ResHighQualityAudioFormatIncludingForUploadsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResIntroLeadOutDurationColonText() As String
            Get
                Return ResourceManager.GetString("ResIntroLeadOutDurationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResPreviewAudioDurationsColonText() As String
            Get
                Return ResourceManager.GetString("ResPreviewAudioDurationsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property REsPreviewAudioQualityForRemoteUsersColonText() As String
            Get
                Return ResourceManager.GetString("REsPreviewAudioQualityForRemoteUsersColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResSearchOptionsColonText() As String
            Get
                Return ResourceManager.GetString("ResSearchOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResultsMayVaryFromPeculiarPhrasingOrMinorFactualInaccuraciesText() As String
            Get
                Return ResourceManager.GetString("ResultsMayVaryFromPeculiarPhrasingOrMinorFactualInaccuraciesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResUseADifferentPreviewAudioQualityForRemoteUsersText() As String
            Get
                Return ResourceManager.GetString("ResUseADifferentPreviewAudioQualityForRemoteUsersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReWriteFilesDuringImportToPermanentlyApplyNormalisationAndCroppingText() As String
            Get
                Return ResourceManager.GetString("ReWriteFilesDuringImportToPermanentlyApplyNormalisationAndCroppingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RssFeedUrlsColonText() As String
            Get
                Return ResourceManager.GetString("RssFeedUrlsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunHousekeepingNowToCleanUpOldItemsText() As String
            Get
                Return ResourceManager.GetString("RunHousekeepingNowToCleanUpOldItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunningToTimeDroppingTimeStretchingFadingOptionsColonText() As String
            Get
                Return ResourceManager.GetString("RunningToTimeDroppingTimeStretchingFadingOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleAdvertsUsingBuiltInAdvertSchedulerColonText() As String
            Get
                Return ResourceManager.GetString("ScheduleAdvertsUsingBuiltInAdvertSchedulerColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleImportAdvertsAtSameTimeAsMainLogsText() As String
            Get
                Return ResourceManager.GetString("ScheduleImportAdvertsAtSameTimeAsMainLogsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScriptCreativityColonText() As String
            Get
                Return ResourceManager.GetString("ScriptCreativityColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchingWithBracketsText() As String
            Get
                Return ResourceManager.GetString("SearchingWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecondsAlsoUsedByFavouritesInSingleModeText() As String
            Get
                Return ResourceManager.GetString("SecondsAlsoUsedByFavouritesInSingleModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityOptionsColonText() As String
            Get
                Return ResourceManager.GetString("SecurityOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SegueEditorAutoHookText() As String
            Get
                Return ResourceManager.GetString("SegueEditorAutoHookText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SegueEditorNewVoiceLinkSettingsColonText() As String
            Get
                Return ResourceManager.GetString("SegueEditorNewVoiceLinkSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectGptOptimisationSettingsToUseText() As String
            Get
                Return ResourceManager.GetString("SelectGptOptimisationSettingsToUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingInfoToMyriadOcpOptionalFeatureRequiresStationEnablerCodePleaseContactHelloGaldelioComForMoreInformationOnUpgradeStationEnablerCodeToIncludeThisFeatureText() As String
            Get
                Return ResourceManager.GetString("SendingInfoToMyriadOcpOptionalFeatureRequiresStationEnablerCodePleaseContactHelloGaldelioComForMoreInformationOnUpgradeStationEnablerCodeToIncludeThisFeatureText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendNowPlayingInfoToMyriadStreamengineOnlyUsedWhenUsingStreamengineToPlayMediaItemsText() As String
            Get
                Return ResourceManager.GetString("SendNowPlayingInfoToMyriadStreamengineOnlyUsedWhenUsingStreamengineToPlayMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SeparatorItemColonText() As String
            Get
                Return ResourceManager.GetString("SeparatorItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetAllNewItemsToBeAllowedToBeScheduledByMyriadScheduleByDefaultText() As String
            Get
                Return ResourceManager.GetString("SetAllNewItemsToBeAllowedToBeScheduledByMyriadScheduleByDefaultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetEndingNewItemsInLiveHoursToStopText() As String
            Get
                Return ResourceManager.GetString("SetEndingNewItemsInLiveHoursToStopText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetToZeroToReturnAllResultsText() As String
            Get
                Return ResourceManager.GetString("SetToZeroToReturnAllResultsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharedSplitNetworkInformationColonText() As String
            Get
                Return ResourceManager.GetString("SharedSplitNetworkInformationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShorterItemsMayStillBeDroppedNoteText() As String
            Get
                Return ResourceManager.GetString("ShorterItemsMayStillBeDroppedNoteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowFillThisHourOptionWithWarningNoteText() As String
            Get
                Return ResourceManager.GetString("ShowFillThisHourOptionWithWarningNoteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowsHidesThisLocationFromAllLocationFiltersTooltip() As String
            Get
                Return ResourceManager.GetString("ShowsHidesThisLocationFromAllLocationFiltersTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowTheAlbumTitleProminentlyWhereverSuitableText() As String
            Get
                Return ResourceManager.GetString("ShowTheAlbumTitleProminentlyWhereverSuitableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowThisLocationInConnectToOptionsForMyriadPlayoutRemoteAnywhereRemoteTooltip() As String
            Get
                Return ResourceManager.GetString("ShowThisLocationInConnectToOptionsForMyriadPlayoutRemoteAnywhereRemoteTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowWarningItemWasPlayedWithinLastColonText() As String
            Get
                Return ResourceManager.GetString("ShowWarningItemWasPlayedWithinLastColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShrinkingSongsUpToColonText() As String
            Get
                Return ResourceManager.GetString("ShrinkingSongsUpToColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SiteColonText() As String
            Get
                Return ResourceManager.GetString("SiteColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SmartInformationColonText() As String
            Get
                Return ResourceManager.GetString("SmartInformationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoftDeleteAnyLinkImmediatelyAfterAnEmptyAdvertBreakText() As String
            Get
                Return ResourceManager.GetString("SoftDeleteAnyLinkImmediatelyAfterAnEmptyAdvertBreakText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoftDeleteAnyLinkImmediatelyBeforeAnEmptyAdvertBreakText() As String
            Get
                Return ResourceManager.GetString("SoftDeleteAnyLinkImmediatelyBeforeAnEmptyAdvertBreakText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoftwareTypeText() As String
            Get
                Return ResourceManager.GetString("SoftwareTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SongfactsOptionsColonText() As String
            Get
                Return ResourceManager.GetString("SongfactsOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SortAllAttributesAlphabeticallyInTheMediaEditorText() As String
            Get
                Return ResourceManager.GetString("SortAllAttributesAlphabeticallyInTheMediaEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SpecifiedTimeHasNotYetBeenReachedStopWaitUntilThatTimeText() As String
            Get
                Return ResourceManager.GetString("SpecifiedTimeHasNotYetBeenReachedStopWaitUntilThatTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SplitPlaybackSettingsColonText() As String
            Get
                Return ResourceManager.GetString("SplitPlaybackSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SplitPlaybackText() As String
            Get
                Return ResourceManager.GetString("SplitPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SplitPlayerStationTooltip() As String
            Get
                Return ResourceManager.GetString("SplitPlayerStationTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SplitsText() As String
            Get
                Return ResourceManager.GetString("SplitsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartIdHigherThanEndIdForMediaRangeStartToEndText() As String
            Get
                Return ResourceManager.GetString("StartIdHigherThanEndIdForMediaRangeStartToEndText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingPlaybackScheduledLogColonText() As String
            Get
                Return ResourceManager.GetString("StartingPlaybackScheduledLogColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingWithBracketsText() As String
            Get
                Return ResourceManager.GetString("StartingWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartItemColonText() As String
            Get
                Return ResourceManager.GetString("StartItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationConnectionsColonText() As String
            Get
                Return ResourceManager.GetString("StationConnectionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationDetailsFeaturesText() As String
            Get
                Return ResourceManager.GetString("StationDetailsFeaturesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationEmailAddressColonText() As String
            Get
                Return ResourceManager.GetString("StationEmailAddressColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationEmailEnteredHereShouldBeValidNonPersonalEmailAddressIfInvalidYrNorwayMayBlockAccessText() As String
            Get
                Return ResourceManager.GetString("StationEmailEnteredHereShouldBeValidNonPersonalEmailAddressIfInvalidYrNorwayMayBlockAccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationEnablerMaxStationExportFormatsCountColonText() As String
            Get
                Return ResourceManager.GetString("StationEnablerMaxStationExportFormatsCountColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationSharedExternalReferenceColonText() As String
            Get
                Return ResourceManager.GetString("StationSharedExternalReferenceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationSpecificNotificationsInfoText() As String
            Get
                Return ResourceManager.GetString("StationSpecificNotificationsInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationTaglineColonText() As String
            Get
                Return ResourceManager.GetString("StationTaglineColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StoreAdditionalInfoToAllowDatabaseContentsToBeReplicatedText() As String
            Get
                Return ResourceManager.GetString("StoreAdditionalInfoToAllowDatabaseContentsToBeReplicatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StretchAdvertBreaksToMatchTotalDurationRequestedInLogFilesText() As String
            Get
                Return ResourceManager.GetString("StretchAdvertBreaksToMatchTotalDurationRequestedInLogFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StretchSplitGroupsToMatchDurationInEditSplitGroupsWindowText() As String
            Get
                Return ResourceManager.GetString("StretchSplitGroupsToMatchDurationInEditSplitGroupsWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SwapDarkThemeBackgroundTextColoursTooltip() As String
            Get
                Return ResourceManager.GetString("SwapDarkThemeBackgroundTextColoursTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SweeperPlaybackPositionColonText() As String
            Get
                Return ResourceManager.GetString("SweeperPlaybackPositionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TabCaptionColonText() As String
            Get
                Return ResourceManager.GetString("TabCaptionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TheCustomCopyrightFieldsAreShownOnTheRightsTabInTheMediaEditorAndReportsColonText() As String
            Get
                Return ResourceManager.GetString("TheCustomCopyrightFieldsAreShownOnTheRightsTabInTheMediaEditorAndReportsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoFadeableItemsBeforeEndCurrentHourInLogColonText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoFadeableItemsBeforeEndCurrentHourInLogColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreProblemsWithSettingsForValueText() As String
            Get
                Return ResourceManager.GetString("ThereAreProblemsWithSettingsForValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereTooMuchContentInLogItemsNeedToBeDroppedColonText() As String
            Get
                Return ResourceManager.GetString("ThereTooMuchContentInLogItemsNeedToBeDroppedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TheSameExternalReferenceCanBeEnteredOntoMultipleMediaItemsText() As String
            Get
                Return ResourceManager.GetString("TheSameExternalReferenceCanBeEnteredOntoMultipleMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThirdPartyPlayoutSystemOptionsText() As String
            Get
                Return ResourceManager.GetString("ThirdPartyPlayoutSystemOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisCanThenLeadToSchedulingIssuesAsThereIsConflictingCategorisationInfoText() As String
            Get
                Return ResourceManager.GetString("ThisCanThenLeadToSchedulingIssuesAsThereIsConflictingCategorisationInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisFormatFilenameThatWillBeSuggestedWhenUserExportsMediaItemFromMediawallText() As String
            Get
                Return ResourceManager.GetString("ThisFormatFilenameThatWillBeSuggestedWhenUserExportsMediaItemFromMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisHousekeepingIncludesDeletingAnyMediaItemsThatArePastTheirDeletionDateText() As String
            Get
                Return ResourceManager.GetString("ThisHousekeepingIncludesDeletingAnyMediaItemsThatArePastTheirDeletionDateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisInfoIsUsedByMyriadAnywhereHelpAvoidMultipleUsersAccidentallyUploadingNewContentText() As String
            Get
                Return ResourceManager.GetString("ThisInfoIsUsedByMyriadAnywhereHelpAvoidMultipleUsersAccidentallyUploadingNewContentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisLocationIsPairedWithAGaldeLioLiveRoomTooltip() As String
            Get
                Return ResourceManager.GetString("ThisLocationIsPairedWithAGaldeLioLiveRoomTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisReferenceUsedWhenReplicatingBetweenDifferentSitesText() As String
            Get
                Return ResourceManager.GetString("ThisReferenceUsedWhenReplicatingBetweenDifferentSitesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisStationNeedsToHaveScheduleProFeatureEnabledToUseSimulcastLogImportText() As String
            Get
                Return ResourceManager.GetString("ThisStationNeedsToHaveScheduleProFeatureEnabledToUseSimulcastLogImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TimeStretch5PercentWarningNoteText() As String
            Get
                Return ResourceManager.GetString("TimeStretch5PercentWarningNoteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TimeStretchMustAllowStretchHigherThanZeroWarningText() As String
            Get
                Return ResourceManager.GetString("TimeStretchMustAllowStretchHigherThanZeroWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TrafficTravelColonText() As String
            Get
                Return ResourceManager.GetString("TrafficTravelColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TrafficTravelOptionsColonText() As String
            Get
                Return ResourceManager.GetString("TrafficTravelOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnitsColonText() As String
            Get
                Return ResourceManager.GetString("UnitsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdateFrequencyColonText() As String
            Get
                Return ResourceManager.GetString("UpdateFrequencyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseAnHourOffsetWhenExportingLogsToExportToDifferentDayHourColonText() As String
            Get
                Return ResourceManager.GetString("UseAnHourOffsetWhenExportingLogsToExportToDifferentDayHourColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseGmtUtcForLogFilenamesText() As String
            Get
                Return ResourceManager.GetString("UseGmtUtcForLogFilenamesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseLandForecastText() As String
            Get
                Return ResourceManager.GetString("UseLandForecastText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseMyriadScheduleToDetermineWhenToScheduleLocallyWhenToImportFromLogFilesText() As String
            Get
                Return ResourceManager.GetString("UseMyriadScheduleToDetermineWhenToScheduleLocallyWhenToImportFromLogFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseNetworkNameWithBracketsWatermarkText() As String
            Get
                Return ResourceManager.GetString("UseNetworkNameWithBracketsWatermarkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsernameEmailAddressColonText() As String
            Get
                Return ResourceManager.GetString("UsernameEmailAddressColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseThisSymbolForLogIconColonText() As String
            Get
                Return ResourceManager.GetString("UseThisSymbolForLogIconColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueEntriesHaveBeenClearedFromArtistsInfoInDatabaseText() As String
            Get
                Return ResourceManager.GetString("ValueEntriesHaveBeenClearedFromArtistsInfoInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueOldItemsHaveBeenRemovedFromTheDatabaseText() As String
            Get
                Return ResourceManager.GetString("ValueOldItemsHaveBeenRemovedFromTheDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VisibleText() As String
            Get
                Return ResourceManager.GetString("VisibleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VoiceModelColonText() As String
            Get
                Return ResourceManager.GetString("VoiceModelColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VoiceSourceColonText() As String
            Get
                Return ResourceManager.GetString("VoiceSourceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VoiceSpeechRateSpeedsUpOrSlowsDownRateSpeakingColonText() As String
            Get
                Return ResourceManager.GetString("VoiceSpeechRateSpeedsUpOrSlowsDownRateSpeakingColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VoiceStyleColonText() As String
            Get
                Return ResourceManager.GetString("VoiceStyleColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitForSplitToFinishPlayingSplitLogItemBeforePlayingNextItemText() As String
            Get
                Return ResourceManager.GetString("WaitForSplitToFinishPlayingSplitLogItemBeforePlayingNextItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningBeforeTurningOnThisOptionYouShouldUseTheMediaReportToSearchForAllItemsThatHaveADeleteDateSetText() As String
            Get
                Return ResourceManager.GetString("WarningBeforeTurningOnThisOptionYouShouldUseTheMediaReportToSearchForAllItemsThatHaveADeleteDateSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningExperimentalFeatureColonText() As String
            Get
                Return ResourceManager.GetString("WarningExperimentalFeatureColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarnUserTheyAreTryingToStartLogPlaybackFromVeryDifferentHourThanCurrentTimeText() As String
            Get
                Return ResourceManager.GetString("WarnUserTheyAreTryingToStartLogPlaybackFromVeryDifferentHourThanCurrentTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveformPreviewFilesColonText() As String
            Get
                Return ResourceManager.GetString("WaveformPreviewFilesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WeatherOptionsColonText() As String
            Get
                Return ResourceManager.GetString("WeatherOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WeatherPeriodColonText() As String
            Get
                Return ResourceManager.GetString("WeatherPeriodColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WeatherWatcherExportPathCopiedToClipboardNeedToBePastedIntoWeatherWatcherInOptionsText() As String
            Get
                Return ResourceManager.GetString("WeatherWatcherExportPathCopiedToClipboardNeedToBePastedIntoWeatherWatcherInOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WeatherWatcherExportTemplateCopiedToClipboardNeedToBePastedIntoWeatherWatcherInOptionsAdvancedText() As String
            Get
                Return ResourceManager.GetString("WeatherWatcherExportTemplateCopiedToClipboardNeedToBePastedIntoWeatherWatcherInOptionsAdvancedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatToDoWhenThereNotEnoughContentInLogColonText() As String
            Get
                Return ResourceManager.GetString("WhatToDoWhenThereNotEnoughContentInLogColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenADatabaseThatContainsMultipleStationsIsChangedBackIntoAllStationsShareTheSameMediaItemCategoriesAndOtherAttributesModeThenItCanLeaveOrphanedMediaAttributeAssignmentInformationText() As String
            Get
                Return ResourceManager.GetString("WhenADatabaseThatContainsMultipleStationsIsChangedBackIntoAllStationsShareTheSameMediaItemCategoriesAndOtherAttributesModeThenItCanLeaveOrphanedMediaAttributeAssignmentInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenAddingToScheduledLogColonText() As String
            Get
                Return ResourceManager.GetString("WhenAddingToScheduledLogColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenDisplayingAdvertsAdvertBreaksColonText() As String
            Get
                Return ResourceManager.GetString("WhenDisplayingAdvertsAdvertBreaksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenDisplayingAnItemsSchedulingInformationShowFollowingWarningsColonText() As String
            Get
                Return ResourceManager.GetString("WhenDisplayingAnItemsSchedulingInformationShowFollowingWarningsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenEditingMediaItemsOnTheMediaWallColonText() As String
            Get
                Return ResourceManager.GetString("WhenEditingMediaItemsOnTheMediaWallColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenExportingFilesFromTheMediaWallText() As String
            Get
                Return ResourceManager.GetString("WhenExportingFilesFromTheMediaWallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenFadingOutAnItemDueToFadeColonText() As String
            Get
                Return ResourceManager.GetString("WhenFadingOutAnItemDueToFadeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenImportingMediaSetTheExternalReferenceToTheFiletitleEGMUS12345WAVText() As String
            Get
                Return ResourceManager.GetString("WhenImportingMediaSetTheExternalReferenceToTheFiletitleEGMUS12345WAVText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenImportingNewMediaItemsOntoTheMediaWallText() As String
            Get
                Return ResourceManager.GetString("WhenImportingNewMediaItemsOntoTheMediaWallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenMassChangingMediaItemsUpdateEmbeddedMetadataInAudioFilesText() As String
            Get
                Return ResourceManager.GetString("WhenMassChangingMediaItemsUpdateEmbeddedMetadataInAudioFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenPlayingAnAiVoiceLinkDuckOtherItemToColonText() As String
            Get
                Return ResourceManager.GetString("WhenPlayingAnAiVoiceLinkDuckOtherItemToColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenPlayingASweeperOrVoiceLinkDuckTheOtherItemToText() As String
            Get
                Return ResourceManager.GetString("WhenPlayingASweeperOrVoiceLinkDuckTheOtherItemToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenPlayingItemsFromScheduledLogColonText() As String
            Get
                Return ResourceManager.GetString("WhenPlayingItemsFromScheduledLogColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenSchedulingNewHoursIntoScheduledLogColonText() As String
            Get
                Return ResourceManager.GetString("WhenSchedulingNewHoursIntoScheduledLogColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichFadeableItemsShouldBeFadedQuestionText() As String
            Get
                Return ResourceManager.GetString("WhichFadeableItemsShouldBeFadedQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WillStopDroppingWhenWouldUnderrunNoteText() As String
            Get
                Return ResourceManager.GetString("WillStopDroppingWhenWouldUnderrunNoteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WorkBackwardsDroppingInTurnText() As String
            Get
                Return ResourceManager.GetString("WorkBackwardsDroppingInTurnText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WorkBackwardsFromEndHourDroppingText() As String
            Get
                Return ResourceManager.GetString("WorkBackwardsFromEndHourDroppingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteAdvertPlayHistoryToReconciliationFilesWhenAdvertsArePlayedFromScheduledLogText() As String
            Get
                Return ResourceManager.GetString("WriteAdvertPlayHistoryToReconciliationFilesWhenAdvertsArePlayedFromScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteAnyNowPlayingItemInfoToACueFileNextToExportedMediaFileText() As String
            Get
                Return ResourceManager.GetString("WriteAnyNowPlayingItemInfoToACueFileNextToExportedMediaFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteNowPlayingToBillboardFileColonText() As String
            Get
                Return ResourceManager.GetString("WriteNowPlayingToBillboardFileColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingSnapshotDatabaseSettingsToValueAlthoughYourSettingsHaveBeenSavedToDatabaseText() As String
            Get
                Return ResourceManager.GetString("WritingSnapshotDatabaseSettingsToValueAlthoughYourSettingsHaveBeenSavedToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingSnapshotStationSettingsToValueAlthoughYourSettingsHaveBeenSuccessfullySavedToDatabaseText() As String
            Get
                Return ResourceManager.GetString("WritingSnapshotStationSettingsToValueAlthoughYourSettingsHaveBeenSuccessfullySavedToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotEditSettingsForThisStationBecauseItsAChildSoSharesSettingsYouWillNeedToEditSettingsForThatStationInsteadText() As String
            Get
                Return ResourceManager.GetString("YouCannotEditSettingsForThisStationBecauseItsAChildSoSharesSettingsYouWillNeedToEditSettingsForThatStationInsteadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotNeedToUseThisFeatureDatabaseSetToUseDifferentAttributesForEachStationText() As String
            Get
                Return ResourceManager.GetString("YouDoNotNeedToUseThisFeatureDatabaseSetToUseDifferentAttributesForEachStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveTurnedOnAiVoiceLinksThisCanResultInLargeNumberMediaItemsBeingUsedForVoiceLinksTurnOnOptionToAutomaticallyDeleteAfterSetPeriodQuestionText() As String
            Get
                Return ResourceManager.GetString("YouHaveTurnedOnAiVoiceLinksThisCanResultInLargeNumberMediaItemsBeingUsedForVoiceLinksTurnOnOptionToAutomaticallyDeleteAfterSetPeriodQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterAnFtpServerToImportMainScheduledLogsFromText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAnFtpServerToImportMainScheduledLogsFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterContactEmailAddressToUseYrNorwayWeatherServiceText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterContactEmailAddressToUseYrNorwayWeatherServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterPathToImportAdvertLogsFromText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterPathToImportAdvertLogsFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterPathToImportMainScheduledLogsFromText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterPathToImportMainScheduledLogsFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterSomePresentationStyleKeywordsToHelpGuideScriptGenerationText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterSomePresentationStyleKeywordsToHelpGuideScriptGenerationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterStationEmailAddressToUseApiMetNoWeatherDataServiceText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterStationEmailAddressToUseApiMetNoWeatherDataServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidAzureOpenaiEndpointApiKeyDeploymentNameText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidAzureOpenaiEndpointApiKeyDeploymentNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidAzureSubscriptionKeyText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidAzureSubscriptionKeyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidElevenlabsApiKeyText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidElevenlabsApiKeyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidOpenaiApiKeyText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidOpenaiApiKeyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterYourAzureSubscriptionKeyAzureRegionFirstText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterYourAzureSubscriptionKeyAzureRegionFirstText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterYourElevenlabsApiKeyFirstText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterYourElevenlabsApiKeyFirstText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustImportValidGoogleCredentialsFileText() As String
            Get
                Return ResourceManager.GetString("YouMustImportValidGoogleCredentialsFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustLoginToDropboxToImportAdvertLogsFromDropboxText() As String
            Get
                Return ResourceManager.GetString("YouMustLoginToDropboxToImportAdvertLogsFromDropboxText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustLoginToDropboxToImportMainScheduledLogsFromDropboxText() As String
            Get
                Return ResourceManager.GetString("YouMustLoginToDropboxToImportMainScheduledLogsFromDropboxText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectDefaultVoiceToUseText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectDefaultVoiceToUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectDropboxFolderToImportAdvertLogsFromText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectDropboxFolderToImportAdvertLogsFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectDropboxFolderToImportMainScheduledLogsFromText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectDropboxFolderToImportMainScheduledLogsFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectMeteorologicalServiceCanadaWeatherSiteText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectMeteorologicalServiceCanadaWeatherSiteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToEnterNameOrIpAddressComputerThatYouWantThisSplitToConnectToAsItsMasterText() As String
            Get
                Return ResourceManager.GetString("YouNeedToEnterNameOrIpAddressComputerThatYouWantThisSplitToConnectToAsItsMasterText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToEnterStationSharedExternalReferenceThatYouWantThisSplitToUseAsPartSplitsNetworkText() As String
            Get
                Return ResourceManager.GetString("YouNeedToEnterStationSharedExternalReferenceThatYouWantThisSplitToUseAsPartSplitsNetworkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourLocationCouldNotBeFoundAutomaticallyText() As String
            Get
                Return ResourceManager.GetString("YourLocationCouldNotBeFoundAutomaticallyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouShouldNowUseTheDeckViewerCheckThatALLDecksContainTheCorrectItemsOptionForEachStationText() As String
            Get
                Return ResourceManager.GetString("YouShouldNowUseTheDeckViewerCheckThatALLDecksContainTheCorrectItemsOptionForEachStationText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
