Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Partial Public Class PlayoutStringResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadPlayoutCore6.PlayoutStringResources", GetType(PlayoutStringResources).Assembly)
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
        
        Public Shared ReadOnly Property AbandonChangesToSegueTooltip() As String
            Get
                Return ResourceManager.GetString("AbandonChangesToSegueTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AbandonCtrlShiftSpaceTooltip() As String
            Get
                Return ResourceManager.GetString("AbandonCtrlShiftSpaceTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActionStatusColonText() As String
            Get
                Return ResourceManager.GetString("ActionStatusColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnEntryToDirectoryEventLogWhenGoIsPressedText() As String
            Get
                Return ResourceManager.GetString("AddAnEntryToDirectoryEventLogWhenGoIsPressedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnItemToThisPacketTooltip() As String
            Get
                Return ResourceManager.GetString("AddAnItemToThisPacketTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnotherArtistTooltip() As String
            Get
                Return ResourceManager.GetString("AddAnotherArtistTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnotherMediaItemToThisListTooltip() As String
            Get
                Return ResourceManager.GetString("AddAnotherMediaItemToThisListTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnotherNoteOfThisTypeTooltip() As String
            Get
                Return ResourceManager.GetString("AddAnotherNoteOfThisTypeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddArtistColonText() As String
            Get
                Return ResourceManager.GetString("AddArtistColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddArtistGroupText() As String
            Get
                Return ResourceManager.GetString("AddArtistGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddArtistText() As String
            Get
                Return ResourceManager.GetString("AddArtistText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddArtistToArtistGroupText() As String
            Get
                Return ResourceManager.GetString("AddArtistToArtistGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddArtistToGroupText() As String
            Get
                Return ResourceManager.GetString("AddArtistToGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAttributeMappingText() As String
            Get
                Return ResourceManager.GetString("AddAttributeMappingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAttributeText() As String
            Get
                Return ResourceManager.GetString("AddAttributeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddedBulletinValueText() As String
            Get
                Return ResourceManager.GetString("AddedBulletinValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddedDateColonText() As String
            Get
                Return ResourceManager.GetString("AddedDateColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddEditLinkPacketsMyriadScheduleProText() As String
            Get
                Return ResourceManager.GetString("AddEditLinkPacketsMyriadScheduleProText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddEditSongPacketsMyriadScheduleProText() As String
            Get
                Return ResourceManager.GetString("AddEditSongPacketsMyriadScheduleProText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddedStoryValueText() As String
            Get
                Return ResourceManager.GetString("AddedStoryValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddFrameText() As String
            Get
                Return ResourceManager.GetString("AddFrameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingAttachmentValueToStoryReferenceValueText() As String
            Get
                Return ResourceManager.GetString("AddingAttachmentValueToStoryReferenceValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingButtonConfigurationToDrAirenceMixerText() As String
            Get
                Return ResourceManager.GetString("AddingButtonConfigurationToDrAirenceMixerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingButtonConfigurationToWheatstoneMixerText() As String
            Get
                Return ResourceManager.GetString("AddingButtonConfigurationToWheatstoneMixerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingHardwareConnection0Text() As String
            Get
                Return ResourceManager.GetString("AddingHardwareConnection0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingHardwareLineToLogText() As String
            Get
                Return ResourceManager.GetString("AddingHardwareLineToLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingItemToMediaPacket1Text() As String
            Get
                Return ResourceManager.GetString("AddingItemToMediaPacket1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingLogHourValueText() As String
            Get
                Return ResourceManager.GetString("AddingLogHourValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewLocalStationText() As String
            Get
                Return ResourceManager.GetString("AddingNewLocalStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingNewRemoteStationText() As String
            Get
                Return ResourceManager.GetString("AddingNewRemoteStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingTextThisWayRequiresCurrentScriptEngineText() As String
            Get
                Return ResourceManager.GetString("AddingTextThisWayRequiresCurrentScriptEngineText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingTheHandleValueToTheListErrorText() As String
            Get
                Return ResourceManager.GetString("AddingTheHandleValueToTheListErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddItemsFromPadListFileMenuText() As String
            Get
                Return ResourceManager.GetString("AddItemsFromPadListFileMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddItemText() As String
            Get
                Return ResourceManager.GetString("AddItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddItemTitleText() As String
            Get
                Return ResourceManager.GetString("AddItemTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddItemToNewMediaPacketText() As String
            Get
                Return ResourceManager.GetString("AddItemToNewMediaPacketText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdditionalExternalReferenceOptionsAreAvailableOnMoreTabText() As String
            Get
                Return ResourceManager.GetString("AdditionalExternalReferenceOptionsAreAvailableOnMoreTabText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdditionalItemInformationColonText() As String
            Get
                Return ResourceManager.GetString("AdditionalItemInformationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddLinkText() As String
            Get
                Return ResourceManager.GetString("AddLinkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddMediaItemToLogText() As String
            Get
                Return ResourceManager.GetString("AddMediaItemToLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddMediaItemToPadTooltip() As String
            Get
                Return ResourceManager.GetString("AddMediaItemToPadTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNew0Text() As String
            Get
                Return ResourceManager.GetString("AddNew0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewArtistGroupText() As String
            Get
                Return ResourceManager.GetString("AddNewArtistGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewArtistText() As String
            Get
                Return ResourceManager.GetString("AddNewArtistText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewAttributeToListText() As String
            Get
                Return ResourceManager.GetString("AddNewAttributeToListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewItemIntoLogText() As String
            Get
                Return ResourceManager.GetString("AddNewItemIntoLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewItemTitleText() As String
            Get
                Return ResourceManager.GetString("AddNewItemTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewJumpButtonText() As String
            Get
                Return ResourceManager.GetString("AddNewJumpButtonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewSetText() As String
            Get
                Return ResourceManager.GetString("AddNewSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNotesColonText() As String
            Get
                Return ResourceManager.GetString("AddNotesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNoteText() As String
            Get
                Return ResourceManager.GetString("AddNoteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddRangeMediaItemsText() As String
            Get
                Return ResourceManager.GetString("AddRangeMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddRangeText() As String
            Get
                Return ResourceManager.GetString("AddRangeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddRangeToListText() As String
            Get
                Return ResourceManager.GetString("AddRangeToListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddRemoteMediaItemsText() As String
            Get
                Return ResourceManager.GetString("AddRemoteMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddScreenText() As String
            Get
                Return ResourceManager.GetString("AddScreenText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddSelectedTagsColonText() As String
            Get
                Return ResourceManager.GetString("AddSelectedTagsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddSelectionAsNewItemText() As String
            Get
                Return ResourceManager.GetString("AddSelectionAsNewItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddSomeOrAllRangeMediaItemsFromMediawallText() As String
            Get
                Return ResourceManager.GetString("AddSomeOrAllRangeMediaItemsFromMediawallText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddsOneOrMoreItemsToPacketRemovesThemFromDeckTooltip() As String
            Get
                Return ResourceManager.GetString("AddsOneOrMoreItemsToPacketRemovesThemFromDeckTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddSongText() As String
            Get
                Return ResourceManager.GetString("AddSongText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddTabText() As String
            Get
                Return ResourceManager.GetString("AddTabText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddTheCurrentSelectionAsANewNowPlayingItemTooltip() As String
            Get
                Return ResourceManager.GetString("AddTheCurrentSelectionAsANewNowPlayingItemTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddThisArtistToAnArtistGroupText() As String
            Get
                Return ResourceManager.GetString("AddThisArtistToAnArtistGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddThisMediaItemPadMenuText() As String
            Get
                Return ResourceManager.GetString("AddThisMediaItemPadMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddTileText() As String
            Get
                Return ResourceManager.GetString("AddTileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToExistingArtistsText() As String
            Get
                Return ResourceManager.GetString("AddToExistingArtistsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToLogCtrlShiftLText() As String
            Get
                Return ResourceManager.GetString("AddToLogCtrlShiftLText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToLogMenuText() As String
            Get
                Return ResourceManager.GetString("AddToLogMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToLogText() As String
            Get
                Return ResourceManager.GetString("AddToLogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToMenuText() As String
            Get
                Return ResourceManager.GetString("AddToMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToPadCtrlATooltip() As String
            Get
                Return ResourceManager.GetString("AddToPadCtrlATooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToPadMenuText() As String
            Get
                Return ResourceManager.GetString("AddToPadMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToPadText() As String
            Get
                Return ResourceManager.GetString("AddToPadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToText() As String
            Get
                Return ResourceManager.GetString("AddToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddValueNoteText() As String
            Get
                Return ResourceManager.GetString("AddValueNoteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdjustThePlaybackVolumeByColonText() As String
            Get
                Return ResourceManager.GetString("AdjustThePlaybackVolumeByColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvancedDisplayBrLoginOnlyText() As String
            Get
                Return ResourceManager.GetString("AdvancedDisplayBrLoginOnlyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvancedDisplayText() As String
            Get
                Return ResourceManager.GetString("AdvancedDisplayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvancedMediaEditorOptionsColonText() As String
            Get
                Return ResourceManager.GetString("AdvancedMediaEditorOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvancedMenuText() As String
            Get
                Return ResourceManager.GetString("AdvancedMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvancedSearchText() As String
            Get
                Return ResourceManager.GetString("AdvancedSearchText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertHourRestrictionsSpecifiesLargeValueSaveAnywayPromptText() As String
            Get
                Return ResourceManager.GetString("AdvertHourRestrictionsSpecifiesLargeValueSaveAnywayPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertHourRestrictionsUseRangeButNoCountSpecifiedText() As String
            Get
                Return ResourceManager.GetString("AdvertHourRestrictionsUseRangeButNoCountSpecifiedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertLogDisabledNoFileLocationsSetupForAdvertLogImportInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("AdvertLogDisabledNoFileLocationsSetupForAdvertLogImportInDatabaseSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertManagerV4SeText() As String
            Get
                Return ResourceManager.GetString("AdvertManagerV4SeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertSchedulingDetailsTooltip() As String
            Get
                Return ResourceManager.GetString("AdvertSchedulingDetailsTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertStartDateIsNotBeforeEndDateForStationValueErrorText() As String
            Get
                Return ResourceManager.GetString("AdvertStartDateIsNotBeforeEndDateForStationValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertStartDateToEndDateDurationIsOnlyValueSaveAnywayPromptText() As String
            Get
                Return ResourceManager.GetString("AdvertStartDateToEndDateDurationIsOnlyValueSaveAnywayPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertTabCaptionText() As String
            Get
                Return ResourceManager.GetString("AdvertTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AfterExportAskToSeeTheExportedFileInExplorerText() As String
            Get
                Return ResourceManager.GetString("AfterExportAskToSeeTheExportedFileInExplorerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AfterImportingFilesAskIfOriginalFileShouldBeDeletedText() As String
            Get
                Return ResourceManager.GetString("AfterImportingFilesAskIfOriginalFileShouldBeDeletedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AIGenerationTaskFailedToStartText() As String
            Get
                Return ResourceManager.GetString("AIGenerationTaskFailedToStartText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AIVoiceLinkGenerationCompleteText() As String
            Get
                Return ResourceManager.GetString("AIVoiceLinkGenerationCompleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AiVoiceLinkMenuText() As String
            Get
                Return ResourceManager.GetString("AiVoiceLinkMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlbumColonText() As String
            Get
                Return ResourceManager.GetString("AlbumColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlbumTitleColonText() As String
            Get
                Return ResourceManager.GetString("AlbumTitleColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllArtistsText() As String
            Get
                Return ResourceManager.GetString("AllArtistsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllCategoriesTextUpper() As String
            Get
                Return ResourceManager.GetString("AllCategoriesTextUpper", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllCommandsTabCaptionText() As String
            Get
                Return ResourceManager.GetString("AllCommandsTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllCommandsText() As String
            Get
                Return ResourceManager.GetString("AllCommandsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllDraggedItemsAreAlreadyInThisPacketOrAreNotSuitableEGWrongTypeEtcText() As String
            Get
                Return ResourceManager.GetString("AllDraggedItemsAreAlreadyInThisPacketOrAreNotSuitableEGWrongTypeEtcText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllItemTitlesText() As String
            Get
                Return ResourceManager.GetString("AllItemTitlesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowConnectionsToMyriadCommandProcessorViaColonText() As String
            Get
                Return ResourceManager.GetString("AllowConnectionsToMyriadCommandProcessorViaColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowDiggingThroughPacketText() As String
            Get
                Return ResourceManager.GetString("AllowDiggingThroughPacketText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowedToBeScheduledColonText() As String
            Get
                Return ResourceManager.GetString("AllowedToBeScheduledColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowItemWhenSchedulingText() As String
            Get
                Return ResourceManager.GetString("AllowItemWhenSchedulingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowKeyboardToWorkEvenWhenWhenThereNoUserLoggedInText() As String
            Get
                Return ResourceManager.GetString("AllowKeyboardToWorkEvenWhenWhenThereNoUserLoggedInText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowMoveCopyViaDragDropOnMediaWallText() As String
            Get
                Return ResourceManager.GetString("AllowMoveCopyViaDragDropOnMediaWallText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowsAdvertToBeScheduledText() As String
            Get
                Return ResourceManager.GetString("AllowsAdvertToBeScheduledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowSchedulingColonText() As String
            Get
                Return ResourceManager.GetString("AllowSchedulingColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowTimeStretchedInAutoFadeModeText() As String
            Get
                Return ResourceManager.GetString("AllowTimeStretchedInAutoFadeModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowToBeTimeStretchedText() As String
            Get
                Return ResourceManager.GetString("AllowToBeTimeStretchedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllValidArtistGroupsHaveBeenSuccessfullyImportedText() As String
            Get
                Return ResourceManager.GetString("AllValidArtistGroupsHaveBeenSuccessfullyImportedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllValueText() As String
            Get
                Return ResourceManager.GetString("AllValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllYearsText() As String
            Get
                Return ResourceManager.GetString("AllYearsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyAPresetCalledValueReplaceItPromptText() As String
            Get
                Return ResourceManager.GetString("AlreadyAPresetCalledValueReplaceItPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyConnectedInOtherLocationsText() As String
            Get
                Return ResourceManager.GetString("AlreadyConnectedInOtherLocationsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyEnrolledForOTPAuthErrorText() As String
            Get
                Return ResourceManager.GetString("AlreadyEnrolledForOTPAuthErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyHaveANowPlayingSectionForThisPeriodText() As String
            Get
                Return ResourceManager.GetString("AlreadyHaveANowPlayingSectionForThisPeriodText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyPlaylistCalled0AreYouSureYouWantToOverwriteItQuestionText() As String
            Get
                Return ResourceManager.GetString("AlreadyPlaylistCalled0AreYouSureYouWantToOverwriteItQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadySomethingInItemValueOverwriteItPromptText() As String
            Get
                Return ResourceManager.GetString("AlreadySomethingInItemValueOverwriteItPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlsoSearchesFirstReleaseYearText() As String
            Get
                Return ResourceManager.GetString("AlsoSearchesFirstReleaseYearText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlthoughValidEmptyMediaItemWasFound0YouDoNotHavePermissionsToEditThatItemText() As String
            Get
                Return ResourceManager.GetString("AlthoughValidEmptyMediaItemWasFound0YouDoNotHavePermissionsToEditThatItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysAllowHttpServiceConnectionsOnTcpPortText() As String
            Get
                Return ResourceManager.GetString("AlwaysAllowHttpServiceConnectionsOnTcpPortText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysOpenInFullEditModeText() As String
            Get
                Return ResourceManager.GetString("AlwaysOpenInFullEditModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysOpenStationIDColonText() As String
            Get
                Return ResourceManager.GetString("AlwaysOpenStationIDColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysOpenThisDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("AlwaysOpenThisDatabaseColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysOpenThisStationColonText() As String
            Get
                Return ResourceManager.GetString("AlwaysOpenThisStationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysShowTransportControlsText() As String
            Get
                Return ResourceManager.GetString("AlwaysShowTransportControlsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysStartsWithPlacementInFirstKnownHourThatThisCategoryMightBeUsedInText() As String
            Get
                Return ResourceManager.GetString("AlwaysStartsWithPlacementInFirstKnownHourThatThisCategoryMightBeUsedInText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AmplificationLevelColonText() As String
            Get
                Return ResourceManager.GetString("AmplificationLevelColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AmplifyingByValueDecibelsEllipsisText() As String
            Get
                Return ResourceManager.GetString("AmplifyingByValueDecibelsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnalyseLinkCategoriesText() As String
            Get
                Return ResourceManager.GetString("AnalyseLinkCategoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnalysesEachSelectedHoursDisplaysDetailsAnyMissingItemsOrUnderrunsText() As String
            Get
                Return ResourceManager.GetString("AnalysesEachSelectedHoursDisplaysDetailsAnyMissingItemsOrUnderrunsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnalyseSongCategoriesText() As String
            Get
                Return ResourceManager.GetString("AnalyseSongCategoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnalysisWillBeBasedOn7DaysStartingFromThisDateTooltip() As String
            Get
                Return ResourceManager.GetString("AnalysisWillBeBasedOn7DaysStartingFromThisDateTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AndColonText() As String
            Get
                Return ResourceManager.GetString("AndColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnErrorOccurredDownloadingFile00X1Text() As String
            Get
                Return ResourceManager.GetString("AnErrorOccurredDownloadingFile00X1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnErrorOccurredUploadingFileHttp0Colon1Text() As String
            Get
                Return ResourceManager.GetString("AnErrorOccurredUploadingFileHttp0Colon1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnotherStationAlreadyHasThatStationReference0Text() As String
            Get
                Return ResourceManager.GetString("AnotherStationAlreadyHasThatStationReference0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnyReferenceText() As String
            Get
                Return ResourceManager.GetString("AnyReferenceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnyTitleText() As String
            Get
                Return ResourceManager.GetString("AnyTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationSettingsMenuText() As String
            Get
                Return ResourceManager.GetString("ApplicationSettingsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationStationModeColonText() As String
            Get
                Return ResourceManager.GetString("ApplicationStationModeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationWasCreatedUsingUnlicensedVersionMyriadPlayoutComponentContactHelloGaldelioComImmediatelyText() As String
            Get
                Return ResourceManager.GetString("ApplicationWasCreatedUsingUnlicensedVersionMyriadPlayoutComponentContactHelloGaldelioComImmediatelyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppliesNewGainSettingToPreviewAudioTooltip() As String
            Get
                Return ResourceManager.GetString("AppliesNewGainSettingToPreviewAudioTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppliesToMouseTouchscreenKeyboardHardwareLinesText() As String
            Get
                Return ResourceManager.GetString("AppliesToMouseTouchscreenKeyboardHardwareLinesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplyAVibratoEffectToTheSelectionText() As String
            Get
                Return ResourceManager.GetString("ApplyAVibratoEffectToTheSelectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplyHourRestrictionsPresetColonText() As String
            Get
                Return ResourceManager.GetString("ApplyHourRestrictionsPresetColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplyToPreviewText() As String
            Get
                Return ResourceManager.GetString("ApplyToPreviewText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ArchiveStoryValueRejectedNoEditPermissionText() As String
            Get
                Return ResourceManager.GetString("ArchiveStoryValueRejectedNoEditPermissionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ArchivingStoryReferenceValueFailedText() As String
            Get
                Return ResourceManager.GetString("ArchivingStoryReferenceValueFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ArchivingStoryReferenceValueText() As String
            Get
                Return ResourceManager.GetString("ArchivingStoryReferenceValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouAbsolutelyCertainYouWantToRemoveAllPlayedMarkersFromItemsInThisHourQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouAbsolutelyCertainYouWantToRemoveAllPlayedMarkersFromItemsInThisHourQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouAbsolutelySureYouWantToPermanentlyDeleteHourFromLogThisCannotBeUndoneText() As String
            Get
                Return ResourceManager.GetString("AreYouAbsolutelySureYouWantToPermanentlyDeleteHourFromLogThisCannotBeUndoneText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouDefinitelySureYouWantStartThisMassMoveItemsThisProcessCannotBeUndoneText() As String
            Get
                Return ResourceManager.GetString("AreYouDefinitelySureYouWantStartThisMassMoveItemsThisProcessCannotBeUndoneText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouReallySureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouReallySureYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouReallySureYouWantToDeleteThe0SelectedMediaItemsText() As String
            Get
                Return ResourceManager.GetString("AreYouReallySureYouWantToDeleteThe0SelectedMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureClosePlayoutPromptText() As String
            Get
                Return ResourceManager.GetString("AreYouSureClosePlayoutPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureWantToDismissThisSupportExpiryNotificationFor14DaysQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureWantToDismissThisSupportExpiryNotificationFor14DaysQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureWantToDismissThisSupportExpiryNotificationFor2DaysQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureWantToDismissThisSupportExpiryNotificationFor2DaysQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureWantToDismissThisSupportExpiryNotificationFor7DaysQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureWantToDismissThisSupportExpiryNotificationFor7DaysQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouDiscardAnyChangesReloadLayoutQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouDiscardAnyChangesReloadLayoutQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToAdd0ItemsThatMayTakeConsiderableAmountTimeText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToAdd0ItemsThatMayTakeConsiderableAmountTimeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToApplySelectedChangesTo0MediaItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToApplySelectedChangesTo0MediaItemsQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToChangeThisVoiceLinkToNoLongerBeSweptBetweenTwoAdjacentItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToChangeThisVoiceLinkToNoLongerBeSweptBetweenTwoAdjacentItemsQuestionTex" &
                        "t", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToCheckAllDecksQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCheckAllDecksQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToCheckAllItemsHaveExternalReferencesText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCheckAllItemsHaveExternalReferencesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToClearAllAutoplayerItemsFrom0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToClearAllAutoplayerItemsFrom0QuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToClearAllAutoplayerItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToClearAllAutoplayerItemsQuestionText", resourceCulture)
            End Get
        End Property
        

        Public Shared ReadOnly Property CancelButtonText() As String
            Get
                Return ResourceManager.GetString("CancelButtonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CancelText() As String
            Get
                Return ResourceManager.GetString("CancelText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterYourSearchTermAndClickSearchButtonViewResultsNote() As String
            Get
                Return ResourceManager.GetString("EnterYourSearchTermAndClickSearchButtonViewResultsNote", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToFindMyPageOnWikipidiaPleaseCreateAPageOrEnsureWikipidiaPageExistsAndIsEnglishLangaugeText() As String
            Get
                Return ResourceManager.GetString("FailedToFindMyPageOnWikipidiaPleaseCreateAPageOrEnsureWikipidiaPageExistsAndIsEnglishLangaugeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HardwareAssignAssignFunctionTooltip() As String
            Get
                Return ResourceManager.GetString("HardwareAssignAssignFunctionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HardwareAssignSelectDeviceTooltip() As String
            Get
                Return ResourceManager.GetString("HardwareAssignSelectDeviceTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HardwareAssignSelectLineTooltip() As String
            Get
                Return ResourceManager.GetString("HardwareAssignSelectLineTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LineAssignmentWindowTitle() As String
            Get
                Return ResourceManager.GetString("LineAssignmentWindowTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LookupButtonText() As String
            Get
                Return ResourceManager.GetString("LookupButtonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OKButtonText() As String
            Get
                Return ResourceManager.GetString("OKButtonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OKText() As String
            Get
                Return ResourceManager.GetString("OKText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchForNameLabel() As String
            Get
                Return ResourceManager.GetString("SearchForNameLabel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewWikipediaPageSmartInfoButtonText_Format() As String
            Get
                Return ResourceManager.GetString("ViewWikipediaPageSmartInfoButtonText_Format", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
