Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Partial Public Class DatabaseResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.DatabaseResources", GetType(DatabaseResources).Assembly)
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
        
        Public Shared ReadOnly Property AdCategoryGeneralText() As String
            Get
                Return ResourceManager.GetString("AdCategoryGeneralText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdCategoryNewsSponsorText() As String
            Get
                Return ResourceManager.GetString("AdCategoryNewsSponsorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdCategoryTravelSponsorText() As String
            Get
                Return ResourceManager.GetString("AdCategoryTravelSponsorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdCategoryWeatherSponsorText() As String
            Get
                Return ResourceManager.GetString("AdCategoryWeatherSponsorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAdditionalMediaLocationTooltip() As String
            Get
                Return ResourceManager.GetString("AddAdditionalMediaLocationTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAdvertBreaksColonText() As String
            Get
                Return ResourceManager.GetString("AddAdvertBreaksColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAllFilesInFolderTooltip() As String
            Get
                Return ResourceManager.GetString("AddAllFilesInFolderTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnAttributeToAddToThisItemWhenFutureMovePerformedText() As String
            Get
                Return ResourceManager.GetString("AddAnAttributeToAddToThisItemWhenFutureMovePerformedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnAttributeToRemoveFromThisItemWhenFutureMovePerformedText() As String
            Get
                Return ResourceManager.GetString("AddAnAttributeToRemoveFromThisItemWhenFutureMovePerformedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnAutohookAtStartHourColonText() As String
            Get
                Return ResourceManager.GetString("AddAnAutohookAtStartHourColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnEntryToTheUserHistoryWheneverGoIsPressedText() As String
            Get
                Return ResourceManager.GetString("AddAnEntryToTheUserHistoryWheneverGoIsPressedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddANewClockText() As String
            Get
                Return ResourceManager.GetString("AddANewClockText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnExtraVoiceToYourShowsHelpingToKeepYourStationSharingTheLatestInformationText() As String
            Get
                Return ResourceManager.GetString("AddAnExtraVoiceToYourShowsHelpingToKeepYourStationSharingTheLatestInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnImageToThisMediaItemText() As String
            Get
                Return ResourceManager.GetString("AddAnImageToThisMediaItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnotherRangeTooltip() As String
            Get
                Return ResourceManager.GetString("AddAnotherRangeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnotherWriteRangeText() As String
            Get
                Return ResourceManager.GetString("AddAnotherWriteRangeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddEditAdditionalMediaLocationText() As String
            Get
                Return ResourceManager.GetString("AddEditAdditionalMediaLocationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddFilesText() As String
            Get
                Return ResourceManager.GetString("AddFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddFilesTooltip() As String
            Get
                Return ResourceManager.GetString("AddFilesTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddFolderText() As String
            Get
                Return ResourceManager.GetString("AddFolderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddFromListCancelledText() As String
            Get
                Return ResourceManager.GetString("AddFromListCancelledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddhourTo0InStation1FailedText() As String
            Get
                Return ResourceManager.GetString("AddhourTo0InStation1FailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingAnEntryToPlayLogs0Text() As String
            Get
                Return ResourceManager.GetString("AddingAnEntryToPlayLogs0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingAnyOtherRelatedFilesText() As String
            Get
                Return ResourceManager.GetString("AddingAnyOtherRelatedFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingArtist0ToMediaItem1Text() As String
            Get
                Return ResourceManager.GetString("AddingArtist0ToMediaItem1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingArtistMemberToArtistGroupErrorText() As String
            Get
                Return ResourceManager.GetString("AddingArtistMemberToArtistGroupErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingAttribute0ToMediaCategoryDeck1Text() As String
            Get
                Return ResourceManager.GetString("AddingAttribute0ToMediaCategoryDeck1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingAttribute0ToMediaItem1Text() As String
            Get
                Return ResourceManager.GetString("AddingAttribute0ToMediaItem1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingAttributeType0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingAttributeType0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingCopyrightDetailsToMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("AddingCopyrightDetailsToMediaItem0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingCustomField0ToMediaItem1Text() As String
            Get
                Return ResourceManager.GetString("AddingCustomField0ToMediaItem1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingExternalinfoType0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingExternalinfoType0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingFile0ToTransportFile1Text() As String
            Get
                Return ResourceManager.GetString("AddingFile0ToTransportFile1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingFilesToListToBeImportedText() As String
            Get
                Return ResourceManager.GetString("AddingFilesToListToBeImportedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingFirstStationToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingFirstStationToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingHour0ToLogBecauseAlreadyExistsText() As String
            Get
                Return ResourceManager.GetString("AddingHour0ToLogBecauseAlreadyExistsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingInfo0ToMediaItem1Text() As String
            Get
                Return ResourceManager.GetString("AddingInfo0ToMediaItem1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingItemValueToDeckForStationValueCategoryValueText() As String
            Get
                Return ResourceManager.GetString("AddingItemValueToDeckForStationValueCategoryValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingLogItem0ToLogText() As String
            Get
                Return ResourceManager.GetString("AddingLogItem0ToLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingMediacustomfieldType0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingMediacustomfieldType0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingMediaFileText() As String
            Get
                Return ResourceManager.GetString("AddingMediaFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingMediaItemToDeletedMediaListText() As String
            Get
                Return ResourceManager.GetString("AddingMediaItemToDeletedMediaListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingMediaRange012ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingMediaRange012ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingMediaValueToPacketValueText() As String
            Get
                Return ResourceManager.GetString("AddingMediaValueToPacketValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewAlbum0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewAlbum0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewArtist0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewArtist0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewClock0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewClock0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewClockAssignmentSet0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewClockAssignmentSet0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewItemTitle0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewItemTitle0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewMediaItemScheduling0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewMediaItemScheduling0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewNotificationChannel0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewNotificationChannel0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewNotificationSubscription0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewNotificationSubscription0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewOpenStationToMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("AddingNewOpenStationToMyriadPlayoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewSplitGroup0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewSplitGroup0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewStationAttribute0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewStationAttribute0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewStationInfo0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewStationInfo0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewTitle0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewTitle0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNote0ToLogItem1Text() As String
            Get
                Return ResourceManager.GetString("AddingNote0ToLogItem1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNote0ToMediaItem1Text() As String
            Get
                Return ResourceManager.GetString("AddingNote0ToMediaItem1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNoteType0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNoteType0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingOtherRelatedInformationText() As String
            Get
                Return ResourceManager.GetString("AddingOtherRelatedInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingPacketValueToDeckForStationValueText() As String
            Get
                Return ResourceManager.GetString("AddingPacketValueToDeckForStationValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingRejectedItem0ForLogItem1Text() As String
            Get
                Return ResourceManager.GetString("AddingRejectedItem0ForLogItem1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingToLogText() As String
            Get
                Return ResourceManager.GetString("AddingToLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddInstructionsToAutomaticallyMoveThisSongLinkToDifferentCategoryChangeOtherAttributesAtCertainPointInFutureText() As String
            Get
                Return ResourceManager.GetString("AddInstructionsToAutomaticallyMoveThisSongLinkToDifferentCategoryChangeOtherAttribu" &
                        "tesAtCertainPointInFutureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddLinkEveryColonText() As String
            Get
                Return ResourceManager.GetString("AddLinkEveryColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddLinksBeforeAfterEachAdvertBreakText() As String
            Get
                Return ResourceManager.GetString("AddLinksBeforeAfterEachAdvertBreakText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddListText() As String
            Get
                Return ResourceManager.GetString("AddListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddMediaItemToThisListText() As String
            Get
                Return ResourceManager.GetString("AddMediaItemToThisListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewClockCapitalisedText() As String
            Get
                Return ResourceManager.GetString("AddNewClockCapitalisedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewClockText() As String
            Get
                Return ResourceManager.GetString("AddNewClockText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewFutureMoveText() As String
            Get
                Return ResourceManager.GetString("AddNewFutureMoveText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewStationLogoText() As String
            Get
                Return ResourceManager.GetString("AddNewStationLogoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddOrSubtractNumberFromMediaIdColonText() As String
            Get
                Return ResourceManager.GetString("AddOrSubtractNumberFromMediaIdColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddressOfComputerColonText() As String
            Get
                Return ResourceManager.GetString("AddressOfComputerColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddStationEllipsisText() As String
            Get
                Return ResourceManager.GetString("AddStationEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddTagTooltip() As String
            Get
                Return ResourceManager.GetString("AddTagTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddTheFollowingAttributesColonText() As String
            Get
                Return ResourceManager.GetString("AddTheFollowingAttributesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddTrackByItsIlmIdText() As String
            Get
                Return ResourceManager.GetString("AddTrackByItsIlmIdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddWithAcceleratorText() As String
            Get
                Return ResourceManager.GetString("AddWithAcceleratorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdjustQuickRecorderSettingsText() As String
            Get
                Return ResourceManager.GetString("AdjustQuickRecorderSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvancedClockText() As String
            Get
                Return ResourceManager.GetString("AdvancedClockText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvancedTabCaptionText() As String
            Get
                Return ResourceManager.GetString("AdvancedTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Advert01Text() As String
            Get
                Return ResourceManager.GetString("Advert01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertAddedToBreakLogText() As String
            Get
                Return ResourceManager.GetString("AdvertAddedToBreakLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertBreaksColonText() As String
            Get
                Return ResourceManager.GetString("AdvertBreaksColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertBreaksCouldNotBeImported0Text() As String
            Get
                Return ResourceManager.GetString("AdvertBreaksCouldNotBeImported0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertBreaksInMemoryColonText() As String
            Get
                Return ResourceManager.GetString("AdvertBreaksInMemoryColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertiserColonText() As String
            Get
                Return ResourceManager.GetString("AdvertiserColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertiserText() As String
            Get
                Return ResourceManager.GetString("AdvertiserText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertLogTotalsText() As String
            Get
                Return ResourceManager.GetString("AdvertLogTotalsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertNotAddedToBreakLogText() As String
            Get
                Return ResourceManager.GetString("AdvertNotAddedToBreakLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertPermanentlyRemovedFromLogText() As String
            Get
                Return ResourceManager.GetString("AdvertPermanentlyRemovedFromLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertSoftDeletedFromLogText() As String
            Get
                Return ResourceManager.GetString("AdvertSoftDeletedFromLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertsSpotsText() As String
            Get
                Return ResourceManager.GetString("AdvertsSpotsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertValueCouldNotBePlacedIntoAnyBreaksBasedOnCategoryText() As String
            Get
                Return ResourceManager.GetString("AdvertValueCouldNotBePlacedIntoAnyBreaksBasedOnCategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertValueNotAddedToBreakValueWrongCategoryForBreakCategoryText() As String
            Get
                Return ResourceManager.GetString("AdvertValueNotAddedToBreakValueWrongCategoryForBreakCategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AfterImportActionText() As String
            Get
                Return ResourceManager.GetString("AfterImportActionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AfterImportClearTheArchiveFlagText() As String
            Get
                Return ResourceManager.GetString("AfterImportClearTheArchiveFlagText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AfterImportColonText() As String
            Get
                Return ResourceManager.GetString("AfterImportColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AfterRecordingVoiceLinkAttemptToAutoDetectEndAudioInVoiceLinkText() As String
            Get
                Return ResourceManager.GetString("AfterRecordingVoiceLinkAttemptToAutoDetectEndAudioInVoiceLinkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AfterSetNumberSchedulesColonText() As String
            Get
                Return ResourceManager.GetString("AfterSetNumberSchedulesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlbumTitleStringFormatText() As String
            Get
                Return ResourceManager.GetString("AlbumTitleStringFormatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllAttributesForThisStationText() As String
            Get
                Return ResourceManager.GetString("AllAttributesForThisStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllAvailableAdvertBreaksHaveBeenImportedFromAdvertLogFilesText() As String
            Get
                Return ResourceManager.GetString("AllAvailableAdvertBreaksHaveBeenImportedFromAdvertLogFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllAvailableInformationHasCopiedText() As String
            Get
                Return ResourceManager.GetString("AllAvailableInformationHasCopiedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllCurrentPresentersNamesText() As String
            Get
                Return ResourceManager.GetString("AllCurrentPresentersNamesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllDownloadServersFailedLastErrorColonText() As String
            Get
                Return ResourceManager.GetString("AllDownloadServersFailedLastErrorColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllMediaText() As String
            Get
                Return ResourceManager.GetString("AllMediaText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllocatingDestinationMediaIdsText() As String
            Get
                Return ResourceManager.GetString("AllocatingDestinationMediaIdsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllocatingMediaIdsEllipsisText() As String
            Get
                Return ResourceManager.GetString("AllocatingMediaIdsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowedHoursColonText() As String
            Get
                Return ResourceManager.GetString("AllowedHoursColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowEncoderToBeStartedStoppedText() As String
            Get
                Return ResourceManager.GetString("AllowEncoderToBeStartedStoppedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowingQueuedMessageToBeRetriedValueText() As String
            Get
                Return ResourceManager.GetString("AllowingQueuedMessageToBeRetriedValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowTheLogToBePlayedInLiveOrAutoFadeModeText() As String
            Get
                Return ResourceManager.GetString("AllowTheLogToBePlayedInLiveOrAutoFadeModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowThisItemToBeAutoFadedText() As String
            Get
                Return ResourceManager.GetString("AllowThisItemToBeAutoFadedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowThisItemToBeDroppedAnySongImmediatelyAfterHasBeenDroppedText() As String
            Get
                Return ResourceManager.GetString("AllowThisItemToBeDroppedAnySongImmediatelyAfterHasBeenDroppedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowThisItemToBeDroppedSubjectToAutofadeRulesText() As String
            Get
                Return ResourceManager.GetString("AllowThisItemToBeDroppedSubjectToAutofadeRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowToBeScheduledByMyriadScheduleText() As String
            Get
                Return ResourceManager.GetString("AllowToBeScheduledByMyriadScheduleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowUsersToRecordNewVoiceLinksBetweenTwoLockedLogItemsText() As String
            Get
                Return ResourceManager.GetString("AllowUsersToRecordNewVoiceLinksBetweenTwoLockedLogItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllStationsText() As String
            Get
                Return ResourceManager.GetString("AllStationsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllStoryCategoriesText() As String
            Get
                Return ResourceManager.GetString("AllStoryCategoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllValidAttributeNamesInMyriadV4SeDatabaseHaveBeenSuccessfullyImportedText() As String
            Get
                Return ResourceManager.GetString("AllValidAttributeNamesInMyriadV4SeDatabaseHaveBeenSuccessfullyImportedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllValidClocksClockAssignmentsHaveBeenSuccessfullyImportedText() As String
            Get
                Return ResourceManager.GetString("AllValidClocksClockAssignmentsHaveBeenSuccessfullyImportedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyAPresetCalledValueDoYouWantToReplaceItQuestion() As String
            Get
                Return ResourceManager.GetString("AlreadyAPresetCalledValueDoYouWantToReplaceItQuestion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyExistsCouldntBeDeletedText() As String
            Get
                Return ResourceManager.GetString("AlreadyExistsCouldntBeDeletedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlsoCacheDataFilesOntoLocalHardDiskForPerformanceResilienceColonText() As String
            Get
                Return ResourceManager.GetString("AlsoCacheDataFilesOntoLocalHardDiskForPerformanceResilienceColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlsoWriteChangesBackToMediaItemsFileForDataRecoveryPurposesThisProvidesFallbackCanReducePerformanceText() As String
            Get
                Return ResourceManager.GetString("AlsoWriteChangesBackToMediaItemsFileForDataRecoveryPurposesThisProvidesFallbackCanRe" &
                        "ducePerformanceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysLoadItemInformationEvenIfSmartInfoIsNotVisibleText() As String
            Get
                Return ResourceManager.GetString("AlwaysLoadItemInformationEvenIfSmartInfoIsNotVisibleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysOpenMediaItemWithFullAudioEditorText() As String
            Get
                Return ResourceManager.GetString("AlwaysOpenMediaItemWithFullAudioEditorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysSetFocusToEditorText() As String
            Get
                Return ResourceManager.GetString("AlwaysSetFocusToEditorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnalysesScheduledLogForEntireSelectedDateRangeText() As String
            Get
                Return ResourceManager.GetString("AnalysesScheduledLogForEntireSelectedDateRangeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnalysesTheSelectedDateRangeAndHighlightsAnyPossibleIssuesSuchAsUnderrunningTooltip() As String
            Get
                Return ResourceManager.GetString("AnalysesTheSelectedDateRangeAndHighlightsAnyPossibleIssuesSuchAsUnderrunningTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property And0MoreText() As String
            Get
                Return ResourceManager.GetString("And0MoreText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnErrorOccurredCreatingCopyrightReportText() As String
            Get
                Return ResourceManager.GetString("AnErrorOccurredCreatingCopyrightReportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnErrorOccurredDuringImportAllChangesThatWereMadeHaveBeenRolledBackText() As String
            Get
                Return ResourceManager.GetString("AnErrorOccurredDuringImportAllChangesThatWereMadeHaveBeenRolledBackText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnErrorOccurredOpeningMusic1DatabaseText() As String
            Get
                Return ResourceManager.GetString("AnErrorOccurredOpeningMusic1DatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnErrorOccurredReadingPlayLogsText() As String
            Get
                Return ResourceManager.GetString("AnErrorOccurredReadingPlayLogsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnyAllStationsText() As String
            Get
                Return ResourceManager.GetString("AnyAllStationsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnyChevronsText() As String
            Get
                Return ResourceManager.GetString("AnyChevronsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnyNewCategoriesAttributesHaveBeenImportedFromRcsSelectorDatabaseText() As String
            Get
                Return ResourceManager.GetString("AnyNewCategoriesAttributesHaveBeenImportedFromRcsSelectorDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnywhereApiKeyColonText() As String
            Get
                Return ResourceManager.GetString("AnywhereApiKeyColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property APIKeyIsStronglyRecommendedForWriteRequestsText() As String
            Get
                Return ResourceManager.GetString("APIKeyIsStronglyRecommendedForWriteRequestsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppCannotStartWithoutAMyriadDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("AppCannotStartWithoutAMyriadDatabaseErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppCouldNotOpenDatabaseChooseOneText() As String
            Get
                Return ResourceManager.GetString("AppCouldNotOpenDatabaseChooseOneText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationPermissionsColonText() As String
            Get
                Return ResourceManager.GetString("ApplicationPermissionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationPermissionsRemoteAccessWithBracketsColonText() As String
            Get
                Return ResourceManager.GetString("ApplicationPermissionsRemoteAccessWithBracketsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApproxTotalNumberOfSongsInVirtualCatText() As String
            Get
                Return ResourceManager.GetString("ApproxTotalNumberOfSongsInVirtualCatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYou100AbsolutelySureYouWantToDeleteThisStationQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYou100AbsolutelySureYouWantToDeleteThisStationQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouAbsolutelySureYouWantToCopyAllExistingCategoryOtherAttributeDetailsFromAnExistingStationIntoThisStationQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouAbsolutelySureYouWantToCopyAllExistingCategoryOtherAttributeDetailsFromAnExisti" &
                        "ngStationIntoThisStationQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouAbsolutelySureYouWantToDeleteThisStationQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouAbsolutelySureYouWantToDeleteThisStationQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouDefinitelySureYouWantToCopyAllMediaCategorisationsAndOtherAttributesRestrictionsFromValueToValueThisWillOverwriteAllExistingDetailsInThisStationText() As String
            Get
                Return ResourceManager.GetString("AreYouDefinitelySureYouWantToCopyAllMediaCategorisationsAndOtherAttributesRestrictio" &
                        "nsFromValueToValueThisWillOverwriteAllExistingDetailsInThisStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouReallySureYouWantToDeleteThisStationQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouReallySureYouWantToDeleteThisStationQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureWantToDeleteClockValueCurrentlyUsedTimesInThisAssignmentSetQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureWantToDeleteClockValueCurrentlyUsedTimesInThisAssignmentSetQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureWantToDeleteClockValueText() As String
            Get
                Return ResourceManager.GetString("AreYouSureWantToDeleteClockValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToCancelThisImportQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCancelThisImportQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToCancelThisUpdateQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCancelThisUpdateQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToClearAllOfTheExistingAssignments() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToClearAllOfTheExistingAssignments", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToClose0ThisWillNotStopAudioPlayingLogWillNotContinueToPlayText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToClose0ThisWillNotStopAudioPlayingLogWillNotContinueToPlayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToContinuePromptText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToContinuePromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToCopyAllExistingCategoryAndAttributeDetailsFromAnExistingStationIntoThisStationSetAllMediaItemsToHaveSameCategoryAttributesQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCopyAllExistingCategoryAndAttributeDetailsFromAnExistingStationIn" &
                        "toThisStationSetAllMediaItemsToHaveSameCategoryAttributesQuestionText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Cancel button.
        '''</summary>
        Public Shared ReadOnly Property CancelButtonText() As String
            Get
                Return ResourceManager.GetString("CancelButtonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Hardware line.
        '''</summary>
        Public Shared ReadOnly Property HardwareLineText() As String
            Get
                Return ResourceManager.GetString("HardwareLineText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Ok button.
        '''</summary>
        Public Shared ReadOnly Property OkButtonText() As String
            Get
                Return ResourceManager.GetString("OkButtonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select artist or groups.
        '''</summary>
        Public Shared ReadOnly Property SelectArtistOrGroupsText() As String
            Get
                Return ResourceManager.GetString("SelectArtistOrGroupsText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select hardware line button.
        '''</summary>
        Public Shared ReadOnly Property SelectHardwareLineButton() As String
            Get
                Return ResourceManager.GetString("SelectHardwareLineButton", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select hardware line title.
        '''</summary>
        Public Shared ReadOnly Property SelectHardwareLineTitleText() As String
            Get
                Return ResourceManager.GetString("SelectHardwareLineTitleText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Value category kick hour.
        '''</summary>
        Public Shared ReadOnly Property ValueCategoryKickHourText() As String
            Get
                Return ResourceManager.GetString("ValueCategoryKickHourText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Value category shuffle hour.
        '''</summary>
        Public Shared ReadOnly Property ValueCategoryShuffleHourText() As String
            Get
                Return ResourceManager.GetString("ValueCategoryShuffleHourText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Value category shuffles.
        '''</summary>
        Public Shared ReadOnly Property ValueCategoryShuffles() As String
            Get
                Return ResourceManager.GetString("ValueCategoryShuffles", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
